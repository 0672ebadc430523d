Imports System.Data.SqlClient
Imports System.Reflection

''' <summary>The master lists behind the password, on the List form that DataGridViewLib builds.</summary>
<Collection("Station")>
Public Class ListTests
    ''' <summary>
    ''' Raises the protected OnKeyDown through reflection, so the control's own key handling runs as
    ''' if the keys were pressed, with no focus or real keyboard needed. Invoke dispatches
    ''' virtually, so an override in the form or grid is the one that runs.
    ''' </summary>
    Private Shared Sub Key(ByVal target As Control, ByVal keys As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {New KeyEventArgs(keys)})
    End Sub

    ''' <summary>
    ''' Goes through a real edit session: BeginEdit creates the editing control, its text is set,
    ''' and EndEdit commits it, so the grid sees the change as typed. Passing the last row index
    ''' types into the new-row placeholder.
    ''' </summary>
    Private Shared Sub Type(ByVal dg As DataGridView, ByVal row As Integer, ByVal text As String)
        dg.CurrentCell = dg.Rows(row).Cells("Deskripsi")
        dg.BeginEdit(True)
        dg.EditingControl.Text = text
        dg.EndEdit()
    End Sub

    ''' <summary>
    ''' Rows come in ResourceID order, which is why RS B, inserted through the grid after RS A and
    ''' RS C, comes last in the expected arrays.
    ''' </summary>
    Private Shared Function Saved() As String()
        Return Query("Ripper", "select Deskripsi from Ripper_Resource order by ResourceID").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString).ToArray
    End Function

    <Fact>
    Public Sub ResourceListAddsEditsAndDeletesRows()
        Ui.Run(Sub()
                   ' Both inserts go in one batch before the form opens, so the list has rows to
                   ' load.
                   Dim main As MainPage = Start("CIGARETTE REJECT", prepare:=Sub() Query("Ripper", "insert into Ripper_Resource (Deskripsi) values ('RS A') insert into Ripper_Resource (Deskripsi) values ('RS C')"))
                   ' Set up before the click, because the password prompt it answers is shown
                   ' during the click.
                   AnswerPassword("ripper")
                   main.btResource.PerformClick()
                   Dim list As List = Application.OpenForms.OfType(Of List).Single
                   Dim dg As DataGridView = list.DG
                   Assert.Equal("Resource", list.Text)
                   Assert.Equal("Resource", dg.Columns("Deskripsi").HeaderText)
                   Assert.False(dg.Columns("ResourceID").Visible)
                   ' A new row typed in is inserted by Save and gets its ID.
                   Type(dg, dg.RowCount - 1, "RS B")
                   list.btSave.PerformClick()
                   Assert.Equal({"RS A", "RS C", "RS B"}, Saved())
                   ' Save also wrote the database's new ID back into the grid's row 2.
                   Assert.Equal(Query("Ripper", "select ResourceID from Ripper_Resource where Deskripsi='RS B'").Rows(0)(0), dg.Rows(2).Cells("ResourceID").Value)
                   ' An edited row turns pink and Ctrl+S updates it.
                   Type(dg, 0, "RS A1")
                   Assert.Equal(Color.Pink, dg.Rows(0).DefaultCellStyle.BackColor)
                   ' Sent to the form rather than the grid. Keys.Control Or Keys.S carries the
                   ' modifier and the key in one value, which KeyEventArgs splits into Control and
                   ' KeyCode.
                   Key(list, Keys.Control Or Keys.S)
                   Assert.Equal({"RS A1", "RS C", "RS B"}, Saved())
                   Assert.Empty(Messages)
                   ' Whole rows selected and Del delete them after the question.
                   dg.ClearSelection()
                   dg.Rows(1).Selected = True
                   ' The No answer is ready before the Del key that asks, and the next check shows
                   ' nothing was deleted.
                   Reply("No")
                   Key(dg, Keys.Delete)
                   Assert.Equal({"RS A1", "RS C", "RS B"}, Saved())
                   list.btRefresh.PerformClick()
                   dg.ClearSelection()
                   ' After the refresh the grid lists RS A1, RS B, RS C, in Deskripsi order rather
                   ' than ID order, so index 2 is RS C, the row the next check finds gone.
                   dg.Rows(2).Selected = True
                   Reply("Yes")
                   Key(dg, Keys.Delete)
                   Assert.Equal({"RS A1", "RS B"}, Saved())
                   Assert.Equal({"Apakah anda yakin menghapus?", "Apakah anda yakin menghapus?"}, Messages)
                   ' Inserted outside the grid, so only the refresh can bring it in.
                   Query("Ripper", "insert into Ripper_Resource (Deskripsi) values ('RS D')")
                   list.btRefresh.PerformClick()
                   ' The new-row placeholder is skipped because its cell has no value and ToString
                   ' would throw.
                   Assert.Equal({"RS A1", "RS B", "RS D"}, dg.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("Deskripsi").Value.ToString))
               End Sub)
    End Sub

    <Fact>
    Public Sub FindMovesToTheNextMatchAndOffersToWrap()
        Ui.Run(Sub()
                   ' Two of the three types contain Kering. As the grid shows them (Basah, Kering,
                   ' Kering 2), the matches sit at rows 1 and 2.
                   Dim main As MainPage = Start("SPILLAGE FEEDER", prepare:=Sub() Query("Ripper", "insert into Ripper_TipeCF (Deskripsi, CF) values ('Kering', 'CF-01') insert into Ripper_TipeCF (Deskripsi, CF) values ('Basah', 'CF-02') insert into Ripper_TipeCF (Deskripsi, CF) values ('Kering 2', 'CF-03')"))
                   AnswerPassword("ripper")
                   main.btTipeCF.PerformClick()
                   Dim list As List = Application.OpenForms.OfType(Of List).Single
                   Assert.Equal("Tipe CF", list.DG.Columns("Deskripsi").HeaderText)
                   ' The search starts after the current cell, so starting on Basah in row 0 the
                   ' first hit is row 1.
                   list.DG.CurrentCell = list.DG.Rows(0).Cells("Deskripsi")
                   Key(list.DG, Keys.Control Or Keys.F)
                   Dim find As Find = Application.OpenForms.OfType(Of Find).Single
                   ' Lower case still finds Kering, so the search ignores case.
                   find.TextBox1.Text = "kering"
                   find.Button1.PerformClick()
                   Assert.Equal(1, list.DG.CurrentCellAddress.Y)
                   find.Button1.PerformClick()
                   Assert.Equal(2, list.DG.CurrentCellAddress.Y)
                   ' The third search passes the last match. Yes to the wrap question sends it
                   ' back to the top, where row 0 does not match and row 1 does.
                   Reply("Yes")
                   find.Button1.PerformClick()
                   Assert.Equal(1, list.DG.CurrentCellAddress.Y)
                   Assert.Equal({"Sudah mencapai akhir tabel, apakah ingin mengulang dari awal?"}, Messages)
               End Sub)
    End Sub

    ''' <summary>
    ''' DataGridViewLib on a panel inside a group box: typed lookup text is resolved through its
    ''' query, rebuilt headers and totals take the old boxes' places, and pasted dates and tabbed
    ''' values keep to the grid.
    ''' </summary>
    <Fact>
    Public Sub GridInAContainerLooksUpRebuildsItsBoxesAndTakesPastes()
        Ui.Run(Sub()
                   Start("SAPON", prepare:=Sub() Query("Ripper", "insert into Ripper_Resource (Deskripsi) values ('RS A')"))
                   ' The grid goes in a panel inside a group box, two levels below the form.
                   Dim form As New Form With {.Width = 900, .Height = 600}
                   Dim box As New GroupBox With {.Width = 850, .Height = 550}
                   Dim panel As New Panel With {.Width = 800, .Height = 500}
                   box.Controls.Add(panel)
                   form.Controls.Add(box)
                   form.Show()
                   ' Resource and Kode keep the default String type. Berat and Tanggal are typed,
                   ' so pasted text must convert.
                   Dim table As New DataTable
                   table.Columns.Add("Resource")
                   table.Columns.Add("Berat", GetType(Decimal))
                   table.Columns.Add("Tanggal", GetType(DateTime))
                   table.Columns.Add("Kode")
                   Dim grid As New DataGridViewLib
                   grid.InsertRowHeight(30)
                   grid.InsertSubTotal("Berat")
                   ' Typed Resource text fills #FILTER#, and the like match gives back RS A for rs
                   ' a, as checked below.
                   grid.InsertQuery(100, 200, "Resource", "select Deskripsi from Ripper_Resource where deskripsi like '%#FILTER#%'")
                   Dim dg As DataGridView = grid.CreateDatagrid(panel, table, 45, 0, 0)
                   ' Hidden before SetHeader, so the header boxes built below leave Kode out.
                   dg.Columns("Kode").Visible = False
                   grid.SetHeader(dg, 45, 0, 0)
                   dg.Item("Resource", 0).Value = "rs a"
                   Assert.Equal("RS A", dg.Item("Resource", 0).Value)
                   ' The header panel is the child panel that is neither total panel.
                   Dim headers As Panel = panel.Controls.OfType(Of Panel).First(Function(p) p IsNot grid.panelTotal AndAlso p IsNot grid.panelTotalFreeze)
                   grid.ResetHeader()
                   ' Sorted, since only the set of header texts is checked, not their order.
                   Assert.Equal({"Berat", "Resource", "Tanggal"}, headers.Controls.OfType(Of TextBox).Select(Function(t) t.Text).OrderBy(Function(t) t))
                   grid.StandardHeader = True
                   grid.SetHeader(dg, 45, 0, 0)
                   grid.ResetHeader()
                   ' With StandardHeader the total panel keeps one box, named after the Berat
                   ' subtotal column.
                   Assert.Equal({"txBerat"}, grid.panelTotal.Controls.OfType(Of TextBox).Select(Function(t) t.Name))
                   ' Column 2 is Tanggal, so the text is parsed into a DateTime.
                   grid.InsertValueIntoCell(dg, 2, 0, "15 Mar 1995")
                   Assert.Equal(New DateTime(1995, 3, 15), dg.Item(2, 0).Value)
                   grid.InsertValueIntoCell(dg, 2, 0, "08:30")
                   ' A time alone is put on 1 Jan 2016, as the expected value shows.
                   Assert.Equal(New DateTime(2016, 1, 1, 8, 30, 0), dg.Item(2, 0).Value)
                   ' A tabbed value past the last visible column is dropped.
                   Clipboard.SetText("7" & vbTab & "15 Mar 2026" & vbTab & "x" & vbCrLf)
                   dg.CurrentCell = dg.Rows(1).Cells("Berat")
                   ' The paste runs through the grid's key-press handling, reached by reflection
                   ' the same way Key reaches key-down.
                   GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dg, {New KeyPressEventArgs(ChrW(22))})
                   Assert.Equal({7D, New DateTime(2026, 3, 15), DBNull.Value}, {dg.Item(1, 1).Value, dg.Item(2, 1).Value, dg.Item(3, 1).Value})
               End Sub)
    End Sub

    <Fact>
    Public Sub AddingProdDescAgainReportsTheSqlError()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("SAPON")
                   ' The error escapes the click instead of being shown, so Messages stays empty.
                   Dim err As SqlException = Assert.Throws(Of SqlException)(Sub() main.Button5.PerformClick())
                   Assert.Contains("ProdDesc", err.Message)
                   Assert.Empty(Messages)
               End Sub)
    End Sub
End Class
