<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainPage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainPage))
        Me.txCigaretteCode = New System.Windows.Forms.TextBox()
        Me.lbCigCode = New System.Windows.Forms.Label()
        Me.txFACode = New System.Windows.Forms.TextBox()
        Me.lbFACode = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.txLinkUp = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txGrossWeight = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btPrint = New System.Windows.Forms.Button()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.btSetPrinter = New System.Windows.Forms.Button()
        Me.cbGrup = New System.Windows.Forms.ComboBox()
        Me.btSetCOMSerial = New System.Windows.Forms.Button()
        Me.SerialWeigher = New System.IO.Ports.SerialPort(Me.components)
        Me.tmWeigher = New System.Windows.Forms.Timer(Me.components)
        Me.tmWeigherSend = New System.Windows.Forms.Timer(Me.components)
        Me.txProdDesc = New System.Windows.Forms.TextBox()
        Me.lbDesc = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.txTanggal = New System.Windows.Forms.DateTimePicker()
        Me.btMode = New System.Windows.Forms.Button()
        Me.txShift = New System.Windows.Forms.ComboBox()
        Me.btChooseCode = New System.Windows.Forms.Button()
        Me.txPONumber = New System.Windows.Forms.TextBox()
        Me.lbPONumber = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.btResource = New System.Windows.Forms.Button()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.txResource = New System.Windows.Forms.ComboBox()
        Me.lbResource = New System.Windows.Forms.Label()
        Me.btItemCodeCF = New System.Windows.Forms.Button()
        Me.ckRealTime = New System.Windows.Forms.CheckBox()
        Me.txTipe = New System.Windows.Forms.ComboBox()
        Me.lbTipe = New System.Windows.Forms.Label()
        Me.txCutFiller = New System.Windows.Forms.TextBox()
        Me.lbCutFillerCode = New System.Windows.Forms.Label()
        Me.txRipper = New System.Windows.Forms.TextBox()
        Me.lbRipperShortCode = New System.Windows.Forms.Label()
        Me.btChooseCutFiller = New System.Windows.Forms.Button()
        Me.btChooseRipper = New System.Windows.Forms.Button()
        Me.btRipperShort = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btCigRejectTipe = New System.Windows.Forms.Button()
        Me.btTipeCF = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txPengurang = New System.Windows.Forms.TextBox()
        Me.btSet = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txCigaretteCode
        '
        Me.txCigaretteCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCigaretteCode.Location = New System.Drawing.Point(141, 54)
        Me.txCigaretteCode.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txCigaretteCode.Name = "txCigaretteCode"
        Me.txCigaretteCode.ReadOnly = True
        Me.txCigaretteCode.Size = New System.Drawing.Size(123, 23)
        Me.txCigaretteCode.TabIndex = 20
        '
        'lbCigCode
        '
        Me.lbCigCode.AutoSize = True
        Me.lbCigCode.Location = New System.Drawing.Point(20, 57)
        Me.lbCigCode.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbCigCode.Name = "lbCigCode"
        Me.lbCigCode.Size = New System.Drawing.Size(77, 13)
        Me.lbCigCode.TabIndex = 19
        Me.lbCigCode.Text = "Cigarette Code"
        '
        'txFACode
        '
        Me.txFACode.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFACode.Location = New System.Drawing.Point(141, 82)
        Me.txFACode.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txFACode.Name = "txFACode"
        Me.txFACode.ReadOnly = True
        Me.txFACode.Size = New System.Drawing.Size(123, 23)
        Me.txFACode.TabIndex = 23
        '
        'lbFACode
        '
        Me.lbFACode.AutoSize = True
        Me.lbFACode.Location = New System.Drawing.Point(20, 84)
        Me.lbFACode.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbFACode.Name = "lbFACode"
        Me.lbFACode.Size = New System.Drawing.Size(48, 13)
        Me.lbFACode.TabIndex = 22
        Me.lbFACode.Text = "FA Code"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(288, 24)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(94, 28)
        Me.Button2.TabIndex = 27
        Me.Button2.Text = "Choose LU"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'txLinkUp
        '
        Me.txLinkUp.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txLinkUp.Location = New System.Drawing.Point(141, 27)
        Me.txLinkUp.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txLinkUp.Name = "txLinkUp"
        Me.txLinkUp.ReadOnly = True
        Me.txLinkUp.Size = New System.Drawing.Size(123, 23)
        Me.txLinkUp.TabIndex = 26
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 29)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Link Up"
        '
        'txGrossWeight
        '
        Me.txGrossWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txGrossWeight.Location = New System.Drawing.Point(141, 256)
        Me.txGrossWeight.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txGrossWeight.Name = "txGrossWeight"
        Me.txGrossWeight.ReadOnly = True
        Me.txGrossWeight.Size = New System.Drawing.Size(123, 23)
        Me.txGrossWeight.TabIndex = 29
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 258)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Berat"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 285)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(46, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Tanggal"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 313)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "Grup"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(20, 340)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(28, 13)
        Me.Label7.TabIndex = 37
        Me.Label7.Text = "Shift"
        '
        'btPrint
        '
        Me.btPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btPrint.Location = New System.Drawing.Point(106, 414)
        Me.btPrint.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btPrint.Name = "btPrint"
        Me.btPrint.Size = New System.Drawing.Size(265, 49)
        Me.btPrint.TabIndex = 39
        Me.btPrint.Text = "PRINT"
        Me.btPrint.UseVisualStyleBackColor = True
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'btSetPrinter
        '
        Me.btSetPrinter.Location = New System.Drawing.Point(424, 23)
        Me.btSetPrinter.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btSetPrinter.Name = "btSetPrinter"
        Me.btSetPrinter.Size = New System.Drawing.Size(135, 26)
        Me.btSetPrinter.TabIndex = 41
        Me.btSetPrinter.Text = "Set Printer"
        Me.btSetPrinter.UseVisualStyleBackColor = True
        '
        'cbGrup
        '
        Me.cbGrup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGrup.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbGrup.FormattingEnabled = True
        Me.cbGrup.Items.AddRange(New Object() {"A", "B", "C", "D"})
        Me.cbGrup.Location = New System.Drawing.Point(141, 311)
        Me.cbGrup.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cbGrup.Name = "cbGrup"
        Me.cbGrup.Size = New System.Drawing.Size(92, 25)
        Me.cbGrup.TabIndex = 42
        '
        'btSetCOMSerial
        '
        Me.btSetCOMSerial.Location = New System.Drawing.Point(424, 50)
        Me.btSetCOMSerial.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btSetCOMSerial.Name = "btSetCOMSerial"
        Me.btSetCOMSerial.Size = New System.Drawing.Size(135, 26)
        Me.btSetCOMSerial.TabIndex = 43
        Me.btSetCOMSerial.Text = "Set COM Serial"
        Me.btSetCOMSerial.UseVisualStyleBackColor = True
        '
        'tmWeigher
        '
        Me.tmWeigher.Enabled = True
        '
        'tmWeigherSend
        '
        Me.tmWeigherSend.Interval = 110
        '
        'txProdDesc
        '
        Me.txProdDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txProdDesc.Location = New System.Drawing.Point(141, 110)
        Me.txProdDesc.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txProdDesc.Name = "txProdDesc"
        Me.txProdDesc.ReadOnly = True
        Me.txProdDesc.Size = New System.Drawing.Size(269, 23)
        Me.txProdDesc.TabIndex = 45
        '
        'lbDesc
        '
        Me.lbDesc.AutoSize = True
        Me.lbDesc.Location = New System.Drawing.Point(20, 112)
        Me.lbDesc.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbDesc.Name = "lbDesc"
        Me.lbDesc.Size = New System.Drawing.Size(32, 13)
        Me.lbDesc.TabIndex = 44
        Me.lbDesc.Text = "Desc"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(424, 78)
        Me.Button4.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(135, 26)
        Me.Button4.TabIndex = 46
        Me.Button4.Text = "History"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'txTanggal
        '
        Me.txTanggal.CustomFormat = "dd MMM yyyy"
        Me.txTanggal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTanggal.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txTanggal.Location = New System.Drawing.Point(141, 284)
        Me.txTanggal.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txTanggal.Name = "txTanggal"
        Me.txTanggal.Size = New System.Drawing.Size(249, 23)
        Me.txTanggal.TabIndex = 47
        '
        'btMode
        '
        Me.btMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btMode.Location = New System.Drawing.Point(424, 386)
        Me.btMode.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btMode.Name = "btMode"
        Me.btMode.Size = New System.Drawing.Size(135, 131)
        Me.btMode.TabIndex = 48
        Me.btMode.UseVisualStyleBackColor = True
        '
        'txShift
        '
        Me.txShift.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txShift.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txShift.FormattingEnabled = True
        Me.txShift.Items.AddRange(New Object() {"1", "2", "3"})
        Me.txShift.Location = New System.Drawing.Point(141, 340)
        Me.txShift.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txShift.Name = "txShift"
        Me.txShift.Size = New System.Drawing.Size(92, 25)
        Me.txShift.TabIndex = 49
        '
        'btChooseCode
        '
        Me.btChooseCode.Location = New System.Drawing.Point(288, 52)
        Me.btChooseCode.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btChooseCode.Name = "btChooseCode"
        Me.btChooseCode.Size = New System.Drawing.Size(94, 28)
        Me.btChooseCode.TabIndex = 50
        Me.btChooseCode.Text = "Choose Cig"
        Me.btChooseCode.UseVisualStyleBackColor = True
        '
        'txPONumber
        '
        Me.txPONumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPONumber.Location = New System.Drawing.Point(141, 137)
        Me.txPONumber.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txPONumber.Name = "txPONumber"
        Me.txPONumber.ReadOnly = True
        Me.txPONumber.Size = New System.Drawing.Size(123, 23)
        Me.txPONumber.TabIndex = 52
        '
        'lbPONumber
        '
        Me.lbPONumber.AutoSize = True
        Me.lbPONumber.Location = New System.Drawing.Point(20, 140)
        Me.lbPONumber.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbPONumber.Name = "lbPONumber"
        Me.lbPONumber.Size = New System.Drawing.Size(62, 13)
        Me.lbPONumber.TabIndex = 51
        Me.lbPONumber.Text = "PO Number"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(-4, -2)
        Me.Button5.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(14, 19)
        Me.Button5.TabIndex = 53
        Me.Button5.Text = "s"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'btResource
        '
        Me.btResource.Location = New System.Drawing.Point(424, 170)
        Me.btResource.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btResource.Name = "btResource"
        Me.btResource.Size = New System.Drawing.Size(135, 26)
        Me.btResource.TabIndex = 54
        Me.btResource.Text = "Resource"
        Me.btResource.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(336, 321)
        Me.RichTextBox1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(54, 43)
        Me.RichTextBox1.TabIndex = 55
        Me.RichTextBox1.Text = resources.GetString("RichTextBox1.Text")
        Me.RichTextBox1.Visible = False
        '
        'txResource
        '
        Me.txResource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txResource.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txResource.FormattingEnabled = True
        Me.txResource.Items.AddRange(New Object() {"A", "B", "C", "D"})
        Me.txResource.Location = New System.Drawing.Point(141, 220)
        Me.txResource.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txResource.Name = "txResource"
        Me.txResource.Size = New System.Drawing.Size(249, 25)
        Me.txResource.TabIndex = 57
        '
        'lbResource
        '
        Me.lbResource.AutoSize = True
        Me.lbResource.Location = New System.Drawing.Point(20, 223)
        Me.lbResource.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbResource.Name = "lbResource"
        Me.lbResource.Size = New System.Drawing.Size(53, 13)
        Me.lbResource.TabIndex = 56
        Me.lbResource.Text = "Resource"
        '
        'btItemCodeCF
        '
        Me.btItemCodeCF.Location = New System.Drawing.Point(424, 140)
        Me.btItemCodeCF.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btItemCodeCF.Name = "btItemCodeCF"
        Me.btItemCodeCF.Size = New System.Drawing.Size(135, 28)
        Me.btItemCodeCF.TabIndex = 58
        Me.btItemCodeCF.Text = "Item Code CF"
        Me.btItemCodeCF.UseVisualStyleBackColor = True
        '
        'ckRealTime
        '
        Me.ckRealTime.AutoSize = True
        Me.ckRealTime.Checked = True
        Me.ckRealTime.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckRealTime.Location = New System.Drawing.Point(244, 315)
        Me.ckRealTime.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ckRealTime.Name = "ckRealTime"
        Me.ckRealTime.Size = New System.Drawing.Size(74, 17)
        Me.ckRealTime.TabIndex = 59
        Me.ckRealTime.Text = "Real Time"
        Me.ckRealTime.UseVisualStyleBackColor = True
        '
        'txTipe
        '
        Me.txTipe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txTipe.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTipe.FormattingEnabled = True
        Me.txTipe.Items.AddRange(New Object() {"LES", "NON LES"})
        Me.txTipe.Location = New System.Drawing.Point(141, 368)
        Me.txTipe.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txTipe.Name = "txTipe"
        Me.txTipe.Size = New System.Drawing.Size(242, 25)
        Me.txTipe.TabIndex = 61
        Me.txTipe.Visible = False
        '
        'lbTipe
        '
        Me.lbTipe.AutoSize = True
        Me.lbTipe.Location = New System.Drawing.Point(20, 368)
        Me.lbTipe.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbTipe.Name = "lbTipe"
        Me.lbTipe.Size = New System.Drawing.Size(28, 13)
        Me.lbTipe.TabIndex = 60
        Me.lbTipe.Text = "Tipe"
        Me.lbTipe.Visible = False
        '
        'txCutFiller
        '
        Me.txCutFiller.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCutFiller.Location = New System.Drawing.Point(141, 165)
        Me.txCutFiller.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txCutFiller.Name = "txCutFiller"
        Me.txCutFiller.ReadOnly = True
        Me.txCutFiller.Size = New System.Drawing.Size(123, 23)
        Me.txCutFiller.TabIndex = 63
        Me.txCutFiller.Visible = False
        '
        'lbCutFillerCode
        '
        Me.lbCutFillerCode.AutoSize = True
        Me.lbCutFillerCode.Location = New System.Drawing.Point(20, 167)
        Me.lbCutFillerCode.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbCutFillerCode.Name = "lbCutFillerCode"
        Me.lbCutFillerCode.Size = New System.Drawing.Size(75, 13)
        Me.lbCutFillerCode.TabIndex = 62
        Me.lbCutFillerCode.Text = "Cut Filler Code"
        Me.lbCutFillerCode.Visible = False
        '
        'txRipper
        '
        Me.txRipper.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txRipper.Location = New System.Drawing.Point(141, 193)
        Me.txRipper.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txRipper.Name = "txRipper"
        Me.txRipper.ReadOnly = True
        Me.txRipper.Size = New System.Drawing.Size(123, 23)
        Me.txRipper.TabIndex = 65
        Me.txRipper.Visible = False
        '
        'lbRipperShortCode
        '
        Me.lbRipperShortCode.AutoSize = True
        Me.lbRipperShortCode.Location = New System.Drawing.Point(20, 195)
        Me.lbRipperShortCode.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbRipperShortCode.Name = "lbRipperShortCode"
        Me.lbRipperShortCode.Size = New System.Drawing.Size(94, 13)
        Me.lbRipperShortCode.TabIndex = 64
        Me.lbRipperShortCode.Text = "Ripper Short Code"
        Me.lbRipperShortCode.Visible = False
        '
        'btChooseCutFiller
        '
        Me.btChooseCutFiller.Location = New System.Drawing.Point(288, 162)
        Me.btChooseCutFiller.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btChooseCutFiller.Name = "btChooseCutFiller"
        Me.btChooseCutFiller.Size = New System.Drawing.Size(94, 26)
        Me.btChooseCutFiller.TabIndex = 66
        Me.btChooseCutFiller.Text = "Choose Cut Filler"
        Me.btChooseCutFiller.UseVisualStyleBackColor = True
        Me.btChooseCutFiller.Visible = False
        '
        'btChooseRipper
        '
        Me.btChooseRipper.Location = New System.Drawing.Point(288, 190)
        Me.btChooseRipper.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btChooseRipper.Name = "btChooseRipper"
        Me.btChooseRipper.Size = New System.Drawing.Size(94, 28)
        Me.btChooseRipper.TabIndex = 67
        Me.btChooseRipper.Text = "Choose Ripper"
        Me.btChooseRipper.UseVisualStyleBackColor = True
        Me.btChooseRipper.Visible = False
        '
        'btRipperShort
        '
        Me.btRipperShort.Location = New System.Drawing.Point(424, 201)
        Me.btRipperShort.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btRipperShort.Name = "btRipperShort"
        Me.btRipperShort.Size = New System.Drawing.Size(135, 26)
        Me.btRipperShort.TabIndex = 68
        Me.btRipperShort.Text = "Ripper Short Code"
        Me.btRipperShort.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Enabled = False
        Me.CheckBox1.Location = New System.Drawing.Point(11, 445)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(64, 17)
        Me.CheckBox1.TabIndex = 71
        Me.CheckBox1.Text = "Preview"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(9, 414)
        Me.Button6.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(43, 26)
        Me.Button6.TabIndex = 72
        Me.Button6.Text = "Set"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(424, 232)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(135, 28)
        Me.Button1.TabIndex = 73
        Me.Button1.Text = "Cigarette Code"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btCigRejectTipe
        '
        Me.btCigRejectTipe.Location = New System.Drawing.Point(424, 264)
        Me.btCigRejectTipe.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btCigRejectTipe.Name = "btCigRejectTipe"
        Me.btCigRejectTipe.Size = New System.Drawing.Size(135, 28)
        Me.btCigRejectTipe.TabIndex = 74
        Me.btCigRejectTipe.Text = "Cig Reject Tipe"
        Me.btCigRejectTipe.UseVisualStyleBackColor = True
        Me.btCigRejectTipe.Visible = False
        '
        'btTipeCF
        '
        Me.btTipeCF.Location = New System.Drawing.Point(424, 297)
        Me.btTipeCF.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btTipeCF.Name = "btTipeCF"
        Me.btTipeCF.Size = New System.Drawing.Size(135, 28)
        Me.btTipeCF.TabIndex = 75
        Me.btTipeCF.Text = "Tipe CF"
        Me.btTipeCF.UseVisualStyleBackColor = True
        Me.btTipeCF.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(156, 3)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 13)
        Me.Label1.TabIndex = 76
        Me.Label1.Text = "Versi 1.3"
        '
        'txPengurang
        '
        Me.txPengurang.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPengurang.Location = New System.Drawing.Point(267, 256)
        Me.txPengurang.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txPengurang.Name = "txPengurang"
        Me.txPengurang.ReadOnly = True
        Me.txPengurang.Size = New System.Drawing.Size(58, 23)
        Me.txPengurang.TabIndex = 77
        Me.txPengurang.Visible = False
        '
        'btSet
        '
        Me.btSet.Location = New System.Drawing.Point(328, 256)
        Me.btSet.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btSet.Name = "btSet"
        Me.btSet.Size = New System.Drawing.Size(56, 23)
        Me.btSet.TabIndex = 78
        Me.btSet.Text = "Set"
        Me.btSet.UseVisualStyleBackColor = True
        Me.btSet.Visible = False
        '
        'MainPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(636, 535)
        Me.Controls.Add(Me.btSet)
        Me.Controls.Add(Me.txPengurang)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btTipeCF)
        Me.Controls.Add(Me.btCigRejectTipe)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.btRipperShort)
        Me.Controls.Add(Me.btChooseRipper)
        Me.Controls.Add(Me.btChooseCutFiller)
        Me.Controls.Add(Me.txRipper)
        Me.Controls.Add(Me.lbRipperShortCode)
        Me.Controls.Add(Me.txCutFiller)
        Me.Controls.Add(Me.lbCutFillerCode)
        Me.Controls.Add(Me.txTipe)
        Me.Controls.Add(Me.lbTipe)
        Me.Controls.Add(Me.ckRealTime)
        Me.Controls.Add(Me.btItemCodeCF)
        Me.Controls.Add(Me.txResource)
        Me.Controls.Add(Me.lbResource)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.btResource)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.txPONumber)
        Me.Controls.Add(Me.lbPONumber)
        Me.Controls.Add(Me.btChooseCode)
        Me.Controls.Add(Me.txShift)
        Me.Controls.Add(Me.btMode)
        Me.Controls.Add(Me.txTanggal)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.txProdDesc)
        Me.Controls.Add(Me.lbDesc)
        Me.Controls.Add(Me.btSetCOMSerial)
        Me.Controls.Add(Me.cbGrup)
        Me.Controls.Add(Me.btSetPrinter)
        Me.Controls.Add(Me.btPrint)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txGrossWeight)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.txLinkUp)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txFACode)
        Me.Controls.Add(Me.lbFACode)
        Me.Controls.Add(Me.txCigaretteCode)
        Me.Controls.Add(Me.lbCigCode)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = "MainPage"
        Me.Text = "Ripper Weigher For LinkUp"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txCigaretteCode As System.Windows.Forms.TextBox
    Friend WithEvents lbCigCode As System.Windows.Forms.Label
    Friend WithEvents txFACode As System.Windows.Forms.TextBox
    Friend WithEvents lbFACode As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents txLinkUp As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txGrossWeight As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btPrint As System.Windows.Forms.Button
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents btSetPrinter As System.Windows.Forms.Button
    Friend WithEvents cbGrup As System.Windows.Forms.ComboBox
    Friend WithEvents btSetCOMSerial As System.Windows.Forms.Button
    Friend WithEvents SerialWeigher As System.IO.Ports.SerialPort
    Friend WithEvents tmWeigher As System.Windows.Forms.Timer
    Friend WithEvents tmWeigherSend As System.Windows.Forms.Timer
    Friend WithEvents txProdDesc As System.Windows.Forms.TextBox
    Friend WithEvents lbDesc As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents txTanggal As System.Windows.Forms.DateTimePicker
    Friend WithEvents btMode As System.Windows.Forms.Button
    Friend WithEvents txShift As System.Windows.Forms.ComboBox
    Friend WithEvents btChooseCode As System.Windows.Forms.Button
    Friend WithEvents txPONumber As System.Windows.Forms.TextBox
    Friend WithEvents lbPONumber As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents btResource As System.Windows.Forms.Button
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents txResource As System.Windows.Forms.ComboBox
    Friend WithEvents lbResource As System.Windows.Forms.Label
    Friend WithEvents btItemCodeCF As System.Windows.Forms.Button
    Friend WithEvents ckRealTime As System.Windows.Forms.CheckBox
    Friend WithEvents txTipe As System.Windows.Forms.ComboBox
    Friend WithEvents lbTipe As System.Windows.Forms.Label
    Friend WithEvents txCutFiller As System.Windows.Forms.TextBox
    Friend WithEvents lbCutFillerCode As System.Windows.Forms.Label
    Friend WithEvents txRipper As System.Windows.Forms.TextBox
    Friend WithEvents lbRipperShortCode As System.Windows.Forms.Label
    Friend WithEvents btChooseCutFiller As System.Windows.Forms.Button
    Friend WithEvents btChooseRipper As System.Windows.Forms.Button
    Friend WithEvents btRipperShort As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btCigRejectTipe As System.Windows.Forms.Button
    Friend WithEvents btTipeCF As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txPengurang As System.Windows.Forms.TextBox
    Friend WithEvents btSet As System.Windows.Forms.Button
End Class
