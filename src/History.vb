' Lists weighing records from one of two tables, chosen by modeLU, filtered by link-up text and a
' date range. The grid can be exported to CSV, reprinted through MainPage, or have a row marked as
' deleted. The caller must set sql_conn, and when needed modeLU and Tipe, before Refresh is
' clicked. Refresh builds the grid that the save, reprint and delete buttons all read. Delete
' records the row in ripper_deletehistory and then runs Refresh again, so the row's disappearance
' comes from the query's join.
Imports System.Data.SqlClient
Imports System.IO
Public Class History
    ''' <summary>
    ''' Prefix filter on the tipe column, used only by the modeLU query; the default "" turns the
    ''' pattern into '%', which matches every non-null tipe.
    ''' </summary>
    Public Tipe As String = ""
    ''' <summary>
    ''' Selects the table, the column layout and the modelu value written on delete; this keeps the
    ''' hidden ids of the two tables apart in ripper_deletehistory.
    ''' </summary>
    Public modeLU As Boolean = False
    Public sql_conn As SqlConnection
    Private Sub btRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRefresh.Click
        ' Reprint is offered only while a link-up filter is typed in.
        If txLU.Text <> "" Then
            btReprint.Visible = True
        Else
            btReprint.Visible = False
        End If
        ' Deleted records are never removed from the table. They are logged in
        ' ripper_deletehistory and hidden here by the left join plus "d.historyid is null". The
        ' end date is moved one day ahead and compared with "<" so the whole last day is included,
        ' e.g. picking 05 Mar gives barcodedate < 06 Mar. An empty LU gives like '%%', which
        ' matches every row with a non-null linkup. The dates go as parameters, without their time.
        Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter("select p.* from ripper_ripperweigher p left join ripper_deletehistory d on p.ripperweigherid=d.historyid and d.modelu=0 where linkup like '%' + @lu + '%' and d.historyid is null and barcodedate>=@dari and barcodedate<@hingga order by barcodedate", sql_conn)
        da.SelectCommand.Parameters.AddWithValue("@lu", txLU.Text)
        da.SelectCommand.Parameters.AddWithValue("@dari", dtDari.Value.Date)
        da.SelectCommand.Parameters.AddWithValue("@hingga", dtHingga.Value.AddDays(1).Date)
        ' In modeLU the adapter built above is replaced with one on ripper_cigweigher, which uses
        ' rtc as its time column and also filters by tipe prefix.
        If modeLU Then
            da = New SqlClient.SqlDataAdapter("select p.* from ripper_cigweigher p left join ripper_deletehistory d on p.cigweigherid=d.historyid and d.modelu=1 where linkup like '%' + @lu + '%' and d.historyid is null and  tipe like @tipe + '%' and rtc>=@dari and rtc<@hingga order by rtc", sql_conn)
            da.SelectCommand.Parameters.AddWithValue("@lu", txLU.Text)
            da.SelectCommand.Parameters.AddWithValue("@dari", dtDari.Value.Date)
            da.SelectCommand.Parameters.AddWithValue("@hingga", dtHingga.Value.AddDays(1).Date)
            ' If() maps a Nothing Tipe to "", so the parameter never carries a null.
            da.SelectCommand.Parameters.AddWithValue("@tipe", If(Tipe, ""))
        End If
        Dim dt As DataTable = New DataTable
        da.Fill(dt)
        DataGridView1.DataSource = dt
        ' These column names must match the columns returned by the chosen query, or the lookup by
        ' name fails at run time.
        If modeLU Then
            DataGridView1.Columns("RTC").DefaultCellStyle.Format = "dd MMM yyyy HH:mm:ss"
            DataGridView1.Columns("RTC").Width = 150
            DataGridView1.Columns("RTC").HeaderText = "Waktu Timbang"
            DataGridView1.Columns("Tanggal").DefaultCellStyle.Format = "dd MMM yyyy"
            DataGridView1.Columns("CigWeigherID").Visible = False
            DataGridView1.Columns("Berat").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            DataGridView1.Columns("BarcodeDate").DefaultCellStyle.Format = "dd MMM yyyy HH:mm:ss"
            DataGridView1.Columns("BarcodeDate").Width = 150
            DataGridView1.Columns("RipperWeigherID").Visible = False
            DataGridView1.Columns("NetWeight").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridView1.Columns("GrossWeight").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridView1.Columns("BoxNo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridView1.Columns("FillStation").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End If
    End Sub

    Private Sub History_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The grid fills the form, leaving 40 pixels on the right and 50 at the bottom; a form 800
        ' wide with the grid at Left 12 gives a grid 748 wide.
        DataGridView1.Width = Me.Width - DataGridView1.Left - 40
        DataGridView1.Height = Me.Height - DataGridView1.Top - 50
    End Sub

    Private Sub History_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Same formula as in Load, so the margins hold after every resize.
        DataGridView1.Width = Me.Width - DataGridView1.Left - 40
        DataGridView1.Height = Me.Height - DataGridView1.Top - 50
    End Sub

    Private Sub btSaveCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSaveCSV.Click
        ' RowCount is checked here because save_csv would otherwise write a header-only file.
        If DataGridView1.RowCount = 0 Then
            MsgBox("Tabel kosong")
        Else
            SaveFileDialog1.DefaultExt = "csv"
            SaveFileDialog1.Filter = "Excel files (*.csv)|*.csv"
            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                save_csv(SaveFileDialog1.FileName, DataGridView1, FileMode.Create)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each character is written as one byte XORed with var; the default 0 leaves the text
    ''' unchanged. The header is written only in Create mode, so other modes add rows only. The
    ''' result is False when the file cannot be opened, which is shown, or the grid is empty, and
    ''' True after all rows are written.
    ''' </summary>
    Function save_csv(ByVal filename As String, ByVal dg As DataGridView, ByVal mode As FileMode, Optional ByVal var As Byte = 0) As Boolean
        Dim fs As FileStream
        Dim x, y, z As Integer
        Try
            fs = New FileStream(filename, mode)
        Catch ex As Exception
            MsgBox("Error " + vbCrLf + ex.Message)
            ' Exit Function without a value returns the Boolean default, False.
            Exit Function
        End Try
        ' The header row uses HeaderText, so captions changed in Refresh (such as "Waktu Timbang")
        ' are the ones that appear in the file.
        If mode = FileMode.Create Then
            For y = 0 To dg.Columns.Count - 1
                If dg.Columns(y).Visible Then
                    For z = 1 To dg.Columns(y).HeaderText.Length
                        fs.WriteByte(Asc(Mid(dg.Columns(y).HeaderText, z, 1)) Xor var)
                    Next
                    If y <> dg.Columns.Count - 1 Then
                        fs.WriteByte(Asc(",") Xor var)
                    End If
                End If
            Next
            fs.WriteByte(Asc(vbCr) Xor var)
            fs.WriteByte(Asc(vbLf) Xor var)
        End If
        ' An empty grid closes the file after any header and returns False.
        If dg.RowCount = 0 Then
            fs.Close()
            Exit Function
        End If

        ' x runs from 1 to RowCount, so the grid row read is x - 1.
        For x = 1 To dg.RowCount
            For y = 0 To dg.Columns.Count - 1
                If dg.Columns(y).Visible Then
                    ' A cell's text is written one character at a time; a null cell gives an empty
                    ' field.
                    For z = 1 To dg(y, x - 1).Value.ToString.Length
                        Dim c As Char = Mid(dg(y, x - 1).Value.ToString, z, 1)
                        ' Commas are turned into periods so a value cannot split into extra
                        ' fields; "1,5" is written as 1.5.
                        If c = "," Then
                            c = "."
                        End If
                        fs.WriteByte(Asc(c) Xor var)
                    Next
                    If y <> dg.Columns.Count - 1 Then
                        fs.WriteByte(Asc(",") Xor var)
                    End If
                End If
            Next
            fs.WriteByte(Asc(vbCr) Xor var)
            fs.WriteByte(Asc(vbLf) Xor var)
        Next
        fs.Close()
        Return True
    End Function

    Private Sub btReprint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReprint.Click
        ' CurrentCellAddress.Y is -1 when no cell is current, which ends the handler.
        Dim indexCell As Int16 = DataGridView1.CurrentCellAddress.Y
        If indexCell = -1 Then Exit Sub
        ' The row's fields are copied into MainPage's members before RefreshPage and Print are
        ' called in that order. These columns exist only in the ripper_cigweigher layout.
        MainPage.cigCode = DataGridView1.Item("CigCode", indexCell).Value.ToString
        MainPage.FaCode = DataGridView1.Item("FACode", indexCell).Value.ToString
        MainPage.LU = DataGridView1.Item("LinkUp", indexCell).Value.ToString
        ' The conversions from text to Decimal and Date follow the current culture's format.
        MainPage.berat = CType(DataGridView1.Item("Berat", indexCell).Value.ToString, Decimal)
        MainPage.RTC = (CType(DataGridView1.Item("RTC", indexCell).Value.ToString, Date)).ToString("dd MMM yyyy HH:mm:ss")
        MainPage.Tanggal = (CType(DataGridView1.Item("Tanggal", indexCell).Value.ToString, Date)).ToString("dd MMM yyyy")
        MainPage.Grup = DataGridView1.Item("Grup", indexCell).Value.ToString
        MainPage.Shift = DataGridView1.Item("Shift", indexCell).Value.ToString
        MainPage.printdesc = DataGridView1.Item("ProdDesc", indexCell).Value.ToString
        MainPage.Resource = DataGridView1.Item("Resource", indexCell).Value.ToString
        MainPage.batchNo = DataGridView1.Item("PONumber", indexCell).Value.ToString
        MainPage.modePrint = DataGridView1.Item("Tipe", indexCell).Value.ToString

        MainPage.RefreshPage()
        MainPage.Print()
    End Sub

    Private Sub btDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelete.Click
        Dim indexCell As Integer = DataGridView1.CurrentCellAddress.Y
        If indexCell = -1 Then Exit Sub
        ' Formatting the date and parsing it back drops the time, so 14:30 on a day becomes
        ' midnight and can equal the row's Tanggal.
        Dim curTanggal As Date = CType(MainPage.txTanggal.Value.ToString("dd MMM yyyy"), Date)
        Dim curShift As String = MainPage.txShift.Text
        Dim Tanggal As Date = CType(DataGridView1.Item("Tanggal", indexCell).Value, Date)
        ' Deletion is allowed only when the row's date and shift match the current values on
        ' MainPage; the empty Then branch simply continues.
        If curTanggal = Tanggal And curShift = DataGridView1.Item("Shift", indexCell).Value Then

        Else
            MsgBox("Tidak pada tanggal dan shift yang sama")
            Exit Sub
        End If
        If MsgBox("Apakah anda yakin melakukan penghapusan?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ' The password dialog must be confirmed (pw.OK) before anything is written.
        Dim pw As New Password
        pw.defpassword = "<PASSWORD>"
        pw.ShowDialog()
        If pw.OK = False Then Exit Sub
        Dim ripperweigherid As Integer = 0
        ' This local shadows the field, which is why the field is read through Me; 0 or 1 matches
        ' the d.modelu filter in the two queries.
        Dim modeLU As Int16 = 0
        If Me.modeLU Then
            ripperweigherid = CInt(DataGridView1.Item("CigWeigherID", indexCell).Value)
            modeLU = 1
        Else
            ripperweigherid = CInt(DataGridView1.Item("RipperWeigherID", indexCell).Value)
        End If
        ' Both values are integers, so the SQL text holds only digits. Fill runs the insert, which
        ' returns no rows, and the original record is left in place.
        Dim del As New SqlClient.SqlDataAdapter("insert into ripper_deletehistory select " & ripperweigherid.ToString & "," & modeLU.ToString, sql_conn)
        Dim ds As New DataSet
        del.Fill(ds)
        ' Re-running the query drops the row through the left join on ripper_deletehistory.
        btRefresh.PerformClick()
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk

    End Sub
End Class
