''' <summary>
''' Lets the operator pick a working mode for MainPage: each click handler reconfigures the shared
''' MainPg form's controls for that mode, calls MainPg.ClearData and closes this dialog. Every
''' handler sets OK to True first, enables tmWeigher, checks ckRealTime, locks txGrossWeight and
''' copies the clicked button's caption into MainPg.btMode. The handlers differ in which code,
''' batch/PO, resource, tare (txPengurang) and cut-filler fields they show, and in how they fill
''' txTipe: with fixed LES/NON LES entries, from a database table, or not at all. MainPg must be
''' assigned before any button is clicked. State a handler does not touch, such as MainPg.mode in
''' most handlers, keeps whatever value an earlier mode left.
''' </summary>
Public Class Mode

    ''' <summary>
    ''' Within this class only the mode click handlers set this to True, so it stays False if the
    ''' dialog closes without one of them running.
    ''' </summary>
    Public OK As Boolean = False
    ''' <summary>
    ''' The form whose controls every handler rewrites; each handler dereferences it at once, so it
    ''' must be set before the dialog can be used.
    ''' </summary>
    Public MainPg As MainPage

    ''' <summary>
    ''' Configures a plain weighing mode: every code, PO, resource, type and cut-filler control is
    ''' hidden and the weight label reads "Berat". Its effect on MainPg is the same as
    ''' Button6_Click. Neither assigns MainPg.mode nor touches the link-up controls.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OK = True

        MainPg.btSet.Hide()
        MainPg.txPengurang.Hide()

        MainPg.btTipeCF.Visible = False
        MainPg.btCigRejectTipe.Visible = False

        ' Locked as well as hidden, so the field that the batch-style handlers unlock does not
        ' stay editable.
        MainPg.txPONumber.ReadOnly = True

        MainPg.btChooseCode.Visible = False
        MainPg.lbCigCode.Visible = False
        MainPg.lbFACode.Visible = False
        MainPg.lbDesc.Visible = False
        MainPg.lbPONumber.Visible = False
        MainPg.Label4.Text = "Berat"
        MainPg.txPONumber.Visible = False
        MainPg.txCigaretteCode.Visible = False
        MainPg.txFACode.Visible = False
        MainPg.txProdDesc.Visible = False

        ' Every handler enables tmWeigher and checks ckRealTime, so both end up on whichever mode
        ' was active before.
        MainPg.tmWeigher.Enabled = True

        MainPg.txGrossWeight.ReadOnly = True
        MainPg.txTanggal.Enabled = True

        ' sender is the clicked button and its Text is read late-bound, so MainPg.btMode shows
        ' this dialog's caption for the chosen mode.
        MainPg.btMode.Text = sender.text

        MainPg.lbResource.Visible = False
        MainPg.txResource.Visible = False
        MainPg.btResource.Visible = False

        MainPg.btItemCodeCF.Visible = False

        MainPg.ckRealTime.Checked = True

        MainPg.lbTipe.Visible = False
        MainPg.txTipe.Visible = False

        MainPg.lbCutFillerCode.Visible = False
        MainPg.lbRipperShortCode.Visible = False
        MainPg.txCutFiller.Visible = False
        MainPg.txRipper.Visible = False
        MainPg.btChooseCutFiller.Visible = False
        MainPg.btChooseRipper.Visible = False
        MainPg.btRipperShort.Visible = False

        ' Undoes the disabled state that the reject-type and CF-type handlers leave on txTipe,
        ' even though the list is hidden in this mode.
        MainPg.txTipe.Enabled = True

        ' As in each handler, called only after every control is configured and just before the
        ' dialog closes.
        MainPg.ClearData()

        Me.Close()
    End Sub
    ''' <summary>
    ''' Handles "CIGARETTE REJECT". The type list is loaded from the _rejecttipe table.
    ''' </summary>
    Private Sub btCigaretteReject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCigaretteReject.Click
        OK = True

        MainPg.btSet.Hide()
        MainPg.txPengurang.Hide()

        MainPg.btTipeCF.Visible = False

        ' The PO number is shown but read-only here. Only the handlers that relabel it "Batch"
        ' make it editable.
        MainPg.txPONumber.ReadOnly = True

        MainPg.btChooseCode.Visible = True
        MainPg.lbCigCode.Visible = True
        MainPg.lbFACode.Visible = True
        MainPg.lbDesc.Visible = True
        MainPg.txCigaretteCode.Visible = True
        MainPg.txFACode.Visible = True
        MainPg.txProdDesc.Visible = True
        MainPg.lbPONumber.Visible = True
        MainPg.lbPONumber.Text = "PO Number"
        MainPg.txPONumber.Visible = True
        ' This is the only handler that shows btResource. All the others hide it.
        MainPg.btResource.Visible = True

        MainPg.btItemCodeCF.Visible = False

        MainPg.btChooseCode.Text = "Choose Cig"
        MainPg.lbCigCode.Text = "Cigarette Code"

        MainPg.lbResource.Visible = True
        MainPg.txResource.Visible = True

        MainPg.tmWeigher.Enabled = True

        MainPg.Label4.Text = "Berat"

        MainPg.txGrossWeight.ReadOnly = True
        MainPg.txTanggal.Enabled = True

        MainPg.btMode.Text = sender.text

        ' Repeats the resource visibility set above. Both assignments give True, so the fields
        ' stay visible.
        MainPg.lbResource.Visible = True
        MainPg.txResource.Visible = True

        MainPg.ckRealTime.Checked = True

        MainPg.btCigRejectTipe.Visible = True
        MainPg.lbTipe.Text = "Tipe RS"

        MainPg.lbTipe.Visible = True
        MainPg.txTipe.Visible = True
        MainPg.txTipe.Items.Clear()

        ' The reject type list is filled but left disabled. The modes with the LES/NON LES list,
        ' and those that hide the list, set Enabled back to True.
        MainPg.txTipe.Enabled = False

        ' The table name is MainPage's shared DBName plus "_rejecttipe". GROUP BY deskripsi
        ' returns each description once, so repeated descriptions in the table appear only once in
        ' the list. Fill opens the connection if it is closed and leaves it in the state it found
        ' it.
        Dim da As New System.Data.SqlClient.SqlDataAdapter("select deskripsi from " & MainPage.DBName & "_rejecttipe group by deskripsi", MainPg.sql_conn)
        Dim dt As New DataTable
        da.Fill(dt)

        Dim i As Short
        ' The counter is 1-based and i - 1 is the row index. With zero rows the body never runs
        ' and the list stays empty. "Deskripsi" matches the selected deskripsi column because
        ' DataTable column lookup falls back to a case-insensitive match.
        For i = 1 To dt.Rows.Count
            MainPg.txTipe.Items.Add(dt.Rows(i - 1).Item("Deskripsi").ToString)
        Next

        MainPg.lbCutFillerCode.Visible = False
        MainPg.lbRipperShortCode.Visible = False
        MainPg.txCutFiller.Visible = False
        MainPg.txRipper.Visible = False
        MainPg.btChooseCutFiller.Visible = False
        MainPg.btChooseRipper.Visible = False
        MainPg.btRipperShort.Visible = False

        MainPg.ClearData()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles "CF KURASAN". Along with Ayakan, it is one of two modes that show btSet and
    ''' txPengurang, here filled from the "CF" setting.
    ''' </summary>
    Private Sub btCFKurasan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCFKurasan.Click
        OK = True

        ' Only this handler and Button4_Click assign MainPg.mode: "CF" here and "Ayakan" there.
        MainPg.mode = "CF"
        MainPg.btTipeCF.Visible = False
        MainPg.btCigRejectTipe.Visible = False

        MainPg.btChooseCode.Visible = True
        MainPg.lbCigCode.Visible = True
        MainPg.lbFACode.Visible = False
        MainPg.lbDesc.Visible = False
        MainPg.Label4.Text = "Berat Bersih"
        MainPg.txCigaretteCode.Visible = True
        MainPg.txFACode.Visible = False
        MainPg.txProdDesc.Visible = False
        MainPg.lbPONumber.Visible = True
        MainPg.lbPONumber.Text = "Batch"
        MainPg.txPONumber.Visible = True
        ' The same label and text box serve as "Batch" here, typed by the operator, and as a
        ' read-only "PO Number" in the reject mode.
        MainPg.txPONumber.ReadOnly = False
        MainPg.btResource.Visible = False

        MainPg.btItemCodeCF.Visible = True

        MainPg.btChooseCode.Text = "Choose CF"
        MainPg.lbCigCode.Text = "Item Code"

        MainPg.lbResource.Visible = False
        MainPg.txResource.Visible = False

        MainPg.btSet.Show()

        MainPg.txPengurang.Show()
        ' Prefills the tare from the CF column of the first settings row. dtSetting must hold at
        ' least one row, or Rows(0) throws.
        MainPg.txPengurang.Text = MainPg.dtSetting.Rows(0).Item("CF")


        MainPg.tmWeigher.Enabled = True

        MainPg.txGrossWeight.ReadOnly = True
        MainPg.txTanggal.Enabled = True

        MainPg.btMode.Text = sender.text

        MainPg.ckRealTime.Checked = True

        MainPg.lbTipe.Text = "Tipe"

        MainPg.lbTipe.Visible = True
        MainPg.txTipe.Visible = True
        MainPg.txTipe.Items.Clear()
        ' The list is cleared first, so switching modes repeatedly never duplicates the two fixed
        ' entries. It is enabled further down.
        MainPg.txTipe.Items.Add("LES")
        MainPg.txTipe.Items.Add("NON LES")

        MainPg.lbCutFillerCode.Visible = False
        MainPg.lbRipperShortCode.Visible = False
        MainPg.txCutFiller.Visible = False
        MainPg.txRipper.Visible = False
        MainPg.btChooseCutFiller.Visible = False
        MainPg.btChooseRipper.Visible = False
        MainPg.btRipperShort.Visible = False

        MainPg.txTipe.Enabled = True

        MainPg.ClearData()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets the "Ayakan" mode. Cigarette code, FA code and description are shown and PO is hidden.
    ''' The tare is prefilled from the Ayakan setting and the reject-type list is loaded disabled.
    ''' This is the only handler that shows the cut-filler controls.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        OK = True

        MainPg.mode = "Ayakan"
        MainPg.btTipeCF.Visible = False

        MainPg.btSet.Show()

        MainPg.btCigRejectTipe.Visible = False

        MainPg.txPONumber.ReadOnly = True

        MainPg.btChooseCode.Visible = True
        MainPg.lbCigCode.Visible = True
        MainPg.lbDesc.Visible = True
        MainPg.txCigaretteCode.Visible = True
        MainPg.lbFACode.Visible = True
        MainPg.txFACode.Visible = True
        MainPg.txProdDesc.Visible = True
        MainPg.lbPONumber.Visible = False
        MainPg.lbPONumber.Text = "PO Number"
        MainPg.txPONumber.Visible = False
        MainPg.btResource.Visible = False

        MainPg.btItemCodeCF.Visible = True

        MainPg.btChooseCode.Text = "Choose Cig"
        MainPg.lbCigCode.Text = "Cigarette Code"

        MainPg.lbResource.Visible = True
        MainPg.txResource.Visible = True

        MainPg.tmWeigher.Enabled = True

        MainPg.txPengurang.Show()
        ' ToString turns a DBNull cell into an empty string. The Rows(0) lookup still needs at
        ' least one settings row.
        MainPg.txPengurang.Text = MainPg.dtSetting.Rows(0).Item("Ayakan").ToString

        MainPg.Label4.Text = "Berat"

        MainPg.txGrossWeight.ReadOnly = True
        MainPg.txTanggal.Enabled = True

        MainPg.btMode.Text = sender.text

        ' These later assignments override the True values set a few lines above, so the resource
        ' fields end up hidden in this mode.
        MainPg.lbResource.Visible = False
        MainPg.txResource.Visible = False

        MainPg.ckRealTime.Checked = True

        MainPg.lbTipe.Text = "Tipe RS"
        MainPg.lbTipe.Visible = True
        MainPg.txTipe.Visible = True
        MainPg.txTipe.Items.Clear()

        ' Disabled like the cigarette reject list. The query below fills it from the same
        ' _rejecttipe table.
        MainPg.txTipe.Enabled = False

        ' Same distinct-description query and fill loop as the reject handler. An empty table
        ' leaves the list empty.
        Dim da As New System.Data.SqlClient.SqlDataAdapter("select deskripsi from " & MainPage.DBName & "_rejecttipe group by deskripsi", MainPg.sql_conn)
        Dim dt As New DataTable
        da.Fill(dt)

        Dim i As Short
        For i = 1 To dt.Rows.Count
            MainPg.txTipe.Items.Add(dt.Rows(i - 1).Item("Deskripsi").ToString)
        Next

        MainPg.lbCutFillerCode.Visible = True
        MainPg.lbRipperShortCode.Visible = False
        MainPg.txCutFiller.Visible = True
        MainPg.txRipper.Visible = False
        MainPg.btChooseCutFiller.Visible = True
        MainPg.btChooseRipper.Visible = False
        MainPg.btRipperShort.Visible = False

        MainPg.ClearData()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles "MAKER". It shows the link-up fields (Label3, Button2, txLinkUp) and hides the tare
    ''' and the type list buttons of the previous mode.
    ''' </summary>
    Private Sub btMaker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMaker.Click

        OK = True

        MainPg.btSet.Hide()
        MainPg.txPengurang.Hide()
        MainPg.btTipeCF.Visible = False
        MainPg.btCigRejectTipe.Visible = False

        MainPg.Label3.Visible = True
        MainPg.Button2.Visible = True
        MainPg.txLinkUp.Visible = True


        MainPg.btChooseCode.Visible = True
        MainPg.lbCigCode.Visible = True
        MainPg.lbFACode.Visible = False
        MainPg.lbDesc.Visible = False
        MainPg.Label4.Text = "Berat Bersih"
        MainPg.txCigaretteCode.Visible = True
        MainPg.txFACode.Visible = False
        MainPg.txProdDesc.Visible = False
        MainPg.lbPONumber.Visible = True
        MainPg.lbPONumber.Text = "Batch"
        MainPg.txPONumber.Visible = True
        ' Batch entry is editable in this mode, unlike the PO number of the reject mode.
        MainPg.txPONumber.ReadOnly = False
        MainPg.btResource.Visible = False

        MainPg.btItemCodeCF.Visible = True

        MainPg.btChooseCode.Text = "Choose Cig"
        ' This mode uses the label "Cig Code" rather than the "Cigarette Code" set by the reject
        ' and Ayakan handlers.
        MainPg.lbCigCode.Text = "Cig Code"

        MainPg.lbResource.Visible = False
        MainPg.txResource.Visible = False

        MainPg.tmWeigher.Enabled = True

        MainPg.txGrossWeight.ReadOnly = True
        MainPg.txTanggal.Enabled = True

        MainPg.btMode.Text = sender.text

        MainPg.ckRealTime.Checked = True

        MainPg.lbTipe.Text = "Tipe"

        MainPg.lbTipe.Visible = True
        MainPg.txTipe.Visible = True
        ' Cleared before adding, so choosing this mode again does not duplicate LES and NON LES.
        MainPg.txTipe.Items.Clear()
        MainPg.txTipe.Items.Add("LES")
        MainPg.txTipe.Items.Add("NON LES")
        MainPg.txTipe.Enabled = True

        MainPg.lbCutFillerCode.Visible = False
        MainPg.lbRipperShortCode.Visible = False
        MainPg.txCutFiller.Visible = False
        MainPg.txRipper.Visible = False
        MainPg.btChooseCutFiller.Visible = False
        MainPg.btChooseRipper.Visible = False
        MainPg.btRipperShort.Visible = False

        MainPg.ClearData()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Handles this dialog's own Button2, which is a different control from MainPg.Button2. It
    ''' configures MainPg exactly as btMaker_Click does, except that it hides MainPg.Label3,
    ''' MainPg.Button2 and txLinkUp instead of showing them.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        OK = True

        MainPg.btSet.Hide()
        MainPg.txPengurang.Hide()
        MainPg.btTipeCF.Visible = False
        MainPg.btCigRejectTipe.Visible = False

        ' This is the only handler that hides the link-up controls again after the Maker-style
        ' handlers show them. The other handlers leave them as they were.
        MainPg.Label3.Visible = False
        MainPg.Button2.Visible = False
        MainPg.txLinkUp.Visible = False

        MainPg.btChooseCode.Visible = True
        MainPg.lbCigCode.Visible = True
        MainPg.lbFACode.Visible = False
        MainPg.lbDesc.Visible = False
        MainPg.Label4.Text = "Berat Bersih"
        MainPg.txCigaretteCode.Visible = True
        MainPg.txFACode.Visible = False
        MainPg.txProdDesc.Visible = False
        MainPg.lbPONumber.Visible = True
        MainPg.lbPONumber.Text = "Batch"
        MainPg.txPONumber.Visible = True
        MainPg.txPONumber.ReadOnly = False
        MainPg.btResource.Visible = False

        MainPg.btItemCodeCF.Visible = True

        MainPg.btChooseCode.Text = "Choose Cig"
        MainPg.lbCigCode.Text = "Cig Code"

        MainPg.lbResource.Visible = False
        MainPg.txResource.Visible = False

        MainPg.tmWeigher.Enabled = True

        MainPg.txGrossWeight.ReadOnly = True
        MainPg.txTanggal.Enabled = True

        MainPg.btMode.Text = sender.text

        MainPg.ckRealTime.Checked = True

        MainPg.lbTipe.Visible = True
        MainPg.lbTipe.Text = "Tipe"

        MainPg.txTipe.Visible = True
        MainPg.txTipe.Items.Clear()
        MainPg.txTipe.Items.Add("LES")
        MainPg.txTipe.Items.Add("NON LES")
        ' Enabled explicitly because the reject-type and CF-type handlers leave the list disabled.
        MainPg.txTipe.Enabled = True

        MainPg.lbCutFillerCode.Visible = False
        MainPg.lbRipperShortCode.Visible = False
        MainPg.txCutFiller.Visible = False
        MainPg.txRipper.Visible = False
        MainPg.btChooseCutFiller.Visible = False
        MainPg.btChooseRipper.Visible = False
        MainPg.btRipperShort.Visible = False


        MainPg.ClearData()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles this form's Button3, captioned "PACKER". It matches Maker.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        OK = True

        MainPg.btSet.Hide()
        MainPg.txPengurang.Hide()
        MainPg.btTipeCF.Visible = False
        MainPg.btCigRejectTipe.Visible = False

        ' Link-up controls are shown as in btMaker_Click and stay visible until Button2_Click
        ' hides them.
        MainPg.Label3.Visible = True
        MainPg.Button2.Visible = True
        MainPg.txLinkUp.Visible = True

        MainPg.btChooseCode.Visible = True
        MainPg.lbCigCode.Visible = True
        MainPg.lbFACode.Visible = False
        MainPg.lbDesc.Visible = False
        MainPg.Label4.Text = "Berat Bersih"
        MainPg.txCigaretteCode.Visible = True
        MainPg.txFACode.Visible = False
        MainPg.txProdDesc.Visible = False
        MainPg.lbPONumber.Visible = True
        MainPg.lbPONumber.Text = "Batch"
        MainPg.txPONumber.Visible = True
        MainPg.txPONumber.ReadOnly = False
        MainPg.btResource.Visible = False

        MainPg.btItemCodeCF.Visible = True

        MainPg.btChooseCode.Text = "Choose Cig"
        MainPg.lbCigCode.Text = "Cig Code"

        MainPg.lbResource.Visible = False
        MainPg.txResource.Visible = False

        MainPg.tmWeigher.Enabled = True

        MainPg.txGrossWeight.ReadOnly = True
        MainPg.txTanggal.Enabled = True

        ' Because the caption comes from sender, the main page's mode button text follows this
        ' button's own Text.
        MainPg.btMode.Text = sender.text

        MainPg.ckRealTime.Checked = True

        MainPg.lbTipe.Visible = True
        MainPg.lbTipe.Text = "Tipe"
        MainPg.txTipe.Visible = True
        MainPg.txTipe.Items.Clear()
        MainPg.txTipe.Items.Add("LES")
        MainPg.txTipe.Items.Add("NON LES")
        MainPg.txTipe.Enabled = True

        MainPg.lbCutFillerCode.Visible = False
        MainPg.lbRipperShortCode.Visible = False
        MainPg.txCutFiller.Visible = False
        MainPg.txRipper.Visible = False
        MainPg.btChooseCutFiller.Visible = False
        MainPg.btChooseRipper.Visible = False
        MainPg.btRipperShort.Visible = False

        MainPg.ClearData()

        Me.Close()


    End Sub

    Private Sub Mode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Configures a CF-type mode. Item code and editable batch entry work as in CF Kurasan, but
    ''' there is no tare field. btTipeCF is shown, which no other handler does, and the type list is
    ''' loaded from the _tipecf table and left disabled.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        OK = True

        MainPg.btSet.Hide()
        MainPg.txPengurang.Hide()

        MainPg.btTipeCF.Visible = True
        MainPg.btCigRejectTipe.Visible = False

        MainPg.btChooseCode.Visible = True
        MainPg.lbCigCode.Visible = True
        MainPg.lbFACode.Visible = False
        MainPg.lbDesc.Visible = False
        MainPg.Label4.Text = "Berat Bersih"
        MainPg.txCigaretteCode.Visible = True
        MainPg.txFACode.Visible = False
        MainPg.txProdDesc.Visible = False
        MainPg.lbPONumber.Visible = True
        MainPg.lbPONumber.Text = "Batch"
        MainPg.txPONumber.Visible = True
        MainPg.txPONumber.ReadOnly = False
        MainPg.btResource.Visible = False

        MainPg.btItemCodeCF.Visible = True

        ' Uses the same "Choose CF" caption and "Item Code" label as CF Kurasan, so both CF modes
        ' present the code field alike.
        MainPg.btChooseCode.Text = "Choose CF"
        MainPg.lbCigCode.Text = "Item Code"

        MainPg.lbResource.Visible = False
        MainPg.txResource.Visible = False


        MainPg.tmWeigher.Enabled = True

        MainPg.txGrossWeight.ReadOnly = True
        MainPg.txTanggal.Enabled = True

        MainPg.btMode.Text = sender.text

        MainPg.ckRealTime.Checked = True

        MainPg.lbTipe.Visible = True
        MainPg.lbTipe.Text = "Tipe CF"
        MainPg.txTipe.Visible = True

        ' Disabled before filling, like the reject lists, and only a later handler that re-enables
        ' txTipe turns it back on.
        MainPg.txTipe.Enabled = False

        MainPg.txTipe.Items.Clear()

        ' The table name is DBName plus "_tipecf". GROUP BY returns each description once, and
        ' zero rows leave the list empty.
        Dim da As New System.Data.SqlClient.SqlDataAdapter("select deskripsi from " & MainPage.DBName & "_tipecf group by deskripsi", MainPg.sql_conn)
        Dim dt As New DataTable
        da.Fill(dt)

        Dim i As Short
        For i = 1 To dt.Rows.Count
            MainPg.txTipe.Items.Add(dt.Rows(i - 1).Item("Deskripsi").ToString)
        Next


        MainPg.lbCutFillerCode.Visible = False
        MainPg.lbRipperShortCode.Visible = False
        MainPg.txCutFiller.Visible = False
        MainPg.txRipper.Visible = False
        MainPg.btChooseCutFiller.Visible = False
        MainPg.btChooseRipper.Visible = False
        MainPg.btRipperShort.Visible = False

        MainPg.ClearData()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Gives MainPg the same configuration as Button1_Click: all entry fields are hidden, the label
    ''' reads "Berat", and the type list is hidden but re-enabled.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        OK = True

        MainPg.btSet.Hide()
        MainPg.txPengurang.Hide()
        MainPg.btTipeCF.Visible = False
        MainPg.btCigRejectTipe.Visible = False

        MainPg.txPONumber.ReadOnly = True

        MainPg.btChooseCode.Visible = False
        MainPg.lbCigCode.Visible = False
        MainPg.lbFACode.Visible = False
        MainPg.lbDesc.Visible = False
        MainPg.lbPONumber.Visible = False
        MainPg.Label4.Text = "Berat"
        MainPg.txPONumber.Visible = False
        MainPg.txCigaretteCode.Visible = False
        MainPg.txFACode.Visible = False
        MainPg.txProdDesc.Visible = False

        MainPg.tmWeigher.Enabled = True

        MainPg.txGrossWeight.ReadOnly = True
        MainPg.txTanggal.Enabled = True

        MainPg.btMode.Text = sender.text

        MainPg.lbResource.Visible = False
        MainPg.txResource.Visible = False
        MainPg.btResource.Visible = False

        MainPg.btItemCodeCF.Visible = False

        MainPg.ckRealTime.Checked = True

        MainPg.lbTipe.Visible = False
        MainPg.txTipe.Visible = False

        MainPg.lbCutFillerCode.Visible = False
        MainPg.lbRipperShortCode.Visible = False
        MainPg.txCutFiller.Visible = False
        MainPg.txRipper.Visible = False
        MainPg.btChooseCutFiller.Visible = False
        MainPg.btChooseRipper.Visible = False
        MainPg.btRipperShort.Visible = False

        ' Reverses any disabled state left by the reject-type or CF-type handlers, so a later mode
        ' that shows the list does not rely on it.
        MainPg.txTipe.Enabled = True

        MainPg.ClearData()

        ' OK is already True when the dialog closes, which marks that a mode was applied.
        Me.Close()
    End Sub
End Class
