Imports System.IO

''' <summary>History of the weighings PRINT saved: list, Save CSV, Re-Print and Delete.</summary>
<Collection("Station")>
Public Class HistoryTests
    Private Shared Sub Weighing(ByVal lu As String, ByVal tipe As String, ByVal rtc As String, ByVal shift As String, Optional ByVal cig As String = "CIG1")
        Query("Ripper", "insert into Ripper_CigWeigher (LinkUp, CigCode, FACode, Berat, Tanggal, Grup, Shift, RTC, PONumber, Resource, Tipe, ProdDesc) values (@p1, @p2, 'FA000000001', 2.5, @p6, 'A', @p4, @p3, 'PO1', 'R1', @p5, 'Rokok')", lu, cig, rtc, shift, tipe, DateTime.Parse(rtc, Globalization.CultureInfo.InvariantCulture).ToString("dd MMM yyyy", Globalization.CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>
    ''' Button4 opens History, and the last History among the open forms is taken as the one just
    ''' opened.
    ''' </summary>
    Private Shared Function OpenHistory(ByVal main As MainPage) As History
        main.Button4.PerformClick()
        Return Application.OpenForms.OfType(Of History).Last
    End Function

    ''' <summary>
    ''' The link-up and date range are set before Refresh is clicked, so the returned list reflects
    ''' those filters.
    ''' </summary>
    Private Shared Function OpenHistory(ByVal main As MainPage, ByVal lu As String, ByVal fromDate As DateTime, ByVal toDate As DateTime) As History
        Dim hist As History = OpenHistory(main)
        hist.txLU.Text = lu
        hist.dtDari.Value = fromDate
        hist.dtHingga.Value = toDate
        hist.btRefresh.PerformClick()
        Return hist
    End Function

    ''' <summary>
    ''' Each row becomes link-up, day of month and time, so a weighing at 01 Dec 2026 00:00:00 on
    ''' LI01 reads "LI01 01 00:00".
    ''' </summary>
    Private Shared Function Listed(ByVal hist As History) As String()
        Return hist.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("LinkUp").Value.ToString & " " & CDate(r.Cells("RTC").Value).ToString("dd HH:mm")).ToArray
    End Function

    <Fact>
    Public Sub HistoryListsTheModesWeighingsOfTheDaysChosen()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("CIGARETTE REJECT", prepare:=Sub()
                                                                                 ' The 30 Nov 23:59 and 06 Dec 00:00 rows sit just
                                                                                 ' outside the 1 to 5 Dec range, and 01 Dec 00:00 and
                                                                                 ' 05 Dec 23:59 sit just inside it. One row is on
                                                                                 ' another link-up (LI02) and one in another mode
                                                                                 ' (SAPON).
                                                                                 Weighing("LI01", "CIGARETTE REJECT, Filter", "30 Nov 2026 23:59:00", "3")
                                                                                 Weighing("LI01", "CIGARETTE REJECT, Filter", "01 Dec 2026 00:00:00", "3")
                                                                                 Weighing("LI01", "CIGARETTE REJECT, ", "05 Dec 2026 23:59:00", "3")
                                                                                 Weighing("LI01", "CIGARETTE REJECT, ", "06 Dec 2026 00:00:00", "1")
                                                                                 Weighing("LI02", "CIGARETTE REJECT, ", "02 Dec 2026 10:00:00", "1")
                                                                                 Weighing("LI01", "SAPON, ", "02 Dec 2026 10:00:00", "1")
                                                                                 Weighing("LI01", "CIGARETTE REJECT, ", "03 Dec 2026 10:00:00", "1")
                                                                                 Weighing("LI01", "CIGARETTE REJECT, ", "04 Dec 2026 10:00:00", "1")
                                                                                 ' The list below drops the 03 Dec weighing and keeps
                                                                                 ' the 04 Dec one, so a delete entry with ModeLU 1
                                                                                 ' hides its weighing while one with 0 does not.
                                                                                 Dim ids As DataTable = Query("Ripper", "select CigWeigherID from Ripper_CigWeigher order by CigWeigherID")
                                                                                 Query("Ripper", "insert into Ripper_DeleteHistory values (@p1, 1)", ids.Rows(6)(0))
                                                                                 Query("Ripper", "insert into Ripper_DeleteHistory values (@p1, 0)", ids.Rows(7)(0))
                                                                             End Sub)
                   ' Opened, the list takes the main form's label texts as its headers.
                   Dim hist As History = OpenHistory(main)
                   Assert.Equal("History CIGARETTE REJECT", hist.Text)
                   Assert.Equal("Cigarette Code", hist.DataGridView1.Columns("CigCode").HeaderText)
                   Assert.Equal("dd MMM yyyy HH:mm:ss", hist.DataGridView1.Columns("RTC").DefaultCellStyle.Format)
                   hist.dtDari.Value = New DateTime(2026, 12, 1)
                   hist.dtHingga.Value = New DateTime(2026, 12, 5)
                   hist.btRefresh.PerformClick()
                   ' Both edge rows inside the range are kept, both outside are dropped, and so
                   ' are SAPON and the deleted 03 Dec row; the rest come in time order.
                   Assert.Equal({"LI01 01 00:00", "LI02 02 10:00", "LI01 04 10:00", "LI01 05 23:59"}, Listed(hist))
                   ' Re-Print stays hidden while the link-up filter is blank and shows once a
                   ' link-up is entered.
                   Assert.False(hist.btReprint.Visible)
                   hist.txLU.Text = "LI02"
                   hist.btRefresh.PerformClick()
                   Assert.Equal({"LI02 02 10:00"}, Listed(hist))
                   Assert.True(hist.btReprint.Visible)
                   ' Closed and opened again, History comes back refreshed, with the label headers.
                   hist.Close()
                   ' Reopening after Close must again apply the label headers and a fresh list.
                   hist = OpenHistory(main)
                   Assert.Equal("Cigarette Code", hist.DataGridView1.Columns("CigCode").HeaderText)
                   main.Dispose()
                   ' A mode whose labels hide the FA code hides its column too.
                   PickMode("SAPON")
                   main = QuanoRia.My.MyProject.Forms.MainPage
                   main.Show()
                   hist = OpenHistory(main)
                   ' In SAPON mode the FA code label is hidden, so History hides the FACode column
                   ' as well.
                   Assert.False(hist.DataGridView1.Columns("FACode").Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveCsvWritesTheVisibleColumns()
        Ui.Run(Sub()
                   ' The weighing is dated now, so the list as opened, without changing its dates,
                   ' holds it; the link-up contains a comma, which the CSV line shows as "LI.01"
                   ' so the field count stays intact.
                   Dim main As MainPage = Start("SAPON", prepare:=Sub() Weighing("LI,01", "SAPON, ", DateTime.Now.ToString("dd MMM yyyy HH:mm:ss"), "1"))
                   ' As opened, the list has the columns the mode's labels leave visible.
                   Dim hist As History = OpenHistory(main)
                   Dim file As String = Path.Combine(WorkDir, "history.csv")
                   AnswerDialog("Save As", Sub(d)
                                               ' The editable file-name box is the control whose
                                               ' type is exactly ComboBox with DropDown style; the
                                               ' path is typed there and Save is pressed.
                                               FindControls(Of ComboBox)(d).Find(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                                               Press(d, "Save")
                                           End Sub)
                   hist.btSaveCSV.PerformClick()
                   Dim lines As String() = IO.File.ReadAllLines(file)
                   Assert.Equal(2, lines.Length)
                   ' The header follows the visible columns, so the hidden FA column is absent,
                   ' and the weight 2.5 is written as "2.50".
                   Assert.StartsWith("LinkUp,Berat,Tanggal,Grup,Shift,Waktu Timbang,", lines(0))
                   Assert.DoesNotContain("FA", lines(0))
                   Assert.StartsWith("LI.01,2.50,", lines(1))
                   ' A file that cannot be written is reported.
                   Using locked As New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.None)
                       Assert.False(hist.save_csv(file, hist.DataGridView1, FileMode.Create))
                   End Using
                   Assert.Single(Messages)
                   Assert.StartsWith("Error", Messages(0))
                   Messages.Clear()
                   ' A range starting tomorrow leaves the grid empty, and Save CSV then reports
                   ' "Tabel kosong".
                   hist.dtDari.Value = DateTime.Now.AddDays(1)
                   hist.dtHingga.Value = DateTime.Now.AddDays(1)
                   hist.btRefresh.PerformClick()
                   hist.btSaveCSV.PerformClick()
                   Assert.Equal({"Tabel kosong"}, Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub RePrintPutsTheRowOnTheLabelAgain()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("CIGARETTE REJECT", prepare:=Sub() Weighing("LI01", "CIGARETTE REJECT, Filter", "02 Dec 2026 10:00:00", "2"))
                   main.CheckBox1.Checked = True
                   UsePdfPrinter()
                   Dim hist As History = OpenHistory(main, "LI01", New DateTime(2026, 12, 2), New DateTime(2026, 12, 2))
                   hist.DataGridView1.CurrentCell = hist.DataGridView1.Rows(0).Cells("LinkUp")
                   ' The print preview that Re-Print opens is closed by this handler.
                   Answer(Of PrintPreviewDialog)(Sub(p) p.Close())
                   hist.btReprint.PerformClick()
                   ' Re-Print copies the chosen row into the main form's print fields: link-up,
                   ' code, weight as a Decimal, RTC text, date and the full type string.
                   Assert.Equal("LI01", main.LU)
                   Assert.Equal("CIG1", main.cigCode)
                   Assert.Equal(2.5D, main.berat)
                   Assert.Equal("02 Dec 2026 10:00:00", main.RTC)
                   Assert.Equal("02 Dec 2026", main.Tanggal)
                   Assert.Equal("CIGARETTE REJECT, Filter", main.modePrint)
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteTakesOnlyARowOfTheSameDateAndShift()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("SAPON", prepare:=Sub()
                                                                     ' Two weighings on the same day differ only in
                                                                     ' shift, 2 and 3.
                                                                     Weighing("LI01", "SAPON, ", "02 Dec 2026 10:00:00", "2")
                                                                     Weighing("LI01", "SAPON, ", "02 Dec 2026 11:00:00", "3")
                                                                 End Sub)
                   ' With real time off, the main form's date and shift boxes decide which rows
                   ' may be deleted: 02 Dec, shift 2.
                   main.ckRealTime.Checked = False
                   main.txTanggal.Value = New DateTime(2026, 12, 2)
                   main.txShift.Text = "2"
                   Dim hist As History = OpenHistory(main, "", New DateTime(2026, 12, 2), New DateTime(2026, 12, 2))
                   ' Rows(1) is the 11:00 shift-3 row, so the delete is refused with the
                   ' date-and-shift message.
                   hist.DataGridView1.CurrentCell = hist.DataGridView1.Rows(1).Cells("LinkUp")
                   hist.btDelete.PerformClick()
                   Assert.Equal({"Tidak pada tanggal dan shift yang sama"}, Messages)
                   hist.DataGridView1.CurrentCell = hist.DataGridView1.Rows(0).Cells("LinkUp")
                   ' The Yes reply and the password are queued before the click that asks for
                   ' them.
                   Reply("Yes")
                   AnswerPassword("<PASSWORD>")
                   hist.btDelete.PerformClick()
                   Assert.Equal("Apakah anda yakin melakukan penghapusan?", Messages.Last)
                   Dim id As Object = Query("Ripper", "select CigWeigherID from Ripper_CigWeigher where Shift='2'").Rows(0)(0)
                   Dim deleted As DataTable = Query("Ripper", "select * from Ripper_DeleteHistory")
                   Assert.Equal(1, deleted.Rows.Count)
                   ' The weighing row itself stays in Ripper_CigWeigher, since its id is read back
                   ' here; Delete records that id with ModeLU 1, and the list then shows only the
                   ' shift-3 row.
                   Assert.Equal(id, deleted.Rows(0)("HistoryID"))
                   Assert.Equal(1, deleted.Rows(0)("ModeLU"))
                   Assert.Equal({"LI01 02 11:00"}, Listed(hist))
               End Sub)
    End Sub
End Class
