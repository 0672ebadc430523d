Imports System.Data.SQLite
Imports System.IO
Imports System.Reflection

''' <summary>PRINT and the settings behind passwords, with the label printer being the cups-pdf queue PDF.</summary>
<Collection("Station")>
Public Class PrintTests
    ''' <summary>
    ''' The label test waits for a new file in this folder under the user's profile.
    ''' </summary>
    Private Shared ReadOnly PdfFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    Private Shared Function Counter(ByVal main As MainPage) As Integer
        ' Reads the private counter field by reflection, so the print tests can compare it with
        ' the rows already saved.
        Return CInt(GetType(MainPage).GetField("counter", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main))
    End Function

    <Fact>
    Public Sub SetPrinterSavesTheChosenQueue()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("SAPON")
                   AnswerPassword("ripper")
                   ' Both answers are set up before the click: the password first, then the Print
                   ' dialog, whose first combo box gets the PDF queue.
                   AnswerDialog("Print", Sub(d)
                                       FindControls(Of ComboBox)(d)(0).SelectedItem = "PDF"
                                       Press(d, "OK")
                                   End Sub)
                   main.btSetPrinter.PerformClick()
                   Dim ds As New DataSet
                   ds.ReadXml(Path.Combine(WorkDir, "PrinterConfig.xml"))
                   ' The queue name is stored in the first column of the first row of
                   ' PrinterConfig.xml.
                   Assert.Equal("PDF", ds.Tables(0).Rows(0)(0))
                   Assert.Equal({"Done"}, Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub PrintSavesTheWeighingPrintsTheLabelAndAsksTheModeAgain()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("SAPON", prepare:=Sub()
                                                                     UsePdfPrinter()
                                                                     ' Prepared before the form starts, and the form
                                                                     ' later shows the scale's 12.5 as 12.50.
                                                                     ScaleStandIn("12.5")
                                                                 End Sub)
                   ' Assert.True fails with this text if Pump gives up before the reading reaches
                   ' the form.
                   Assert.True(Pump(Function() main.txGrossWeight.Text = "12.50"), "no weight from the scale")
                   main.txLinkUp.Text = "LI01"
                   main.cbGrup.Text = "B"
                   ' The shift is taken from the form, which fills it itself.
                   Dim shift As String = main.txShift.Text
                   Dim before As DateTime = DateTime.Now
                   ' The mode answer is ready for the picker that comes back after the print.
                   PickMode("WINNOWER")
                   main.btPrint.PerformClick()
                   Dim rows As DataTable = Query("Ripper", "select * from Ripper_CigWeigher")
                   Assert.Equal(1, rows.Rows.Count)
                   Dim row As DataRow = rows.Rows(0)
                   Assert.Equal("LI01", row("LinkUp"))
                   Assert.Equal(12.5D, CDec(row("Berat")))
                   Assert.Equal("B", row("Grup"))
                   Assert.Equal(shift, row("Shift"))
                   ' The recorded date runs seven hours behind the clock, so a weighing at 03:00
                   ' on 2 Dec is saved under 1 Dec.
                   Assert.Equal(DateTime.Now.AddHours(-7).Date, row("Tanggal"))
                   ' RTC must fall between just before the print and just after it.
                   Assert.InRange(CDate(row("RTC")), before.AddSeconds(-1), DateTime.Now.AddSeconds(1))
                   Assert.Equal("SAPON, ", row("Tipe"))
                   Assert.Equal(Environment.MachineName, row("ComputerName"))
                   ' The counter is 1 because this is the only saved row for its link-up, date and
                   ' shift.
                   Assert.Equal(1, Counter(main))
                   Assert.Empty(Messages)
                   ' The form is cleared and the mode picker came back.
                   Assert.Equal("", main.txLinkUp.Text)
                   Assert.Equal("WINNOWER", main.btMode.Text)
                   ' The label file may appear after the click returns. So it is waited for, up to
                   ' 30000 ms, and only files written since the print count.
                   Assert.True(Pump(Function() Directory.Exists(PdfFolder) AndAlso New DirectoryInfo(PdfFolder).GetFiles().Any(Function(f) f.LastWriteTime >= before), 30000), "no label reached the PDF queue")
               End Sub)
    End Sub

    <Fact>
    Public Sub PrintRefusesEmptyFieldsShortFaCodeAndMovingWeight()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("CF KURASAN")
                   ' Real-time reading is turned off in every test here that types a weight by
                   ' hand.
                   main.ckRealTime.Checked = False
                   ' Each click reports only the first failing check. Nothing filled gives Batch
                   ' No Empty, then Item Code Empty, then Tipe Empty.
                   main.btPrint.PerformClick()
                   main.txPONumber.Text = "B-01"
                   main.txGrossWeight.Text = "4.5"
                   main.txLinkUp.Text = "MI04"
                   main.btPrint.PerformClick()
                   main.txCigaretteCode.Text = "CF-7"
                   main.btPrint.PerformClick()
                   Assert.Equal({"Batch No Empty", "Item Code Empty", "Tipe Empty"}, Messages)
                   ' The first form is cleaned up before the second mode starts: tables and
                   ' Messages are cleared and the form is disposed.
                   ClearTables()
                   Messages.Clear()
                   main.Dispose()
                   main = Start("CIGARETTE REJECT")
                   main.ckRealTime.Checked = False
                   main.txShift.Text = "1"
                   main.txLinkUp.Text = "LI01"
                   main.txCigaretteCode.Text = "C1"
                   main.txFACode.Text = "FA123"
                   main.txProdDesc.Text = "Desc"
                   main.txPONumber.Text = "0"
                   main.txGrossWeight.Text = "1"
                   main.cbGrup.Text = "A"
                   main.btPrint.PerformClick()
                   main.txResource.Items.Add("R1")
                   main.txResource.Text = "R1"
                   ' With a resource given, the next check is the FA code, and FA123 has 5
                   ' characters, not 11.
                   main.btPrint.PerformClick()
                   main.txFACode.Text = "FA123456789"
                   ' FA123456789 has 11 characters, so the pink weight box alone now makes the
                   ' print refuse with Berat invalid.
                   main.txGrossWeight.BackColor = Color.Pink
                   main.btPrint.PerformClick()
                   ' The reject type may stay empty in this mode; everything else is checked first.
                   Assert.Equal({"Resource Empty", "FA Code Not Completed (Must be 11 Character)", "Berat invalid"}, Messages)
                   ' None of the refused prints saved a row.
                   Assert.Equal(0, Query("Ripper", "select * from Ripper_CigWeigher").Rows.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub CounterFollowsTheRowsOfTheLinkUpDateAndShift()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("SAPON")
                   main.ckRealTime.Checked = False
                   ' The counter matches rows on this date and shift, together with the link-up.
                   main.txTanggal.Value = New DateTime(2026, 12, 1)
                   main.txShift.Text = "2"
                   For Each r As String() In {({"LI01", "2"}), ({"LI01", "2"}), ({"LI01", "3"}), ({"LI02", "2"})}
                       ' Two of these rows match LI01, 1 Dec, shift 2. The others differ in shift,
                       ' link-up or, below, date.
                       Query("Ripper", "insert into Ripper_CigWeigher (LinkUp, Tanggal, Shift, Berat) values (@p1, '01 Dec 2026', @p2, 1)", r(0), r(1))
                   Next
                   Query("Ripper", "insert into Ripper_CigWeigher (LinkUp, Tanggal, Shift, Berat) values ('LI01', '02 Dec 2026', '2', 1)")
                   main.txLinkUp.Text = "LI01"
                   main.txGrossWeight.Text = "2.25"
                   main.cbGrup.Text = "C"
                   PickMode("SAPON")
                   main.btPrint.PerformClick()
                   ' 3 = the two matching rows + the one just printed. The shift 3, LI02 and 2 Dec
                   ' rows are not counted.
                   Assert.Equal(3, Counter(main))
                   ' Without a saved printer the weighing is kept but nothing prints.
                   Assert.Equal({"Setting Barcode tidak ditemukan"}, Messages)
                   Assert.Equal(3, Query("Ripper", "select * from Ripper_CigWeigher where linkup='LI01' and tanggal='01 Dec 2026' and shift='2'").Rows.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub SetComSerialStoresANumberOnly()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("SAPON")
                   AnswerPassword("ripper")
                   AnswerInput("3")
                   ' Each click asks for the password again, so each gets its own answer.
                   main.btSetCOMSerial.PerformClick()
                   AnswerPassword("ripper")
                   AnswerInput("tiga")
                   main.btSetCOMSerial.PerformClick()
                   Assert.Equal({"Done", "Invalid Format"}, Messages)
                   ' The refused second input leaves the stored port at 3.
                   Assert.Equal(3, Query("Ripper", "select WeigherPort from Ripper_Config").Rows(0)(0))
               End Sub)
    End Sub

    <Fact>
    Public Sub SetTareAsksAgainUntilANumberAndStoresIt()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("CF KURASAN")
                   AnswerPassword("ripper")
                   AnswerInput("dua")
                   AnswerInput("2")
                   ' The first answer is refused with one message and the input is asked for
                   ' again, which takes the second answer.
                   main.btSet.PerformClick()
                   Assert.Equal({"Invalid format"}, Messages)
                   Assert.Equal("2", main.txPengurang.Text)
                   Using c As New SQLiteConnection("Data Source=" & Path.Combine(WorkDir, "myDB.s3db"))
                       c.Open()
                       ' In CF KURASAN the tare is kept in the CF column of the local config.
                       Assert.Equal("2", New SQLiteCommand("select CF from config", c).ExecuteScalar())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub PreviewIsTurnedOnWithItsOwnPassword()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("SAPON")
                   AnswerPassword("preview")
                   ' Button6 takes a different password from the settings buttons and turns on
                   ' CheckBox1.
                   main.Button6.PerformClick()
                   Assert.True(main.CheckBox1.Checked)
               End Sub)
    End Sub
End Class
