Imports System.Data.SqlClient

''' <summary>Parts no screen opens yet, used as a caller would use them.</summary>
<Collection("Station")>
Public Class PartsTests
    <Fact>
    Public Sub Ean13AddsTheCheckDigitAndRefusesOtherInput()
        Dim f As New EAN13Func
        ' 400638133393: (23 * 3 + 20) Mod 10 = 9, so the check digit is 1.
        Assert.Equal("4AKGDSL*dddjdb+", f.ean13("400638133393"))
        ' Eleven digits give an empty string, and so does a letter among twelve characters.
        Assert.Equal("", f.ean13("40063813339"))
        Assert.Equal("", f.ean13("40063813339A"))
    End Sub

    <Fact>
    Public Sub ComboBoxListsTheRowsOfItsQueryUnderTheTextBox()
        Ui.Run(Sub()
                   EnsureServer()
                   ClearTables()
                   ' Inserts 51 rows, RS 01 to RS 51. The two-digit format keeps text order equal
                   ' to number order.
                   Query("Ripper", String.Join(" ", Enumerable.Range(1, 51).Select(Function(i) "insert into Ripper_Resource (Deskripsi) values ('RS " & i.ToString("00") & "')")))
                   Dim form As New Form
                   Dim txName As New TextBox With {.Name = "txName", .Left = 5, .Top = 10}
                   ' Its Name matches the #TXOTHER# placeholder, so with the text RS the query
                   ' keeps only rows starting with RS.
                   Dim txOther As New TextBox With {.Name = "txOther", .Text = "RS"}
                   Dim box As New Panel With {.Left = 20, .Top = 30, .Height = 40}
                   box.Controls.Add(txName)
                   form.Controls.AddRange({box, txOther})
                   form.Show()
                   Dim cb As New ComboBoxLib
                   cb.sql_conn = New SqlConnection(Connection("Ripper"))
                   cb.CreateCombobox(form, txName, "select Deskripsi from Ripper_Resource where deskripsi like '%#FILTER#%' and deskripsi like '#TXOTHER#%' order by deskripsi", 200)
                   cb.ShowList()
                   ' All 51 rows match the empty filter, but the list holds 50.
                   Assert.Equal(50, cb.lstMain.Items.Count)
                   ' The text box sits in a panel; the list opens right under it.
                   Assert.Equal(New Point(25, 40 + txName.Height), cb.lstMain.Location)
                   txName.Text = "4"
                   ' Fourteen rows contain 4: RS 04, 14, 24, 34 and RS 40 to 49. So index 1 below
                   ' is RS 14.
                   Assert.Equal(14, cb.lstMain.Items.Count)
                   cb.lstMain.SelectedIndex = 1
                   cb.hidelist()
                   Assert.Equal("RS 14", txName.Text)
                   Assert.False(cb.lstMain.Visible)
                   ' Typed text is kept when it is the first row, in that row's spelling, and cleared otherwise.
                   txName.Text = "rs 05"
                   cb.hidelist()
                   Assert.Equal("RS 05", txName.Text)
                   txName.Text = "zz"
                   cb.hidelist()
                   Assert.Equal("", txName.Text)
                   ' CanCustom keeps text that matches no row.
                   cb.CanCustom = True
                   txName.Text = "zz"
                   cb.hidelist()
                   Assert.Equal("zz", txName.Text)
                   ' A query that fails is shown, and the list stays closed.
                   cb.strSql = "select Deskripsi from Ripper_NoTable"
                   cb.ShowList()
                   Assert.Single(Messages)
                   Assert.False(cb.lstMain.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub PrinterDesignVariableTakesTheChosenRowOrTheTypedValue()
        Ui.Run(Sub()
                   Dim table As New DataTable
                   table.Columns.Add("Kode")
                   table.Columns.Add("Keterangan")
                   table.Rows.Add("K1", "Satu")
                   table.Rows.Add("K2", "Dua")
                   Dim chooser As New PrinterDesignVariable
                   chooser.DataGridView1.DataSource = table
                   Answer(Of PrinterDesignVariable)(Sub(p)
                                                        ' The chosen cell is in Keterangan, yet Val is K2,
                                                        ' because the value comes from the row's Kode
                                                        ' column, not the clicked cell.
                                                        p.DataGridView1.CurrentCell = p.DataGridView1.Rows(1).Cells(1)
                                                        p.btOK.PerformClick()
                                                    End Sub)
                   chooser.ShowDialog()
                   Assert.True(chooser.OK)
                   Assert.Equal("K2", chooser.Val)
                   ' A fresh dialog for the second case, bound to the same table.
                   chooser = New PrinterDesignVariable
                   chooser.DataGridView1.DataSource = table
                   Answer(Of PrinterDesignVariable)(Sub(p)
                                                        ' Text typed in txCustom is returned in place of any
                                                        ' Kode from the grid.
                                                        p.txCustom.Text = "bebas"
                                                        p.btOK.PerformClick()
                                                    End Sub)
                   chooser.ShowDialog()
                   Assert.Equal("bebas", chooser.Val)
               End Sub)
    End Sub
End Class
