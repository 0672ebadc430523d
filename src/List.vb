Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
''' <summary>
''' Form that loads one database table into an editable grid, tracks changed rows in a hidden Edited
''' column, and writes inserts, updates and deletes back with parameterised commands. The table is
''' MainPage.DBName &amp; "_" &amp; Tipe and its key column is Tipe &amp; "ID"; for Tipe "Item"
''' these are prefix_Item and ItemID.
''' </summary>
Public Class List
    Public Tipe As String = ""
    ''' <summary>
    ''' Shared by every query the form runs; each SqlDataAdapter.Fill opens and closes it as needed.
    ''' </summary>
    Public Sql_Conn As SqlConnection
    Public DG As New DataGridViewMod
    ''' <summary>
    ''' Row background captured at load and used to clear the pink "changed" marking after a row is
    ''' saved.
    ''' </summary>
    Private colorEmpty As System.Drawing.Color
    ''' <summary>
    ''' Used only by the default query; a non-empty strsql replaces that query entirely.
    ''' </summary>
    Public OrderBy As String = "deskripsi"
    Public libList As DataGridViewLib
    ''' <summary>
    ''' When set, this query must still return an Edited column and a Tipe &amp; "ID" column,
    ''' because load, save and change tracking index those columns by name.
    ''' </summary>
    Public strsql As String = ""
    ''' <summary>
    ''' Raised while Save writes IDs and clears flags into the grid, so DG_CellValueChanged does not
    ''' mark those rows as changed again.
    ''' </summary>
    Private disable As Boolean = False
    ''' <summary>
    ''' Stays True until load finishes, so resize handlers do not call ResetHeader on a grid that
    ''' does not exist yet.
    ''' </summary>
    Private start As Boolean = True

    Private Sub List_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The form is hidden and detached from its MDI parent; the close itself is not cancelled.
        Me.Hide()
        Me.MdiParent = Nothing
    End Sub

    Private Sub List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Ctrl+S is matched by the text form of the combined key data.
        If e.KeyData.ToString = "S, Control" Then
            Save()
        End If
    End Sub

    Private Sub List_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.libList.InsertUnique("Kode")
        ' The leading '' Edited adds an empty text column to each row; a row's value there becomes
        ' "1" once a saved row is changed.
        Dim da As New SqlDataAdapter("select '' Edited,* from " + MainPage.DBName + "_" + Tipe + " order by " + OrderBy, Sql_Conn)
        If strsql <> "" Then
            da = New SqlDataAdapter(strsql, Sql_Conn)
        End If
        Dim ds As New DataSet
        da.Fill(ds)
        ' The grid is replaced by the one the library builds inside PanelList, so handlers are
        ' attached only after this call.
        DG = libList.CreateDatagrid(Me.PanelList, ds.Tables(0), 45, 2, 0)

        If DG.Columns.Contains("Deskripsi") Then
            DG.Columns("Deskripsi").Width = 200
        End If
        If DG.Columns.Contains(Tipe & "ID") Then
            DG.Columns(Tipe & "ID").Visible = False
        End If
        ' Hidden columns are left out of the column list that Save builds, so neither Edited nor
        ' the key column is ever written.
        DG.Columns("Edited").Visible = False
        DG.RowHeadersVisible = True
        AddHandler DG.CellValueChanged, AddressOf DG_CellValueChanged
        AddHandler DG.KeyPress, AddressOf dg_KeyPress
        AddHandler DG.KeyDown, AddressOf dg_KeyDown
        AddHandler DG.ColumnWidthChanged, AddressOf dg_ColumnWidthChanged
        Me.colorEmpty = DG.DefaultCellStyle.BackColor
        ' When rows exist, the first row's style overrides the grid default as the "unchanged"
        ' colour.
        If DG.RowCount > 0 Then
            Me.colorEmpty = DG.Rows(0).DefaultCellStyle.BackColor
        End If
        DG.Focus()
        start = False
    End Sub

    ''' <summary>
    ''' Reapplies pink to saved rows whose Edited flag is "1". New rows keep an empty flag, so they
    ''' do not get their colour back here.
    ''' </summary>
    Private Sub dg_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs)
        Dim x As Short
        Dim add As Short = 1
        ' When the grid allows new rows, its last row is the empty placeholder, so the loop stops
        ' one row early.
        If DG.AllowUserToAddRows = False Then add = 0
        For x = 1 To DG.Rows.Count - add
            Dim edited As String = DG("Edited", x - 1).Value.ToString
            If edited = "1" Then
                DG.Rows(x - 1).DefaultCellStyle.BackColor = Color.Pink
            End If
        Next
    End Sub
    Private Sub dg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyData = Keys.Control + Keys.F Then
            Dim frmFind As New Find
            frmFind.DG = Me.DG
            frmFind.Show()
        End If
        ' Delete works only when whole rows are selected, and only for superusers after they
        ' confirm.
        If e.KeyCode = Keys.Delete And DG.SelectedRows.Count > 0 Then
            If MainPage.SuperUser Then
                If MsgBox("Apakah anda yakin menghapus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim i As Short
                    For i = 1 To DG.SelectedRows.Count
                        Dim allow As Boolean = True
                        ' The placeholder new row is skipped because it has no table row behind
                        ' it.
                        If DG.AllowUserToAddRows Then
                            If DG.SelectedRows(i - 1).Index = (DG.RowCount - 1) Then
                                allow = False
                            End If
                        End If
                        If allow Then
                            ' Rows with an empty key were never inserted, so no delete is sent for
                            ' them. Each saved row gets its own delete command, and a failure is
                            ' reported without stopping the remaining rows.
                            If DG.Item(Tipe & "ID", DG.SelectedRows(i - 1).Index).Value.ToString <> "" Then
                                Dim da As New SqlDataAdapter("delete " + MainPage.DBName + "_" + Tipe + " where " + Tipe + "ID=@id", Sql_Conn)
                                da.SelectCommand.Parameters.AddWithValue("@id", DG.Item(Tipe & "ID", DG.SelectedRows(i - 1).Index).Value)
                                Dim ds As New DataSet
                                Try
                                    da.Fill(ds)
                                Catch ex As Exception
                                    MsgBox("Error " + vbCrLf + ex.Message)
                                    e.Handled = True
                                End Try
                            End If
                        End If
                    Next
                Else
                    e.Handled = True
                End If
            Else
                MsgBox("Penghapusan hanya dapat dilakukan superuser")
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub dg_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    End Sub

    ''' <summary>
    ''' Puts text into a cell, converted to the column's value type. It returns silently when the
    ''' column index is out of range, the text is empty or the cell is read-only. A failed
    ''' conversion is swallowed, so the cell keeps its old value.
    ''' </summary>
    Public Sub InsertValueIntoCell(ByVal mydg As DataGridView, ByVal posX As Short, ByVal posY As Short, ByVal out As String)
        If posX >= mydg.ColumnCount Then Exit Sub
        If out = "" Or mydg.Item(posX, posY).ReadOnly = True Then Exit Sub
        Dim type As String = mydg.Columns(posX).ValueType.ToString
        Select Case type
            Case "System.DateTime"
                Try
                    Dim dt As DateTime = CDate(out)
                    ' A time-only string such as "12:30:00" parses to year 1, so it is combined
                    ' with a fixed date before it is stored.
                    If dt.Year = 1 Then
                        dt = CDate("2016/01/01 " + dt.ToString("HH:mm:ss"))
                    End If
                    mydg.Item(posX, posY).Value = dt
                Catch ex As Exception
                End Try
            Case "System.String"
                Try
                    mydg.Item(posX, posY).Value = out
                Catch ex As Exception
                End Try
            ' All integer widths go through a Long; the grid then converts the value to the
            ' column's own type.
            Case "System.Int32", "System.Int16", "System.Int64"
                Try
                    Dim val As Long = CLng(out)
                    mydg.Item(posX, posY).Value = val
                Catch ex As Exception
                End Try
            Case "System.Decimal"
                Try
                    Dim val As Decimal = CDec(out)
                    mydg.Item(posX, posY).Value = val
                Catch ex As Exception
                End Try
            ' Any other column type is tried as a Decimal.
            Case Else
                Try
                    Dim val As Decimal = CDec(out)
                    mydg.Item(posX, posY).Value = val
                Catch ex As Exception
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Rebinds the grid to freshly queried rows using the same query choice as load. Unsaved edits
    ''' and pink markings are dropped with the old table.
    ''' </summary>
    Public Sub RefreshDB()
        Dim da As New SqlDataAdapter("select '' Edited,* from " + MainPage.DBName + "_" + Tipe + " order by " + OrderBy, Sql_Conn)
        If strsql <> "" Then
            da = New SqlDataAdapter(strsql, Sql_Conn)
        End If
        Dim ds As New DataSet
        da.Fill(ds)
        DG.DataSource = ds.Tables(0)
        libList.ResetHeader()
    End Sub

    Public Sub Save()
        Dim superror As Boolean = False
        Dim x As Short
        Dim y As Short
        Dim columnlist As String = ""
        ' The column list is built once and shared by every insert in the loop. The insert loop
        ' below must select the same visible, writable columns in the same order.
        For y = 1 To DG.ColumnCount
            If DG.Columns(y - 1).Visible And Not DG.Columns(y - 1).ReadOnly Then
                If columnlist <> "" Then columnlist += ","
                columnlist += DG.Columns(y - 1).Name
            End If
        Next
        Dim add As Short = 1
        If DG.AllowUserToAddRows = False Then add = 0
        For x = 1 To DG.RowCount - add
            ' A missing key means the row was typed into the grid and not yet inserted. After a
            ' successful insert its Edited flag is cleared, so the update branch below skips it.
            If DG.Item(Tipe & "ID", x - 1).Value.ToString = "" Then
                'Save Baru
                Dim value As String = ""
                Dim params As New List(Of Object)
                For y = 1 To DG.ColumnCount
                    If DG.Columns(y - 1).Visible And Not DG.Columns(y - 1).ReadOnly Then
                        If value <> "" Then value += ","
                        Dim v As String = "NULL"
                        ' Empty cells become a literal NULL and use no parameter number. For cells
                        ' "a", empty and "c" the values read "@p0,NULL,@p1".
                        If DG.Item(y - 1, x - 1).Value.ToString <> "" Then
                            v = "@p" & params.Count
                            params.Add(DG.Item(y - 1, x - 1).Value)
                        End If
                        value += v
                    End If
                Next
                ' The batch inserts the row and then selects @@identity, so Tables(0) holds the
                ' new key, which is written back into the row.
                Dim da As New SqlDataAdapter("insert into " + MainPage.DBName + "_" + Tipe + " (" & columnlist & ") select " & value & "  select @@identity LastID", Sql_Conn)
                For p As Integer = 0 To params.Count - 1
                    da.SelectCommand.Parameters.AddWithValue("@p" & p, params(p))
                Next
                Dim ds As New DataSet
                Me.disable = True
                Try
                    da.Fill(ds)
                    DG.Item(Tipe & "ID", x - 1).Value = ds.Tables(0).Rows(0).Item(0)
                    DG("Edited", x - 1).Value = DBNull.Value
                    DG.Rows(x - 1).DefaultCellStyle.BackColor = colorEmpty
                Catch ex As Exception
                    MsgBox("Error  " & columnlist & vbCrLf + ex.Message)
                End Try
                Me.disable = False
            End If
            ' Only saved rows flagged by DG_CellValueChanged get an update. Non-superusers are
            ' skipped row by row and warned once after the loop.
            If DG("Edited", x - 1).Value.ToString <> "" Then
                If MainPage.SuperUser Then
                    Dim value As String = ""
                    Dim params As New List(Of Object)
                    For y = 1 To DG.ColumnCount
                        If DG.Columns(y - 1).Visible And Not DG.Columns(y - 1).ReadOnly Then
                            If value <> "" Then value += ","
                            Dim v As String = "NULL"
                            If DG.Item(y - 1, x - 1).Value.ToString <> "" Then
                                v = "@p" & params.Count
                                params.Add(DG.Item(y - 1, x - 1).Value)
                            End If
                            ' Builds "col=@pN" pairs with the same NULL rule as the insert. The
                            ' key column is hidden, so it appears only in the where clause.
                            value += DG.Columns(y - 1).Name.ToLower & "=" & v
                        End If
                    Next
                    Dim da As New SqlDataAdapter("update " + MainPage.DBName + "_" + Tipe + " set " & value & " where " & Tipe & "id=@id", Sql_Conn)
                    For p As Integer = 0 To params.Count - 1
                        da.SelectCommand.Parameters.AddWithValue("@p" & p, params(p))
                    Next
                    da.SelectCommand.Parameters.AddWithValue("@id", DG.Item(Tipe & "ID", x - 1).Value)
                    Dim ds As New DataSet
                    Me.disable = True
                    Try
                        da.Fill(ds)
                        DG("Edited", x - 1).Value = DBNull.Value
                        DG.Rows(x - 1).DefaultCellStyle.BackColor = colorEmpty
                    Catch ex As Exception
                        MsgBox("Error  " & columnlist & vbCrLf + ex.Message)
                    End Try
                    Me.disable = False
                Else
                    superror = True
                End If
            End If
        Next
        If superror Then
            MsgBox("Proses Edit hanya dapat dilakukan superuser")
        End If
    End Sub

    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
        Save()
    End Sub

    ''' <summary>
    ''' Last seen WindowState, so the timer can tell when the window was maximised or restored.
    ''' </summary>
    Private oldwindow As Short = 0

    Private Sub DG_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' While Save writes keys and clears flags, changes are not tracked.
        If Me.disable Then Exit Sub
        Dim dg As DataGridView = CType(sender, DataGridView)
        ' Header-row events carry row index -1 and are ignored.
        If e.RowIndex = -1 Then Exit Sub
        ' Only rows that already have a key get the flag. New rows are only coloured and are
        ' inserted by Save because their key is empty.
        If dg.Item(Tipe & "ID", e.RowIndex).Value.ToString <> "" Then
            dg("Edited", e.RowIndex).Value = "1"
        End If
        dg.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.Pink
    End Sub

    Private Sub btDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub List_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    End Sub

    Private Sub btRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRefresh.Click
        RefreshDB()
    End Sub

    Private Sub List_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' The grid panel keeps a 50-pixel margin to the right and to the bottom.
        Me.PanelList.Width = Me.Width - 50
        Me.PanelList.Height = Me.Height - Me.PanelList.Top - 50
        If start = False Then
            Me.libList.ResetHeader()
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is stopped during the tick so a slow tick cannot start again before it ends.
        ' Any error is swallowed and the timer restarts.
        Me.Timer1.Enabled = False
        Try

            ' Maximising or restoring does not raise ResizeEnd, so the state is polled here and
            ' the same layout is applied.
            If Me.WindowState <> oldwindow Then
                Me.PanelList.Width = Me.Width - 50
                Me.PanelList.Height = Me.Height - Me.PanelList.Top - 50
                If start = False Then
                    Me.libList.ResetHeader()
                End If
            End If
            oldwindow = CShort(WindowState)
        Catch ex As Exception
        End Try
        Me.Timer1.Enabled = True
    End Sub

    Private Sub btResetPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btResetPassword.Click
        ' Acts on the current cell's row. The grid must hold Username and AdminID columns, which
        ' the admin table provides.
        Dim y As Short = CShort(Me.DG.CurrentCellAddress.Y)
        If y = -1 Then Exit Sub
        If MsgBox("Apakah anda yakin reset password " & DG("Username", y).Value.ToString & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Each reset gives a new random password, told only to the admin who reset it.
            Dim newpassword As String = Guid.NewGuid.ToString("N").Substring(0, 8)
            Dim da As New SqlDataAdapter("update admin set password=@password where adminid=@adminid", Sql_Conn)
            da.SelectCommand.Parameters.AddWithValue("@password", newpassword)
            da.SelectCommand.Parameters.AddWithValue("@adminid", DG("AdminID", y).Value)
            Dim ds As New DataSet
            da.Fill(ds)
            MsgBox("Done" & vbCrLf & "Password baru: " & newpassword)
        End If
    End Sub
End Class
