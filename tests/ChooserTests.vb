Imports System.Reflection

''' <summary>The choosers fill the main form from the FGHS and main databases, with rows each test inserts.</summary>
<Collection("Station")>
Public Class ChooserTests
    Private Shared Sub CigCode(ByVal cp As String, ByVal fa As String, ByVal cig As String, ByVal desc As String, ByVal po As String, ByVal rtc As String)
        Query("FGHS", "insert into cigcode (CP, FACode, CigCode, ProdDesc, PONumber, RTC) values (@p1, @p2, @p3, @p4, @p5, @p6)", cp, fa, cig, desc, po, rtc)
    End Sub

    ''' <summary>
    ''' OnKeyPress is protected on Control, so it is found by reflection with NonPublic and Instance
    ''' flags and invoked directly with ChrW(13), the Enter character; this runs the box's KeyPress
    ''' handling as if Enter were typed, without focus or a real keystroke.
    ''' </summary>
    Private Shared Sub PressEnter(ByVal box As TextBox)
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New KeyPressEventArgs(ChrW(13))})
    End Sub

    ''' <summary>
    ''' Returns the named cell of every row as text, in the grid's row order; ToString is called on
    ''' each Value, so every row must hold a value in that column.
    ''' </summary>
    Private Shared Function Column(ByVal grid As DataGridView, ByVal name As String) As String()
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(name).Value.ToString).ToArray
    End Function

    <Fact>
    Public Sub ChooseLuListsTheLinkUpsOfTheMode()
        Ui.Run(Sub()
                   ' The five CPs include a duplicate LI01 and an XX9 that matches neither the LI
                   ' nor the MI link-ups, so the chooser's de-duplication and filtering are both
                   ' exercised.
                   Dim main As MainPage = Start("CIGARETTE REJECT", prepare:=Sub()
                                                                                 For Each cp As String In {"LI01", "LI01", "mi04", "MI14", "XX9"}
                                                                                     CigCode(cp, "FA", "C", "D", "P", "01 Dec 2026")
                                                                                 Next
                                                                             End Sub)
                   Dim shown As String() = Nothing
                   ' The answer is registered before the click that opens the chooser; the handler
                   ' records every button caption and then picks mi04, and the asserts after the
                   ' click read what it captured.
                   Answer(Of Pilih)(Sub(p)
                                        shown = FindControls(Of Button)(p).Select(Function(b) b.Text).ToArray
                                        FindControls(Of Button)(p).Find(Function(b) b.Text = "mi04").PerformClick()
                                    End Sub)
                   main.Button2.PerformClick()
                   ' Of the five inserted CPs, LI01 appears once despite two rows and XX9 not at
                   ' all, leaving three buttons in this order.
                   Assert.Equal({"LI01", "mi04", "MI14"}, shown)
                   Assert.Equal("mi04", main.txLinkUp.Text)
                   main.Dispose()
                   ' The Ayakan mode takes only the MI link-ups ending in 4.
                   PickMode("RETURN AYAKAN")
                   ' After Dispose, reading the My.Forms default instance yields a fresh MainPage,
                   ' which has to be shown again for the new mode.
                   main = QuanoRia.My.MyProject.Forms.MainPage
                   main.Show()
                   ' This time the chooser is closed without a pick, so the link-up box must stay
                   ' as it was.
                   Answer(Of Pilih)(Sub(p)
                                        shown = FindControls(Of Button)(p).Select(Function(b) b.Text).ToArray
                                        p.Close()
                                    End Sub)
                   main.Button2.PerformClick()
                   ' LI01 is dropped here, while both the lower-case mi04 and upper-case MI14
                   ' stay, and closing without a choice leaves txLinkUp empty.
                   Assert.Equal({"mi04", "MI14"}, shown)
                   Assert.Equal("", main.txLinkUp.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub ChooseCigFillsTheCodesOfTheChosenRecentRow()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("CIGARETTE REJECT", prepare:=Sub()
                                                                                 ' Six LI01 rows, with i running from 1 to 6, get RTC
                                                                                 ' "01 Dec 2026" to "06 Dec 2026", and only row 5
                                                                                 ' gets an empty PO; the LI02 row below must not be
                                                                                 ' listed.
                                                                                 For i As Integer = 1 To 6
                                                                                     CigCode("LI01", "FA00000000" & i, "CIG" & i, "Rokok " & i, If(i = 5, "", "PO" & i), "0" & i & " Dec 2026")
                                                                                 Next
                                                                                 CigCode("LI02", "FA000000009", "CIG9", "Lain", "PO9", "09 Dec 2026")
                                                                                 ' The reject type table maps FA000000005 to Filter,
                                                                                 ' which the choice of that code must copy into
                                                                                 ' txTipe.
                                                                                 Query("Ripper", "insert into Ripper_RejectTipe (Deskripsi, FACode) values ('Filter', 'FA000000005')")
                                                                                 ' A history row for the same FA code carries another
                                                                                 ' description, yet the assert expects "Rokok 5", so
                                                                                 ' the description comes from the chosen cigcode row.
                                                                                 Query("FGHS", "insert into pohistory (CP, FACode, ProdDesc, RTC) values ('LI01', 'FA000000005', 'Dari history', '01 Dec 2026')")
                                                                             End Sub)
                   ' The link-up is set before the chooser opens, so only LI01 codes are offered.
                   main.txLinkUp.Text = "LI01"
                   Dim listed As String() = Nothing
                   Dim newest As Color
                   Answer(Of Pilih2)(Sub(p)
                                         ' Pump waits, with a limit of 3000, until the first row
                                         ' turns SkyBlue, because the colouring is not yet in
                                         ' place when the handler starts; the colour is read only
                                         ' afterwards.
                                         Pump(Function() p.DataGridView1.Rows(0).DefaultCellStyle.BackColor = Color.SkyBlue, 3000)
                                         newest = p.DataGridView1.Rows(0).DefaultCellStyle.BackColor
                                         listed = Column(p.DataGridView1, "CigCode")
                                         ' Rows are newest first, so Rows(1) is the second newest,
                                         ' CIG5, the row with the empty PO.
                                         p.DataGridView1.CurrentCell = p.DataGridView1.Rows(1).Cells("FACode")
                                         p.btPilih.PerformClick()
                                     End Sub)
                   main.btChooseCode.PerformClick()
                   ' Six LI01 rows yield five listed codes, newest RTC first: CIG6 from 06 Dec
                   ' down to CIG2, with the oldest, CIG1, and the LI02 code CIG9 left out.
                   Assert.Equal({"CIG6", "CIG5", "CIG4", "CIG3", "CIG2"}, listed)
                   Assert.Equal(Color.SkyBlue, newest)
                   Assert.Equal("CIG5", main.txCigaretteCode.Text)
                   Assert.Equal("FA000000005", main.txFACode.Text)
                   Assert.Equal("Rokok 5", main.txProdDesc.Text)
                   ' The chosen row's PO was empty, and the main form shows "0" in its place.
                   Assert.Equal("0", main.txPONumber.Text)
                   Assert.Equal("Filter", main.txTipe.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub TypingAnFaCodeShowsItsLatestDescription()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("CIGARETTE REJECT", prepare:=Sub()
                                                                                 ' Two history rows in one batch share the link-up
                                                                                 ' and FA code; 'Baru' has the later RTC, 02 Dec, and
                                                                                 ' is the one expected.
                                                                                 Query("FGHS", "insert into pohistory (CP, FACode, ProdDesc, RTC) values ('LI01', 'FA000000001', 'Lama', '01 Dec 2026') insert into pohistory (CP, FACode, ProdDesc, RTC) values ('LI01', 'FA000000001', 'Baru', '02 Dec 2026')")
                                                                             End Sub)
                   main.txLinkUp.Text = "LI01"
                   ' Setting Text is enough to trigger the lookup, with no button click; the
                   ' link-up is set first.
                   main.txFACode.Text = "FA000000001"
                   Assert.Equal("Baru", main.txProdDesc.Text)
                   ' No history for the code leaves the description as it was.
                   main.txFACode.Text = "FA000000002"
                   Assert.Equal("Baru", main.txProdDesc.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub OtherChecksTheCodesAndFillsTheMainForm()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("CIGARETTE REJECT", prepare:=Sub() CigCode("LI01", "FA000000001", "CIG1", "Rokok", "PO1", "01 Dec 2026"))
                   main.txLinkUp.Text = "LI01"
                   ' In the Pilih2 chooser, Button1 opens the Other form, which the next answer
                   ' fills in.
                   Answer(Of Pilih2)(Sub(p) p.Button1.PerformClick())
                   Answer(Of Other)(Sub(o)
                                        ' The four clicks walk through the checks in turn. "FA1"
                                        ' fails the 11-character length check, then the
                                        ' 11-character code fails on an empty cigarette code, then
                                        ' on an empty description, and the fourth click passes.
                                        ' That gives the three messages asserted below, in this
                                        ' order.
                                        o.txFACode.Text = "FA1"
                                        o.Button1.PerformClick()
                                        o.txFACode.Text = "FA000000777"
                                        o.Button1.PerformClick()
                                        o.txCigaretteCode.Text = "CIG7"
                                        o.Button1.PerformClick()
                                        o.txProdDesc.Text = "Rokok baru"
                                        o.Button1.PerformClick()
                                    End Sub)
                   main.btChooseCode.PerformClick()
                   Assert.Equal({"FA Code Not Completed (Must be 11 Character)", "Cigarette Code Kosong", "Deskripsi Kosong"}, Messages)
                   Assert.Equal("CIG7", main.txCigaretteCode.Text)
                   Assert.Equal("FA000000777", main.txFACode.Text)
                   Assert.Equal("Rokok baru", main.txProdDesc.Text)
                   ' A code entered through Other sets the PO number box to "-".
                   Assert.Equal("-", main.txPONumber.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub OutputListsEveryCigaretteCodeAndTakesAnOtherOne()
        Ui.Run(Sub()
                   ' In OUTPUT mode, the three rows on three link-ups hold only two distinct
                   ' codes, and no link-up is set on the main form before choosing.
                   Dim main As MainPage = Start("OUTPUT", prepare:=Sub()
                                                                       CigCode("LI01", "FA1", "CIG1", "D", "P", "01 Dec 2026")
                                                                       CigCode("LI02", "FA2", "CIG2", "D", "P", "01 Dec 2026")
                                                                       CigCode("LI03", "FA3", "CIG1", "D", "P", "01 Dec 2026")
                                                                   End Sub)
                   Dim listed As String() = Nothing
                   Answer(Of Pilih2)(Sub(p)
                                         listed = Column(p.DataGridView1, "CigCode")
                                         ' The list has a single column, so Cells(0) is the code;
                                         ' Rows(1) is CIG2.
                                         p.DataGridView1.CurrentCell = p.DataGridView1.Rows(1).Cells(0)
                                         p.btPilih.PerformClick()
                                     End Sub)
                   main.btChooseCode.PerformClick()
                   ' CIG1 appears once although two link-ups carry it, so the list holds distinct
                   ' codes across all link-ups.
                   Assert.Equal({"CIG1", "CIG2"}, listed)
                   Assert.Equal("CIG2", main.txCigaretteCode.Text)
                   ' A one-column list asks for any other code.
                   Answer(Of Pilih2)(Sub(p) p.Button1.PerformClick())
                   ' The text for the input prompt that Button1 raises is queued before the click
                   ' that leads to it.
                   AnswerInput("CIG8")
                   main.btChooseCode.PerformClick()
                   Assert.Equal("CIG8", main.txCigaretteCode.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub ChooseCfFiltersTheItemCodesAndSetsTheirType()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("SPILLAGE FEEDER", prepare:=Sub()
                                                                                ' Three item codes are inserted out of order, and
                                                                                ' the list is expected sorted: AB-03, CF-01, CF-02.
                                                                                Query("Ripper", "insert into Ripper_ItemCodeCF (Deskripsi) values ('CF-02') insert into Ripper_ItemCodeCF (Deskripsi) values ('CF-01') insert into Ripper_ItemCodeCF (Deskripsi) values ('AB-03')")
                                                                                ' CF-01 maps to type Kering, which choosing CF-01
                                                                                ' must put into txTipe.
                                                                                Query("Ripper", "insert into Ripper_TipeCF (Deskripsi, CF) values ('Kering', 'CF-01')")
                                                                            End Sub)
                   Dim listed As String() = Nothing
                   Dim filtered As String() = Nothing
                   Answer(Of Pilih2)(Sub(p)
                                         listed = Column(p.DataGridView1, "Deskripsi")
                                         p.TextBox1.Text = "CF"
                                         ' The filtered column is read only after Enter is
                                         ' pressed, when the typed "CF" has narrowed the list to
                                         ' the two CF codes, leaving AB-03 out.
                                         PressEnter(p.TextBox1)
                                         filtered = Column(p.DataGridView1, "Deskripsi")
                                         p.DataGridView1.CurrentCell = p.DataGridView1.Rows(0).Cells("Deskripsi")
                                         p.btPilih.PerformClick()
                                     End Sub)
                   main.btChooseCode.PerformClick()
                   Assert.Equal({"AB-03", "CF-01", "CF-02"}, listed)
                   Assert.Equal({"CF-01", "CF-02"}, filtered)
                   Assert.Equal("CF-01", main.txCigaretteCode.Text)
                   Assert.Equal("Kering", main.txTipe.Text)
                   ' In CF mode Other asks for the code.
                   Answer(Of Pilih2)(Sub(p) p.Button1.PerformClick())
                   AnswerInput("CF-99")
                   main.btChooseCode.PerformClick()
                   Assert.Equal("CF-99", main.txCigaretteCode.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub ChooseCutFillerFillsItsBox()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("RETURN AYAKAN", prepare:=Sub() Query("Ripper", "insert into Ripper_ItemCodeCF (Deskripsi) values ('CF-01')"))
                   ' The flag starts True, so the Assert.False below fails if the handler never
                   ' ran; it passes only when the handler reads a hidden Other button.
                   Dim other As Boolean = True
                   Answer(Of Pilih2)(Sub(p)
                                         other = p.Button1.Visible
                                         p.DataGridView1.CurrentCell = p.DataGridView1.Rows(0).Cells("Deskripsi")
                                         p.btPilih.PerformClick()
                                     End Sub)
                   ' The cut-filler chooser fills txCutFiller rather than the cigarette code box.
                   main.btChooseCutFiller.PerformClick()
                   Assert.False(other)
                   Assert.Equal("CF-01", main.txCutFiller.Text)
               End Sub)
    End Sub
End Class
