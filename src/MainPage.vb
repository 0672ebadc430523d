' Runs a weighing and labelling screen. A serial scale feeds the weight into the form, the
' operator fills in codes, and each print saves a row to the main SQL Server database and prints a
' barcoded label. Main_Load reads Config.xml, decrypts the stored passwords, builds three SQL
' Server connections and loads a local SQLite settings table, picks the scale protocol and port,
' then shows the Mode dialog. Two timers poll the scale: tmWeigherSend sends a request and
' tmWeigher parses the replies into txGrossWeight. btPrint_Click validates the form, copies its
' values into public fields and inserts the row, then Print drives Print_BarcodeSys_PrintPage,
' which draws from those fields and from the layout that RefreshPage loaded.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Text
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Globalization
Imports System.Threading
Imports System.IO.Ports


''' <summary>
''' Form whose fields carry state between loading, weighing, saving and printing. PrintPage reads
''' most label values from the public fields set in btPrint_Click rather than from the controls.
''' </summary>
Public Class MainPage
    Dim sqlstr As String = ""
    Public SuperUser As Boolean = True
    ''' <summary>
    ''' Main database connection, rebuilt in Main_Load. The insert, config, resource and code-list
    ''' queries use it through SqlDataAdapter.Fill, which opens a closed connection for the call and
    ''' closes it again.
    ''' </summary>
    Public sql_conn As New System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Connection for the cigcode and pohistory lookups used by the pickers and by the FA code
    ''' lookup; Main_Load builds it from the FGHS entries of Config.xml.
    ''' </summary>
    Public fghssql_conn As New System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Built in Main_Load from the RFID entries of Config.xml.
    ''' </summary>
    Public RFIDsql_conn As New System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Working directory at startup, not necessarily the folder of the executable. Config.xml,
    ''' PrinterConfig.xml, mettler.xml and the SQLite file are all looked up under it.
    ''' </summary>
    Public strpath As String = System.IO.Directory.GetCurrentDirectory
    Friend WithEvents Print_BarcodeSys As New System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Table name prefix concatenated into the SQL text, giving names such as Ripper_cigweigher and
    ''' Ripper_config.
    ''' </summary>
    Public DBName As String = "Ripper"
    ''' <summary>
    ''' Sequence number printed as the second barcode. btPrint_Click sets it to the number of rows
    ''' already saved for the same link-up, date and shift, plus one.
    ''' </summary>
    Dim counter As Integer = 0
    Dim ID As String = ""
    Public batchNo As String = ""
    Dim PrintPreviewDialog1 As New PrintPreviewDialog()
    ''' <summary>
    ''' Label layout values loaded by RefreshPage from Config.xml. The page width and height feed
    ''' the PaperSize in Print; the widths, heights, font sizes and positions feed PrintPage.
    ''' </summary>
    Dim lebarJudul, PosBarcodeCounter, lebarValue, tinggiValue As Integer
    Dim LebarPage, TinggiPage, TinggiHeader As Integer
    Dim fontvalue, fontjudul, fontHeader As Integer
    Dim toppos, leftpos As Integer
    ''' <summary>
    ''' Number of copies sent to the printer when preview is off. It stays 1 if Config.xml has no
    ''' JmlPrint column.
    ''' </summary>
    Dim JmlPrint As Integer = 1
    ''' <summary>
    ''' Compared with "Ayakan" in btSet_Click to choose which SQLite setting is edited; it is not
    ''' assigned inside this class.
    ''' </summary>
    Public mode As String = ""
    ''' <summary>
    ''' Local SQLite database myDB.s3db and the rows of its config table, both loaded once in
    ''' Main_Load. btSet_Click updates the database and the in-memory row together.
    ''' </summary>
    Public sql_connLite As System.Data.SQLite.SQLiteConnection
    Public dtSetting As DataTable


    Dim start As Boolean = True
    ''' <summary>
    ''' Characters received from the scale since the last frame terminator. It is cleared after
    ''' every terminator, whether or not the frame parsed.
    ''' </summary>
    Dim buffweigher As String = ""
    Dim modeDigi2 As Boolean = False
    Dim modeDigi3 As Boolean = False
    Dim modeDigi4 As Boolean = False
    ''' <summary>
    ''' True when mettler.xml exists at startup. It switches both polling timers to the SI request
    ''' with CR-terminated replies instead of the STX/ETX framing.
    ''' </summary>
    Dim mettlermode As Boolean = False
    Dim cnt1 As Integer = 1
    Dim beratlama As String = -100
    Dim cnt2 As Integer = 1
    Dim startchar As Boolean = False

    ''' <summary>
    ''' Scale COM port number. 1 is the value inserted for a computer with no config row and the
    ''' default offered in btSetCOMSerial_Click.
    ''' </summary>
    Dim COMSerial As Integer = 1

    ''' <summary>
    ''' Snapshot of the form taken in btPrint_Click just before saving. PrintPage draws these
    ''' values, so the label matches what was inserted even if the controls change while printing.
    ''' An empty string here hides the matching optional label row.
    ''' </summary>
    Public cigCode As String = "", FaCode As String = "", LU As String = "", berat As Decimal = 0, Resource As String = "", ripper As String = "", cutfiller As String = "", printdesc As String = "", printtipeRS As String = "", modePrint As String = "", RTC As String = "", Tanggal, Shift, Grup As String
    ''' <summary>
    ''' History form reused between clicks of Button4; a new one replaces it when the old one can no
    ''' longer be shown.
    ''' </summary>
    Dim hist As New History
    ''' <summary>
    ''' Empties the code and selection controls after a saved print. The weight, date and
    ''' txPengurang are left untouched, so the live scale reading and the tare carry over to the
    ''' next label.
    ''' </summary>
    Public Sub ClearData()
        txCigaretteCode.Text = ""
        txLinkUp.Text = ""
        txFACode.Text = ""
        txProdDesc.Text = ""
        txPONumber.Text = ""
        txResource.SelectedIndex = -1
        txTipe.SelectedIndex = -1
        cbGrup.SelectedIndex = -1
        txCutFiller.Text = ""
        txRipper.Text = ""
        txShift.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Splits input on SeparatedChar into a one-column DataSet, one row per piece. Consecutive
    ''' separators give empty rows, an empty string gives a single empty row, and Nothing gives an
    ''' empty table. With NoSharp, pieces containing "#" are dropped. For example, "a,b#,c" gives
    ''' rows a, b# and c, or only a and c when NoSharp is set.
    ''' </summary>
    Function BreakdownFilter(ByVal input As String, Optional ByVal SeparatedChar As String = ",", Optional ByVal NoSharp As Boolean = False) As DataSet
        Dim i As Integer
        BreakdownFilter = New DataSet
        BreakdownFilter.Tables.Add()
        BreakdownFilter.Tables(0).Columns.Add("Data")
        If Not input Is Nothing Then
            Dim startpoint As Integer = 1
            ' Runs one position past the end so the last piece is emitted without a trailing
            ' separator. Mid is 1-based, so Mid(input, startpoint, i - startpoint) is the text
            ' between the previous separator and position i.
            For i = 1 To input.Length + 1
                If i = input.Length + 1 Or Mid(input, i, 1) = SeparatedChar Then
                    If NoSharp And Mid(input, startpoint, i - startpoint).Contains("#") Then
                        startpoint = i + 1
                        Continue For
                    End If
                    Dim dr As DataRow = BreakdownFilter.Tables(0).NewRow()
                    dr(0) = Mid(input, startpoint, i - startpoint)
                    BreakdownFilter.Tables(0).Rows.Add(dr)
                    startpoint = i + 1
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Saves and prints one weighing. It rejects empty visible fields, a short FA code and an
    ''' unstable weight, copies the form into the snapshot fields, reloads the layout, numbers the
    ''' label, inserts the row and prints. Outside preview it then clears the form and asks for the
    ''' mode again.
    ''' </summary>
    Private Sub btPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrint.Click
        For Each ctr As Object In Controls
            If TypeOf ctr Is TextBox Then
                Dim tx As TextBox = ctr
                If tx.Text = "" Then
                    If tx.Visible Then
                        ' Drops the two-letter control prefix to name the field in the message,
                        ' e.g. txLinkUp becomes LinkUp. In CF KURASAN mode, PONumber and
                        ' CigaretteCode are shown as Batch No and Item Code.
                        Dim NameTx As String = tx.Name.Substring(2)
                        If btMode.Text = "CF KURASAN" Then
                            If tx.Name.Substring(2).ToUpper = "PONUMBER" Then
                                NameTx = "Batch No"
                            End If
                            If tx.Name.Substring(2).ToUpper = "CIGARETTECODE" Then
                                NameTx = "Item Code"
                            End If
                        End If
                        Dim cond As Boolean = False
                        If tx.Name.ToLower = "txtipe" Then
                            If btMode.Text = "CIGARETTE REJECT" Or btMode.Text = "RETURN AYAKAN" Or btMode.Text = "SPILLAGE FEEDER" Then
                            End If

                        End If

                        If cond = False Then
                            MsgBox(NameTx & " Empty")
                            Exit Sub
                        End If

                    End If
                End If
            End If

        Next

        ' An empty visible combo box stops the print, except txTipe in the CIGARETTE REJECT,
        ' RETURN AYAKAN and SPILLAGE FEEDER modes, where the type may be left blank.
        For Each ctr As Object In Controls
            If TypeOf ctr Is ComboBox Then
                Dim tx As ComboBox = ctr
                If tx.Text = "" Then
                    If tx.Visible Then
                        Dim cond As Boolean = False
                        If tx.Name.ToLower = "txtipe" Then
                            If btMode.Text = "CIGARETTE REJECT" Or btMode.Text = "RETURN AYAKAN" Or btMode.Text = "SPILLAGE FEEDER" Then
                                cond = True
                            End If

                        End If

                        If cond = False Then
                            MsgBox(tx.Name.Substring(2) & " Empty")
                            Exit Sub
                        End If

                    End If
                End If
            End If

        Next
        ' Applies only while the FA code box is visible. TextLength counts characters, so 10
        ' characters are rejected and 11 or more pass.
        If txFACode.TextLength < 11 And txFACode.Visible = True Then
            MsgBox("FA Code Not Completed (Must be 11 Character)")
            Exit Sub
        End If

        ' The Mettler parser colours the weight box pink when the last reading lacked a stable
        ' marker, so an unstable weight cannot be saved.
        If txGrossWeight.BackColor = Color.Pink Then
            MsgBox("Berat invalid")
            Exit Sub
        End If


        ' From here on the form values are copied into the fields PrintPage reads. Fields hidden
        ' in the current mode are stored as empty strings so their label rows are skipped.
        cigCode = txCigaretteCode.Text
        If txFACode.Visible = True Then
            FaCode = txFACode.Text
        Else
            FaCode = ""

        End If

        ' Local clock time in the "dd MMM yyyy HH:mm:ss" format. PrintPage prints it as text and
        ' also parses it back for the timestamp barcode, which relies on the en-US culture set in
        ' Main_Load. The saved row takes its rtc from the server's getdate() instead.
        RTC = Now.ToString("dd MMM yyyy HH:mm:ss")
        LU = txLinkUp.Text
        ' Implicit conversion of the weight text to Decimal. Non-numeric text raises an exception
        ' here, before anything is written to the database.
        berat = txGrossWeight.Text
        Tanggal = txTanggal.Value.ToString("dd MMM yyyy")
        Grup = cbGrup.Text
        Shift = txShift.Text
        Resource = txResource.Text
        ripper = txRipper.Text
        cutfiller = txCutFiller.Text
        printtipeRS = txTipe.Text
        modePrint = ""
        If txProdDesc.Visible Then
            printdesc = txProdDesc.Text
        Else
            printdesc = ""
        End If
        If txPONumber.Visible Then
            batchNo = txPONumber.Text
        Else
            batchNo = ""
        End If


        ' Reloads the layout from Config.xml before printing, so edits to the file apply to the
        ' next label without a restart; Print needs LebarPage and TinggiPage from this call.
        RefreshPage()
        ' Counts rows already stored for this link-up, date and shift to number the label. For
        ' example, 4 existing rows give counter 5. The date is compared as the same "dd MMM yyyy"
        ' text that the insert stores.
        Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter("select count(*)qty from " & DBName & "_cigweigher where linkup=@linkup and tanggal=@tanggal and shift=@shift", sql_conn)
        da.SelectCommand.Parameters.AddWithValue("@linkup", txLinkUp.Text)
        da.SelectCommand.Parameters.AddWithValue("@tanggal", txTanggal.Value.ToString("dd MMM yyyy"))
        da.SelectCommand.Parameters.AddWithValue("@shift", txShift.Text)
        Dim dt As New DataTable
        da.Fill(dt)
        Dim qty As Integer = dt.Rows(0)("qty")
        counter = qty + 1
        ' Inserts the row and selects @@IDENTITY in the same batch. Fill returns the result of
        ' that final select, so the table holds a single ID row.
        da = New SqlClient.SqlDataAdapter("insert into " & DBName & "_cigweigher (linkup,cigcode,facode,berat,tanggal,grup,shift,rtc,computername,ponumber,resource,tipe,cutfilltercode,rippershortcode,proddesc) select @linkup,@cigcode,@facode,@berat,@tanggal,@grup,@shift,getdate(),@computername,@ponumber,@resource,@tipe,@cutfiller,@ripper,@proddesc select @@IDENTITY ID", sql_conn)
        da.SelectCommand.Parameters.AddWithValue("@linkup", txLinkUp.Text)
        da.SelectCommand.Parameters.AddWithValue("@cigcode", txCigaretteCode.Text)
        da.SelectCommand.Parameters.AddWithValue("@facode", txFACode.Text)
        da.SelectCommand.Parameters.AddWithValue("@berat", berat)
        da.SelectCommand.Parameters.AddWithValue("@tanggal", txTanggal.Value.ToString("dd MMM yyyy"))
        da.SelectCommand.Parameters.AddWithValue("@grup", cbGrup.Text)
        da.SelectCommand.Parameters.AddWithValue("@shift", txShift.Text)
        da.SelectCommand.Parameters.AddWithValue("@computername", My.Computer.Name)
        da.SelectCommand.Parameters.AddWithValue("@ponumber", txPONumber.Text)
        da.SelectCommand.Parameters.AddWithValue("@resource", txResource.Text)
        ' Stores the mode and the type together, e.g. "CIGARETTE REJECT, " followed by the
        ' selected type.
        da.SelectCommand.Parameters.AddWithValue("@tipe", btMode.Text & ", " & txTipe.Text)
        da.SelectCommand.Parameters.AddWithValue("@cutfiller", cutfiller)
        da.SelectCommand.Parameters.AddWithValue("@ripper", ripper)
        da.SelectCommand.Parameters.AddWithValue("@proddesc", printdesc)
        dt = New DataTable
        da.Fill(dt)
        ID = dt.Rows(0)("ID")
        ' Printing happens after the insert, so the row is stored even when the printer step fails
        ' or the preview is only viewed.
        Print()
        ' With preview on, the form keeps its values and the mode dialog is not shown again, so
        ' the same data can be printed repeatedly.
        If CheckBox1.Checked = False Then
            ClearData()
            ShowMode()

        End If


    End Sub
    ''' <summary>
    ''' Sends the label to the printer named in PrinterConfig.xml, or shows a preview when CheckBox1
    ''' is checked. DefPgSetting refers to the document's own default page settings, so the paper
    ''' size and orientation set here apply to the print job. Without PrinterConfig.xml it shows a
    ''' message and prints nothing.
    ''' </summary>
    Sub Print()
        Dim DefPgSetting As System.Drawing.Printing.PageSettings = Print_BarcodeSys.DefaultPageSettings
        Dim paper As System.Drawing.Printing.PaperSize
        Dim ds As New DataSet
        If File.Exists(strpath & "\PrinterConfig.xml") Then
            ds.ReadXml(strpath & "\PrinterConfig.xml")
        Else
            MsgBox("Setting Barcode tidak ditemukan")
            Exit Sub
        End If
        ' The printer name is the first column of the first row, matching the single-column file
        ' that btSetPrinter_Click writes.
        With ds.Tables(0).Rows(0)
            Print_BarcodeSys.DefaultPageSettings.PrinterSettings.PrinterName = .Item(0)
        End With
        ' PaperSize takes hundredths of an inch, so the LebarPage and TinggiPage values in
        ' Config.xml are in those units.
        paper = New System.Drawing.Printing.PaperSize("Custom Size", LebarPage, TinggiPage)

        DefPgSetting.PaperSize = paper
        DefPgSetting.Landscape = True
        DefPgSetting.PrinterSettings.Collate = False

        If CheckBox1.Checked Then
            PrintPreviewDialog1.Document = Print_BarcodeSys
            PrintPreviewDialog1.ShowDialog()
        Else
            ' Each copy is a separate Print call, so the PrintPage handler runs once per copy and
            ' draws the same snapshot each time.
            For i = 1 To JmlPrint
                Print_BarcodeSys.Print()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string for DBNull and otherwise the value converted to a string and
    ''' lower-cased.
    ''' </summary>
    Public Function myLCase(ByVal input As Object) As String
        If input Is DBNull.Value Then
            myLCase = ""
        Else
            myLCase = input
            myLCase = LCase(myLCase)
        End If
    End Function
    ''' <summary>
    ''' Reverses Encrypt. It Base64-decodes the text, derives the same 32-byte key from the pass
    ''' phrase and salt with Rfc2898DeriveBytes at 2 iterations, and decrypts with Rijndael in CBC
    ''' mode using the fixed IV. Only decryptedByteCount bytes become the UTF-8 result. Text that is
    ''' not Base64 raises FormatException, and most wrong keys or plaintext inputs fail the padding
    ''' check with CryptographicException. Main_Load relies on either exception to detect a password
    ''' still stored in plain text.
    ''' </summary>
    Public Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltvalue As String) As String

        Dim strHashName As String = "SHA1"
        Dim iterations As Integer = 2
        Dim strInitVector As String = "@1B2c3D4e5F6g7H8"
        Dim keySize As Integer = 256

        ' Sixteen ASCII bytes, matching the 128-bit default block size of RijndaelManaged. It must
        ' stay identical to the IV in Encrypt or decryption fails.
        Dim initVectorBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(strInitVector)
        Dim saltValueBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(saltvalue)

        ' Convert our ciphertext into a byte array.
        Dim cipherTextBytes() As Byte = System.Convert.FromBase64String(cipherText)

        ' First, we must create a password, from which the key will be 
        ' derived. This password will be generated from the specified 
        ' passphrase and salt value. The password will be created using
        ' the specified hash algorithm. Password creation can be done in
        ' several iterations.
        Dim password As New System.Security.Cryptography.Rfc2898DeriveBytes(passPhrase, _
                                                                            saltValueBytes, _
                                                                            iterations)

        ' Use the password to generate pseudo-random bytes for the encryption
        ' key. Specify the size of the key in bytes (instead of bits).
        Dim keyBytes() As Byte = password.GetBytes(keySize / 8)

        ' Create uninitialized Rijndael encryption object.
        Dim symmetricKey As New System.Security.Cryptography.RijndaelManaged
        ' Other settings keep the RijndaelManaged defaults, including PKCS7 padding. That padding
        ' is why plaintext is never longer than the ciphertext buffer allocated below.
        symmetricKey.Mode = System.Security.Cryptography.CipherMode.CBC

        ' Generate decryptor from the existing key bytes and initialization 
        ' vector. Key size will be defined based on the number of the key 
        ' bytes.
        Dim decryptor As System.Security.Cryptography.ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, _
                                                                                                      initVectorBytes)

        ' Define memory stream which will be used to hold encrypted data.
        Dim memoryStream As New System.IO.MemoryStream(cipherTextBytes)

        ' Define cryptographic stream (always use Read mode for decryption).
        Dim cryptoStream As New System.Security.Cryptography.CryptoStream(memoryStream, _
                                                                          decryptor, _
                                                                          System.Security.Cryptography.CryptoStreamMode.Read)

        ' Since we don't know what the size of decrypted data will be, 
        ' allocate the buffer long enough to hold ciphertext; plaintext 
        ' is never longer than ciphertext.
        Dim plainTextBytes(cipherTextBytes.Length - 1) As Byte

        ' Start decrypting.
        Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes, _
                                                              0, _
                                                              plainTextBytes.Length)

        ' Close both streams.
        memoryStream.Close()
        cryptoStream.Close()

        ' Convert decrypted data into a string. 
        ' Let us assume that the original plaintext string was UTF8-encoded.
        Dim plainText As String = System.Text.Encoding.UTF8.GetString(plainTextBytes, _
                                                                      0, _
                                                                      decryptedByteCount)

        ' Return decrypted string.
        Return plainText

    End Function
    ''' <summary>
    ''' Encrypts with the same pass phrase and salt that Main_Load uses, then drops the last two
    ''' characters of the Base64 text. For a password under 16 UTF-8 bytes the ciphertext is 16
    ''' bytes, Base64 gives 24 characters ending in "==", and 22 characters remain.
    ''' </summary>
    Function EncryptPassword(ByVal Password As String) As String
        EncryptPassword = Encrypt(Password, "YOUR_PASSPHRASE", "YOUR_SALT_VALUE")
        EncryptPassword = Mid(EncryptPassword, 1, EncryptPassword.Length - 2)
    End Function
    ''' <summary>
    ''' Encrypts text with a key derived from the pass phrase and salt, using the same derivation,
    ''' IV and mode as Decrypt, and returns Base64. FlushFinalBlock writes the final padded block
    ''' before ToArray, so the ciphertext is always a multiple of 16 bytes. A 10-byte password
    ''' becomes 16 bytes and 24 Base64 characters; a 16-byte one becomes 32 bytes and 44 characters.
    ''' </summary>
    Public Function Encrypt(ByVal plainText As String, ByVal PassPhrase As String, ByVal SaltValue As String, Optional ToInteger As Boolean = False) As String

        Dim strHashName As String = "SHA1"
        Dim iterations As Integer = 2
        Dim strInitVector As String = "@1B2c3D4e5F6g7H8"
        Dim keySize As Integer = 256

        ' Convert strings defining encryption key characteristics into byte
        ' arrays. Let us assume that strings only contain ASCII codes.
        ' If strings include Unicode characters, use Unicode, UTF7, or UTF8
        ' encoding.
        Dim InitVectorBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(strInitVector)
        ' The salt is read as ASCII. Rfc2898DeriveBytes rejects salts shorter than 8 bytes with an
        ' exception.
        Dim SaltValueBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(SaltValue)

        ' Convert our plaintext into a byte array.
        ' Let us assume that plaintext contains UTF8-encoded characters.
        Dim PlainTextBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(plainText)

        ' First, we must create a password, from which the key will be derived.
        ' This password will be generated from the specified passphrase and 
        ' salt value. The password will be created using the specified hash 
        ' algorithm. Password creation can be done in several iterations.
        Dim Password As New System.Security.Cryptography.Rfc2898DeriveBytes(PassPhrase, _
                                                                            SaltValueBytes, _
                                                                            iterations)

        ' Use the password to generate pseudo-random bytes for the encryption
        ' key. Specify the size of the key in bytes (instead of bits).
        Dim KeyBytes() As Byte = Password.GetBytes(keySize / 8)

        ' Create uninitialized Rijndael encryption object.
        Dim SymmetricKey As New System.Security.Cryptography.RijndaelManaged

        ' It is reasonable to set encryption mode to Cipher Block Chaining
        ' (CBC). Use default options for other symmetric key parameters.
        SymmetricKey.Mode = System.Security.Cryptography.CipherMode.CBC

        ' Generate encryptor from the existing key bytes and initialization vector.
        Dim Encryptor As System.Security.Cryptography.ICryptoTransform = SymmetricKey.CreateEncryptor(KeyBytes, _
                                                                                                       InitVectorBytes)

        ' Define memory stream which will be used to hold encrypted data.
        Dim MemoryStream As New System.IO.MemoryStream

        ' Define cryptographic stream (always use Write mode for encryption).
        Dim CryptoStream As New System.Security.Cryptography.CryptoStream(MemoryStream, _
                                                                          Encryptor, _
                                                                          System.Security.Cryptography.CryptoStreamMode.Write)

        ' Start encrypting.
        CryptoStream.Write(PlainTextBytes, _
                           0, _
                           PlainTextBytes.Length)

        ' Finish encrypting.
        CryptoStream.FlushFinalBlock()

        ' Convert our encrypted data from a memory stream into a byte array.
        Dim CipherTextBytes() As Byte = MemoryStream.ToArray()

        ' Close both streams.
        MemoryStream.Close()
        CryptoStream.Close()

        ' Convert encrypted data into a base64-encoded string.
        Dim CipherText As String = System.Convert.ToBase64String(CipherTextBytes)
        If ToInteger = True Then
        End If

        ' Return encrypted string.
        Return CipherText

    End Function
    ''' <summary>
    ''' Reads the label layout from the first row of Config.xml into the layout fields. A missing
    ''' column or a non-numeric value raises an exception, which stops btPrint_Click before the
    ''' count query and the insert.
    ''' </summary>
    Public Sub RefreshPage()
        Dim ds2 As New DataSet
        ds2.ReadXml(strpath & "\Config.xml")
        PosBarcodeCounter = ds2.Tables(0).Rows(0)("PosBarcodeCounter")
        lebarJudul = ds2.Tables(0).Rows(0)("LebarJudul")
        lebarValue = ds2.Tables(0).Rows(0)("LebarValue")
        tinggiValue = ds2.Tables(0).Rows(0)("TinggiValue")
        LebarPage = ds2.Tables(0).Rows(0)("LebarPage")
        TinggiPage = ds2.Tables(0).Rows(0)("TinggiPage")
        TinggiHeader = ds2.Tables(0).Rows(0)("TinggiHeader")
        fontvalue = ds2.Tables(0).Rows(0)("FontValue")
        fontjudul = ds2.Tables(0).Rows(0)("FontJudul")
        fontHeader = ds2.Tables(0).Rows(0)("FontHeader")
        toppos = ds2.Tables(0).Rows(0)("TopPos")
        leftpos = ds2.Tables(0).Rows(0)("LeftPos")

    End Sub
    ''' <summary>
    ''' Startup. Unless the process got command-line arguments, or runs on the named development
    ''' machine, it hands off to a launcher and closes. Otherwise it picks the scale protocol, fixes
    ''' the culture, reads Config.xml, builds the connections, loads this computer's scale port,
    ''' opens the SQLite settings, fills the resource list and shows the Mode dialog. A computer
    ''' with no config row is registered and the form closes.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim exePath As String = System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName
        Dim ix As Integer
        Dim proses As String = ""
        ' Walks backwards from the end of the executable path to the last backslash to get the
        ' file name, e.g. a path ending in "\app.exe" gives "app.exe".
        For ix = 1 To exePath.Length
            If exePath.Substring(exePath.Length - ix, 1) = "\" Then Exit For
            proses = exePath.Substring(exePath.Length - ix, 1) & proses
        Next
        ' Removes the "vshost." part so the name passed to the launcher is the same when running
        ' under the Visual Studio hosting process.
        proses = proses.Replace("vshost.", "")
        ' On this machine name, preview is forced on and the launcher step below is skipped.
        If My.Computer.Name = "DEV-PC" Then
            CheckBox1.Checked = True
        End If
        Dim sCmdArgs() = System.Environment.GetCommandLineArgs()
        ' GetCommandLineArgs always includes the executable itself, so a count of 1 means no
        ' arguments. In that case the launcher executable in the same folder is started with this
        ' program's file name as its argument, and this instance closes.
        If sCmdArgs.Count = 1 And My.Computer.Name <> "DEV-PC" Then
            Dim pathtp As String = strpath & "\TORRELIORun.exe"
            System.Diagnostics.Process.Start(pathtp, proses)
            Me.Close()
        Else
            ' The protocol is fixed for the whole session by whether the file exists; its content
            ' is never read.
            If File.Exists(strpath & "\mettler.xml") Then
                mettlermode = True
                Me.Text = Me.Text & " (mode: Mettler) "
            Else
                Me.Text = Me.Text & " (mode: Gewinn) "

            End If

            ' Fixes en-US so that Decimal parsing of scale text uses "." as the decimal separator,
            ' and so that the "dd MMM yyyy" dates saved and printed use English month names,
            ' whatever the Windows regional settings are.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US", False)
            Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture

            Dim ds As New DataSet
            Dim path As String = strpath + "\Config.xml"
            ds.ReadXml(path)
            ' JmlPrint is optional in Config.xml; when the column is missing the exception is
            ' ignored and the copy count stays 1.
            Try
                JmlPrint = ds.Tables(0).Rows(0)("JmlPrint")
            Catch ex As Exception
                'catch nothing
            End Try


            Dim servername As String = ds.Tables(0).Rows(0)("Servername")
            Dim username As String = ds.Tables(0).Rows(0)("Username")
            Dim FGHSServer As String = ds.Tables(0).Rows(0)("FGHSServername")
            Dim FGHSUsername As String = ds.Tables(0).Rows(0)("FGHSUsername")
            Dim RFIDServername As String = ds.Tables(0).Rows(0)("RFIDServername")
            Dim RFIDUsername As String = ds.Tables(0).Rows(0)("RFIDUsername")
            Dim password As String = ds.Tables(0).Rows(0)("Password")
            ' If the stored value does not decrypt, it is treated as plain text. It is used as-is
            ' for this run, and its encrypted form is written back to Config.xml, so later runs
            ' decrypt it. The same pattern follows for the FGHS and RFID passwords.
            Try
                password = Decrypt(password, "YOUR_PASSPHRASE", "YOUR_SALT_VALUE")
            Catch ex As Exception
                ds.Tables(0).Rows(0)("Password") = Encrypt(password, "YOUR_PASSPHRASE", "YOUR_SALT_VALUE", False)
                ds.WriteXml(strpath & "\Config.xml")
            End Try

            Dim FGHSPassword As String = ds.Tables(0).Rows(0)("FGHSPassword")
            Try
                FGHSPassword = Decrypt(FGHSPassword, "YOUR_PASSPHRASE", "YOUR_SALT_VALUE")
            Catch ex As Exception
                ds.Tables(0).Rows(0)("FGHSPassword") = Encrypt(FGHSPassword, "YOUR_PASSPHRASE", "YOUR_SALT_VALUE", False)
                ds.WriteXml(strpath & "\Config.xml")

            End Try

            Dim RFIDPassword As String = ds.Tables(0).Rows(0)("RFIDPassword")
            Try
                RFIDPassword = Decrypt(RFIDPassword, "YOUR_PASSPHRASE", "YOUR_SALT_VALUE")
            Catch ex As Exception
                ds.Tables(0).Rows(0)("RFIDPassword") = Encrypt(RFIDPassword, "YOUR_PASSPHRASE", "YOUR_SALT_VALUE", False)
                ds.WriteXml(strpath & "\Config.xml")

            End Try

            Dim database As String = ds.Tables(0).Rows(0)("Database")
            Dim FGHSdatabase As String = ds.Tables(0).Rows(0)("FGHSDatabase")
            Dim RFIDdatabase As String = ds.Tables(0).Rows(0)("RFIDDatabase")

            ' An empty username switches the connection to Windows integrated security and leaves
            ' the password out; the same rule is applied to all three connections.
            Dim strconn As String = "Server=" & servername & ";uid=" & username & ";pwd=" & password & ";database=" & database
            If username = "" Then
                strconn = "Server=" & servername & ";integrated security=SSPI;database=" & database
            End If
            sql_conn = New SqlClient.SqlConnection(strconn)

            strconn = "Server=" & FGHSServer & ";uid=" & FGHSUsername & ";pwd=" & FGHSPassword & ";database=" & FGHSdatabase
            If FGHSUsername = "" Then
                strconn = "Server=" & FGHSServer & ";integrated security=SSPI;database=" & FGHSdatabase
            End If
            fghssql_conn = New SqlClient.SqlConnection(strconn)

            strconn = "Server=" & RFIDServername & ";uid=" & RFIDUsername & ";pwd=" & RFIDPassword & ";database=" & RFIDdatabase
            If RFIDUsername = "" Then
                strconn = "Server=" & RFIDServername & ";integrated security=SSPI;database=" & RFIDdatabase
            End If
            RFIDsql_conn = New SqlClient.SqlConnection(strconn)

            ' Per-computer settings are keyed by the machine name, so each weighing station can
            ' use its own COM port.
            Dim sqd As New SqlClient.SqlDataAdapter("select * from " & DBName & "_config where computername=@computername", sql_conn)
            sqd.SelectCommand.Parameters.AddWithValue("@computername", My.Computer.Name)
            Dim dts As New DataSet
            sqd.Fill(dts)
            If dts.Tables(0).Rows.Count > 0 Then
                ' The port column is read as text and converted to an Integer for COMSerial, and
                ' it becomes the port name, e.g. 3 gives "COM3".
                COMSerial = dts.Tables(0).Rows(0)("WeigherPort").ToString
                SerialWeigher.PortName = "COM" & dts.Tables(0).Rows(0)("WeigherPort").ToString

                ' If the port cannot be opened, the error is ignored and the request timer stays
                ' off. The read timer still runs because tmWeigher_Tick checks IsOpen before
                ' reading.
                Try
                    SerialWeigher.Open()
                    tmWeigherSend.Enabled = True
                Catch ex As Exception

                End Try
                tmWeigher.Enabled = True
            Else
                ' First run on a new computer: inserts a row with the default port and a beratdos
                ' value of 16, then closes. The next start finds the row and opens the port.
                sqd = New SqlClient.SqlDataAdapter("insert into " & DBName & "_config (computername,weigherport,beratdos) select @computername,@weigherport,16", sql_conn)
                sqd.SelectCommand.Parameters.AddWithValue("@computername", My.Computer.Name)
                sqd.SelectCommand.Parameters.AddWithValue("@weigherport", COMSerial)
                sqd.Fill(New DataSet)
                MsgBox("Restart Program for Initialization")
                Me.Close()
                Exit Sub
            End If

            ' The SQLite file lives next to the other config files; its config table holds the
            ' tare values edited in btSet_Click.
            Dim pathdb As String = strpath & "\myDB.s3db"
            sql_connLite = New System.Data.SQLite.SQLiteConnection("Data Source=" & pathdb & ";Version=3;")
            Dim da2 As New SQLite.SQLiteDataAdapter("select * from config", sql_connLite)
            dtSetting = New DataTable
            da2.Fill(dtSetting)


            RefreshCB()
            If My.Computer.Name = "DEV-PC" Then
                txGrossWeight.ReadOnly = False

            End If

            ' The mode dialog comes last, after the connections and lists are ready. Cancelling it
            ' closes the main form.
            ShowMode()

        End If

    End Sub
    ''' <summary>
    ''' Reloads the resource combo box from the resource table, sorted by description.
    ''' </summary>
    Sub RefreshCB()
        Dim sqd As New SqlClient.SqlDataAdapter("select * from " & DBName & "_resource order by deskripsi", sql_conn)
        Dim dt As New DataTable
        sqd.Fill(dt)
        txResource.Items.Clear()
        For i = 1 To dt.Rows.Count
            txResource.Items.Add(dt.Rows(i - 1)("Deskripsi").ToString)
        Next
    End Sub
    ''' <summary>
    ''' Shows the mode dialog modally and passes this page through MainPg. When the dialog is left
    ''' without OK, the main form closes, both at startup and when the mode is changed later.
    ''' </summary>
    Sub ShowMode()
        Dim frmMode As New Mode
        frmMode.MainPg = Me
        frmMode.ShowDialog()

        If frmMode.OK = False Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Polls the scale. While ckRealTime is checked it also derives the production date and shift
    ''' from the clock. It then drains every byte waiting on the serial port and parses complete
    ''' frames into txGrossWeight, after subtracting the tare in txPengurang when that box is
    ''' visible.
    ''' </summary>
    Private Sub tmWeigher_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmWeigher.Tick
        If My.Computer.Name = "DEV-PC" Then
            txGrossWeight.ReadOnly = False
        End If
        If ckRealTime.Checked Then
            ' Shifts start at 07:00. Seven hours are subtracted, and the time is compared as
            ' zero-padded text, which orders like the time itself. At 14:30 the shifted time is
            ' 07:30, giving shift 1; at 15:00:01 it is 08:00:01, giving shift 2; at 23:30 it is
            ' 16:30, giving shift 3. At 02:00 it is 19:00 on the previous day, so both the shift
            ' (3) and the date belong to the previous day.
            Dim j As Date = Now.AddHours(-7)
            txTanggal.Text = j.ToString("dd MMM yyyy")

            If j.ToString("HH:mm:ss") > "08:00:00" Then
                If j.ToString("HH:mm:ss") > "16:00:00" Then
                    txShift.Text = 3
                Else
                    txShift.Text = 2
                End If
            Else
                txShift.Text = 1
            End If
        End If

        ' The timer is stopped while the buffer is drained and restarted at the end, which
        ' restarts its interval after each drain.
        tmWeigher.Enabled = False
        If SerialWeigher.IsOpen Then
            While (SerialWeigher.BytesToRead > 0)
                Dim data As Integer = SerialWeigher.ReadByte
                If mettlermode Then
                    ' Mettler frames end with byte 13. A frame is parsed only if it contains " kg"
                    ' and is exactly 18 characters long; any other frame is discarded.
                    If data = 13 Then
                        If buffweigher.Contains(" kg") Then
                            If buffweigher.Length = 18 Then
                                Dim beratkg As Decimal = 0
                                Try
                                    buffweigher = Replace(buffweigher, " ", "")
                                    ' After spaces are removed, "SS" or "ST,GS," marks a stable
                                    ' reading and colours the box sky blue. Anything else turns it
                                    ' pink, which blocks printing in btPrint_Click.
                                    If buffweigher.Contains("SS") Or buffweigher.Contains("ST,GS,") Then
                                        txGrossWeight.BackColor = Color.SkyBlue
                                    Else
                                        txGrossWeight.BackColor = Color.Pink
                                    End If
                                    buffweigher = Replace(buffweigher, "ST,GS,", "")
                                    buffweigher = Replace(buffweigher, "SS", "")
                                    buffweigher = Replace(buffweigher, "SD", "")
                                    ' Once the markers and "kg" are stripped, the rest is
                                    ' converted to Decimal under en-US, e.g. "12.34kg" gives
                                    ' 12.34. Text that does not convert shows 0 through the Catch
                                    ' below.
                                    beratkg = Replace(buffweigher, "kg", "")
                                    If btMode.Text.ToUpper = "CF KURASAN" Or btMode.Text.ToUpper = "RETURN AYAKAN" Then

                                    End If
                                    ' Tare deduction. A reading of 12.50 with 1 in txPengurang
                                    ' shows 11.50. Non-numeric tare text also falls into the Catch
                                    ' and shows 0.
                                    If txPengurang.Visible Then
                                        Dim sub1 As Decimal = txPengurang.Text
                                        beratkg = beratkg - sub1
                                    End If
                                    txGrossWeight.Text = beratkg
                                Catch ex As Exception
                                    txGrossWeight.Text = "0"
                                End Try

                            Else
                                buffweigher = ""
                            End If

                        End If

                        buffweigher = ""
                    Else
                        buffweigher &= Chr(data)
                    End If
                Else
                    ' Frames from the other scale end with byte 3. A frame is parsed only if it
                    ' contains both "(kg)" and "GW:" and is exactly 15 characters long, counting
                    ' the leading byte 2.
                    If data = 3 Then
                        If buffweigher.Contains("(kg)") And buffweigher.Contains("GW:") Then
                            If buffweigher.Length = 15 Then
                                Dim beratkg As Decimal = 0
                                Try
                                    'extract posisi yg perlu
                                    buffweigher = Replace(buffweigher, Chr(2), "")
                                    buffweigher = Replace(buffweigher, Chr(3), "")
                                    buffweigher = Replace(buffweigher, "GW:", "")
                                    buffweigher = Replace(buffweigher, " ", "")


                                    beratkg = Replace(buffweigher, "(kg)", "")
                                    If btMode.Text.ToUpper = "CF KURASAN" Or btMode.Text.ToUpper = "RETURN AYAKAN" Then

                                    End If
                                    If txPengurang.Visible Then
                                        Dim sub1 As Decimal = txPengurang.Text
                                        beratkg = beratkg - sub1
                                    End If
                                    txGrossWeight.Text = beratkg

                                Catch ex As Exception
                                    txGrossWeight.Text = "0"
                                End Try

                            Else
                                buffweigher = ""
                            End If

                        End If
                        buffweigher = ""
                    Else
                        buffweigher &= Chr(data)
                    End If
                End If


            End While
        End If

        tmWeigher.Enabled = True
    End Sub

    ''' <summary>
    ''' Sends one weight request per tick: "SI" with CR-LF in Mettler mode, otherwise "A" between
    ''' bytes 2 and 3. Replies are read by tmWeigher_Tick.
    ''' </summary>
    Private Sub tmWeigherSend_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmWeigherSend.Tick
        If modeDigi2 Then
            Exit Sub
        End If
        If mettlermode Then
            If SerialWeigher.IsOpen Then
                SerialWeigher.Write("SI" & vbCrLf)
            End If
        Else
            If SerialWeigher.IsOpen Then
                SerialWeigher.Write(Chr(2) & "A" & Chr(3))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the operator pick a link-up from the cigcode table. The LIKE pattern depends on the
    ''' mode: codes containing "i" by default, "mi" for CF KURASAN, and "mi" followed by a final "4"
    ''' for any mode containing AYAKAN.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim frmPilih As New Pilih
        frmPilih.Sql_Conn = fghssql_conn
        frmPilih.strsql = "select CP Deskripsi from cigcode where cp like '%i%' group by cp order by cp"
        If btMode.Text = "CF KURASAN" Then
            frmPilih.strsql = "select CP Deskripsi from cigcode where cp like '%mi%' group by cp order by cp"

        End If
        If btMode.Text.ToUpper.Contains("AYAKAN") Then
            frmPilih.strsql = "select CP Deskripsi from cigcode where cp like '%mi%4' group by cp order by cp"
        End If
        frmPilih.ShowDialog()
        If frmPilih.OK = True Then
            txLinkUp.Text = frmPilih.Val
        End If
    End Sub

    ''' <summary>
    ''' After the password check, saves the printer chosen in the dialog as a one-row, one-column
    ''' PrinterConfig.xml. Print reads the printer name from that column.
    ''' </summary>
    Private Sub btSetPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSetPrinter.Click
        Dim pw As New Password
        pw.ShowDialog()
        If pw.OK = False Then Exit Sub
        If (PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK) Then
            Dim ds As New DataSet
            ds.Tables.Add()
            ds.Tables(0).Columns.Add()
            Dim dr As DataRow = ds.Tables(0).NewRow
            dr(0) = PrintDialog1.PrinterSettings.PrinterName
            ds.Tables(0).Rows.Add(dr)
            ds.WriteXml(strpath & "\PrinterConfig.xml")
            MsgBox("Done")
        End If
    End Sub

    ''' <summary>
    ''' Stores a new COM port for this computer in the config table. The port is only opened in
    ''' Main_Load, so the change takes effect after a restart.
    ''' </summary>
    Private Sub btSetCOMSerial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSetCOMSerial.Click
        Dim pw As New Password
        pw.ShowDialog()
        If pw.OK = False Then Exit Sub
        Dim COMSerialLoc As String = InputBox("Set COM Serial", "COM Serial", COMSerial)
        If COMSerialLoc = "" Then Exit Sub
        Dim sqd As SqlClient.SqlDataAdapter
        Try
            ' Int only checks that the text converts to a number and discards the result.
            ' Non-numeric text is rejected, while text such as "3.7" passes and is stored as
            ' typed.
            Int(COMSerialLoc)
        Catch ex As Exception
            MsgBox("Invalid Format")
            Exit Sub
        End Try
        sqd = New SqlClient.SqlDataAdapter("update " & DBName & "_config set weigherport=@weigherport where computername=@computername", sql_conn)
        sqd.SelectCommand.Parameters.AddWithValue("@weigherport", COMSerialLoc)
        sqd.SelectCommand.Parameters.AddWithValue("@computername", My.Computer.Name)
        sqd.Fill(New DataSet)
        MsgBox("Done")
    End Sub

    Private Sub txCigaretteCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txCigaretteCode.TextChanged

    End Sub

    ''' <summary>
    ''' Runs on every change to the FA code, including each keystroke and each assignment from code.
    ''' It fills the product description from the newest pohistory row for this link-up and FA code;
    ''' when no row matches, the previous description stays.
    ''' </summary>
    Private Sub txFACode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txFACode.TextChanged
        Dim sqd As SqlClient.SqlDataAdapter
        Dim dt As DataTable
        sqd = New SqlClient.SqlDataAdapter("select top 1 * from pohistory where cp=@linkup and facode=@facode order by rtc desc", fghssql_conn)
        sqd.SelectCommand.Parameters.AddWithValue("@linkup", txLinkUp.Text)
        sqd.SelectCommand.Parameters.AddWithValue("@facode", txFACode.Text)
        dt = New DataTable
        sqd.Fill(dt)

        If dt.Rows.Count > 0 Then
            txProdDesc.Text = dt.Rows(0)("ProdDesc").ToString
        End If
    End Sub

    ''' <summary>
    ''' Draws one label. A header line holds the mode text and two Code 128 barcodes, one for the
    ''' weighing time and one for the counter, and below it a two-column table of captions and
    ''' values. Optional rows are drawn only when their snapshot field is not empty, and each row is
    ''' placed directly under the previous one.
    ''' </summary>
    Private Sub Print_BarcodeSys_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Print_BarcodeSys.PrintPage
        Dim g As Graphics
        g = e.Graphics
        Dim SF As New StringFormat()
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center

        Dim SFCounter As New StringFormat()
        SFCounter.Alignment = StringAlignment.Near
        SFCounter.LineAlignment = StringAlignment.Center

        ''header judul

        Dim fdHead As New Font("Arial", fontHeader - 5, FontStyle.Bold)
        Dim modeKirimRS As String
        modeKirimRS = btMode.Text
        ' Shortens the mode for the header: any mode containing AYAKAN prints as AYAKAN, CIGARETTE
        ' modes as CIG.REJECT and SPILLAGE modes as SPILL.FEEDER. The visible type is appended in
        ' upper case, so RETURN AYAKAN with type "x" prints "AYAKAN X".
        If modeKirimRS.ToUpper.Contains("AYAKAN") Then
            modeKirimRS = "AYAKAN"
        End If
        If modeKirimRS.ToLower.Contains("cigarette") Then
            modeKirimRS = "CIG.REJECT"
        End If
        If modeKirimRS.ToLower.Contains("spillage") Then
            modeKirimRS = "SPILL.FEEDER"
        End If
        If txTipe.Visible Then
            modeKirimRS = modeKirimRS & " " & txTipe.Text.ToUpper

        End If

        ' A non-empty modePrint replaces the header text completely; btPrint_Click resets it to
        ' empty before each print.
        If modePrint <> "" Then
            modeKirimRS = modePrint
        End If
        ' The header rectangle's width is half the configured page height, because the page is
        ' printed in landscape.
        Dim rectangle1 As New Rectangle(leftpos + 100, toppos, TinggiPage / 2, TinggiHeader)
        g.DrawString(modeKirimRS, fdHead, Brushes.Black, rectangle1, SF)


        ''barcode packingcode
        Try
            ' Barcodes depend on a "code 128" font and on EAN128Func to build the encoded text.
            ' Any error here is ignored, so the label still prints without barcodes.
            Dim counterFont As New Font("code 128", 40, FontStyle.Regular)
            Dim convert128 As New EAN128Func
            ' Parses the RTC text back into a date to print it as yyMMddHHmmss, e.g. 05 Mar 2024
            ' 14:07:09 gives 240305140709.
            Dim startDatePack As Date = RTC
            e.Graphics.DrawString(convert128.code128(startDatePack.ToString("yyMMddHHmmss")), counterFont, Brushes.Black, 0, rectangle1.Top)
            Dim counters As String = counter
            ' Pads the counter to four digits, e.g. 7 becomes "0007". Counters of 10000 or more
            ' are printed unpadded.
            While counters.Length < 4
                counters = "0" & counters
            End While
            e.Graphics.DrawString(convert128.code128(counters), counterFont, Brushes.Black, PosBarcodeCounter, rectangle1.Top)
        Catch ex As Exception

        End Try
        ''======================barcodepackcode

        Dim fontData As New Font("Arial", fontvalue, FontStyle.Regular)
        Dim fontJudul As New Font("Arial", Me.fontjudul, FontStyle.Regular)
        ' The first caption box starts one row above the bottom of the header, because every row
        ' below first moves down by one row height before drawing.
        Dim rectJudul As New Rectangle(leftpos, rectangle1.Bottom - tinggiValue, lebarJudul, tinggiValue)
        Dim rectValue As New Rectangle(rectJudul.Right, rectJudul.Top, lebarValue, rectJudul.Height)
        If printdesc <> "" Then
            ' Each row is rebuilt at the previous row's Bottom, so rows stack downward. Hidden
            ' fields leave no gap.
            rectJudul = New Rectangle(rectJudul.Left, rectJudul.Bottom, rectJudul.Width, rectJudul.Height)
            g.DrawString("Description", fontJudul, Brushes.Black, rectJudul, SFCounter)
            g.DrawRectangle(Pens.Black, rectJudul)


            rectValue = New Rectangle(rectJudul.Right, rectJudul.Top, rectValue.Width, rectValue.Height)
            g.DrawRectangle(Pens.Black, rectValue)
            g.DrawString(printdesc, fontData, Brushes.Black, rectValue, SFCounter)
        End If

        If cutfiller <> "" Then
            rectJudul = New Rectangle(rectJudul.Left, rectJudul.Bottom, rectJudul.Width, rectJudul.Height)
            g.DrawString("CutFiller", fontJudul, Brushes.Black, rectJudul, SFCounter)
            g.DrawRectangle(Pens.Black, rectJudul)
            rectValue = New Rectangle(rectJudul.Right, rectJudul.Top, rectValue.Width, rectValue.Height)
            g.DrawRectangle(Pens.Black, rectValue)
            g.DrawString(cutfiller, fontData, Brushes.Black, rectValue, SFCounter)

        End If
        If cigCode <> "" Then
            rectJudul = New Rectangle(rectJudul.Left, rectJudul.Bottom, rectJudul.Width, rectJudul.Height)
            If btMode.Text.ToLower = "cf kurasan" Then
                g.DrawString("CF Code", fontJudul, Brushes.Black, rectJudul, SFCounter)
            Else
                g.DrawString("Cig Code", fontJudul, Brushes.Black, rectJudul, SFCounter)
            End If


            g.DrawRectangle(Pens.Black, rectJudul)
            ' The cig code value cell is fixed at 200 wide. Later rows copy rectValue.Width, so
            ' from this row on every value cell is 200 wide, while the description and cut filler
            ' rows above use lebarValue.
            rectValue = New Rectangle(rectJudul.Right, rectJudul.Top, 200, rectJudul.Height)
            g.DrawRectangle(Pens.Black, rectValue)
            g.DrawString(cigCode, fontData, Brushes.Black, rectValue, SFCounter)

        End If
        If FaCode <> "" Then
            rectJudul = New Rectangle(rectJudul.Left, rectJudul.Bottom, rectJudul.Width, rectJudul.Height)
            g.DrawString("FA Code", fontJudul, Brushes.Black, rectJudul, SFCounter)
            g.DrawRectangle(Pens.Black, rectJudul)
            rectValue = New Rectangle(rectJudul.Right, rectJudul.Top, rectValue.Width, rectValue.Height)
            g.DrawRectangle(Pens.Black, rectValue)
            g.DrawString(FaCode, fontData, Brushes.Black, rectValue, SFCounter)
        End If
        If ripper <> "" Then
            rectJudul = New Rectangle(rectJudul.Left, rectJudul.Bottom, rectJudul.Width, rectJudul.Height)
            g.DrawString("Ripper", fontJudul, Brushes.Black, rectJudul, SFCounter)
            g.DrawRectangle(Pens.Black, rectJudul)
            rectValue = New Rectangle(rectJudul.Right, rectJudul.Top, rectValue.Width, rectValue.Height)
            g.DrawRectangle(Pens.Black, rectValue)
            g.DrawString(ripper, fontData, Brushes.Black, rectValue, SFCounter)

        End If

        rectJudul = New Rectangle(rectJudul.Left, rectJudul.Bottom, rectJudul.Width, rectJudul.Height)
        g.DrawString("Link Up", fontJudul, Brushes.Black, rectJudul, SFCounter)
        g.DrawRectangle(Pens.Black, rectJudul)
        rectValue = New Rectangle(rectJudul.Right, rectJudul.Top, rectValue.Width, rectValue.Height)
        g.DrawRectangle(Pens.Black, rectValue)
        g.DrawString(LU, fontData, Brushes.Black, rectValue, SFCounter)


        rectJudul = New Rectangle(rectJudul.Left, rectJudul.Bottom, rectJudul.Width, rectJudul.Height)
        g.DrawString("Berat", fontJudul, Brushes.Black, rectJudul, SFCounter)
        g.DrawRectangle(Pens.Black, rectJudul)
        rectValue = New Rectangle(rectJudul.Right, rectJudul.Top, rectValue.Width, rectValue.Height)
        g.DrawRectangle(Pens.Black, rectValue)
        g.DrawString(berat.ToString, fontData, Brushes.Black, rectValue, SFCounter)


        rectJudul = New Rectangle(rectJudul.Left, rectJudul.Bottom, rectJudul.Width, rectJudul.Height)
        g.DrawString("Tanggal", fontJudul, Brushes.Black, rectJudul, SFCounter)
        g.DrawRectangle(Pens.Black, rectJudul)
        rectValue = New Rectangle(rectJudul.Right, rectJudul.Top, rectValue.Width, rectValue.Height)
        g.DrawRectangle(Pens.Black, rectValue)
        ' Date, shift and group share one cell in a fixed 10-point font, e.g. "05 Mar 2024
        ' Shift/Grup: 2/A".
        g.DrawString(Tanggal & " Shift/Grup: " & Shift & "/" & Grup, New Font("Arial", 10, FontStyle.Regular), Brushes.Black, rectValue, SFCounter)

        If Resource <> "" Then
            rectJudul = New Rectangle(rectJudul.Left, rectJudul.Bottom, rectJudul.Width, rectJudul.Height)
            g.DrawString("Resource", fontJudul, Brushes.Black, rectJudul, SFCounter)
            g.DrawRectangle(Pens.Black, rectJudul)
            rectValue = New Rectangle(rectJudul.Right, rectJudul.Top, rectValue.Width, rectValue.Height)
            g.DrawRectangle(Pens.Black, rectValue)
            g.DrawString(Resource.ToString, fontData, Brushes.Black, rectValue, SFCounter)
        End If


        rectJudul = New Rectangle(rectJudul.Left, rectJudul.Bottom, rectJudul.Width, rectJudul.Height)
        g.DrawString("Waktu Timbang", New Font("Arial", 9, FontStyle.Regular), Brushes.Black, rectJudul, SFCounter)
        g.DrawRectangle(Pens.Black, rectJudul)
        rectValue = New Rectangle(rectJudul.Right, rectJudul.Top, rectValue.Width, rectValue.Height)
        g.DrawRectangle(Pens.Black, rectValue)
        g.DrawString(RTC, New Font("Arial", 10, FontStyle.Regular), Brushes.Black, rectValue, SFCounter)

        If batchNo <> "" Then
            rectJudul = New Rectangle(rectJudul.Left, rectJudul.Bottom, rectJudul.Width, rectJudul.Height)
            If btMode.Text.ToUpper = "CF KURASAN" Then
                g.DrawString("Batch", fontJudul, Brushes.Black, rectJudul, SFCounter)

            Else
                g.DrawString("PO Number", fontJudul, Brushes.Black, rectJudul, SFCounter)
            End If
            g.DrawRectangle(Pens.Black, rectJudul)
            rectValue = New Rectangle(rectJudul.Right, rectJudul.Top, rectValue.Width, rectValue.Height)
            g.DrawString(batchNo.ToString, fontData, Brushes.Black, rectValue, SFCounter)
            g.DrawRectangle(Pens.Black, rectValue)
        End If

    End Sub

    ''' <summary>
    ''' Shows the history form for the current mode with reprint enabled. The stored form is reused;
    ''' if it cannot be shown, for example after it was closed and disposed, a new one is created
    ''' and kept. After refreshing, each grid column whose name matches a label named "lb" plus that
    ''' name takes the label's text as its header and is hidden when the label is hidden.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Try
            hist.Tipe = btMode.Text
            hist.modeLU = True
            hist.btReprint.Show()
            hist.sql_conn = sql_conn
            hist.BringToFront()
            hist.Show()
        Catch ex As Exception
            Dim frmHistory As New History
            frmHistory.Tipe = btMode.Text
            frmHistory.modeLU = True
            frmHistory.btReprint.Show()
            frmHistory.sql_conn = sql_conn
            frmHistory.Show()
            hist = frmHistory
        End Try
        hist.btRefresh.PerformClick()
        hist.Text = "History " & hist.Tipe
        For i = 1 To hist.DataGridView1.ColumnCount
            If Me.Controls.ContainsKey("lb" & hist.DataGridView1.Columns(i - 1).Name) Then
                Dim lb As Label = Me.Controls("lb" & hist.DataGridView1.Columns(i - 1).Name)
                If lb.Visible = False Then
                    hist.DataGridView1.Columns(i - 1).Visible = False
                End If
                hist.DataGridView1.Columns(i - 1).HeaderText = lb.Text
            End If
        Next
    End Sub

    ''' <summary>
    ''' Offers the two most recent FA codes for the current link-up from pohistory and writes the
    ''' choice to txFACode, which triggers the description lookup.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmPilih As New Pilih
        frmPilih.Sql_Conn = fghssql_conn
        ' The link-up is placed in the SQL text with single quotes doubled, so a quote in the
        ' value stays inside the string literal.
        frmPilih.strsql = "declare @linkup varchar(200) set @linkup='" & txLinkUp.Text.Replace("'", "''") & "' select top 2 FACode Deskripsi from pohistory where cp=@linkup order by rtc desc"
        frmPilih.ShowDialog()
        If frmPilih.OK = True Then
            txFACode.Text = frmPilih.Val
        End If
    End Sub

    Private Sub btMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMode.Click
        ShowMode()
    End Sub

    ''' <summary>
    ''' Opens the code picker in one of two ways. With the button showing "Choose CF", it lists CF
    ''' item codes with their CF type. Otherwise it lists recent FA code, cig code, description and
    ''' PO combinations for the link-up, or only cig codes when the link-up box is hidden. The
    ''' chosen row fills the matching controls.
    ''' </summary>
    Private Sub btChooseCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChooseCode.Click
        Dim frmPilih2 As New Pilih2
        If btChooseCode.Text = "Choose CF" Then
            frmPilih2.cf = True
            frmPilih2.strsql = "select ItemCodeCFID,p.Deskripsi,tp.Deskripsi TipeCF from " & DBName & "_itemcodecf p left join " & DBName & "_tipecf tp on p.deskripsi=tp.cf where p.deskripsi like '%#FILTER#%' order by p.deskripsi"

            Dim sqd As New SqlClient.SqlDataAdapter("select ItemCodeCFID,p.Deskripsi,tp.Deskripsi TipeCF from " & DBName & "_itemcodecf p left join " & DBName & "_tipecf tp on p.deskripsi=tp.cf order by p.deskripsi", sql_conn)
            Dim dt As New DataTable
            sqd.Fill(dt)
            frmPilih2.DataGridView1.DataSource = dt
            frmPilih2.DataGridView1.Columns("Deskripsi").Width = 200
            frmPilih2.DataGridView1.Columns("ItemCodeCFID").Visible = False


            frmPilih2.ShowDialog()
            If frmPilih2.OK = True Then
                txCigaretteCode.Text = frmPilih2.DataGridView1.Item("Deskripsi", frmPilih2.Pos).Value.ToString
                ' The type is set only if the picked CF type is already in the txTipe list;
                ' otherwise the selection is cleared, so no type outside the list gets in.
                If txTipe.Items.Contains(frmPilih2.DataGridView1.Item("TipeCF", frmPilih2.Pos).Value.ToString) Then
                    txTipe.Text = frmPilih2.DataGridView1.Item("TipeCF", frmPilih2.Pos).Value.ToString
                Else
                    txTipe.SelectedIndex = -1
                End If

            End If
        Else
            ' Ranks each distinct combination of FA code, cig code, description and PO within a
            ' link-up by its latest rtc, and keeps ranks 1 to 5 for this link-up, newest first.
            ' The rank is shown as Urutan.
            Dim sqd As New SqlClient.SqlDataAdapter("select ID Urutan,p.FACode,p.CigCode,p.ProdDesc,p.PONumber from (select row_number()over(partition by cp order by max(rtc) desc) ID,facode,cigcode,proddesc,ponumber,cp from cigcode group by facode,cigcode,proddesc,ponumber,cp )p  where ID<=5 and p.cp=@linkup order by id", fghssql_conn)
            sqd.SelectCommand.Parameters.AddWithValue("@linkup", txLinkUp.Text)
            ' With the link-up hidden, the link-up query prepared above is replaced by a plain
            ' list of distinct cig codes.
            If txLinkUp.Visible = False Then
                sqd = New SqlClient.SqlDataAdapter("select CigCode from cigcode group by cigcode", fghssql_conn)
                Dim dt As New DataTable
                sqd.Fill(dt)
                frmPilih2.DataGridView1.DataSource = dt
                frmPilih2.ShowDialog()
                If frmPilih2.OK = True Then
                    txCigaretteCode.Text = frmPilih2.DataGridView1.Item("CigCode", frmPilih2.Pos).Value.ToString

                End If

            Else
                Dim dt As New DataTable
                sqd.Fill(dt)
                frmPilih2.DataGridView1.DataSource = dt
                frmPilih2.DataGridView1.Columns("ProdDesc").Width = 200
                ' Every column is hidden first, then only the listed ones are shown again.
                For i = 1 To frmPilih2.DataGridView1.ColumnCount
                    frmPilih2.DataGridView1.Columns(i - 1).Visible = False
                Next


                frmPilih2.DataGridView1.Columns("Urutan").Visible = True
                frmPilih2.DataGridView1.Columns("FACode").Visible = True
                frmPilih2.DataGridView1.Columns("PONumber").Visible = True
                frmPilih2.DataGridView1.Columns("ProdDesc").Visible = True
                If frmPilih2.DataGridView1.Columns.Contains("CigCode") Then
                    frmPilih2.DataGridView1.Columns("CigCode").Visible = True

                End If
                frmPilih2.tmStart.Enabled = True
                frmPilih2.ShowDialog()
                If frmPilih2.OK = True Then
                    If frmPilih2.DataGridView1.Columns.Contains("CigCode") Then
                        txCigaretteCode.Text = frmPilih2.DataGridView1.Item("CigCode", frmPilih2.Pos).Value.ToString

                    End If
                    ' Setting the FA code fires txFACode_TextChanged, which looks up a description
                    ' in pohistory. The description from the picked row is written afterwards at
                    ' 1053 and replaces it.
                    txFACode.Text = frmPilih2.DataGridView1.Item("FACode", frmPilih2.Pos).Value.ToString

                    sqd = New SqlClient.SqlDataAdapter("select * from " & DBName & "_rejecttipe where facode=@facode", sql_conn)
                    sqd.SelectCommand.Parameters.AddWithValue("@facode", txFACode.Text)

                    dt = New DataTable
                    sqd.Fill(dt)
                    ' The reject type comes from the rejecttipe table for this FA code; with no
                    ' match, txTipe keeps its current value.
                    If dt.Rows.Count > 0 Then
                        txTipe.Text = dt.Rows(0)("Deskripsi").ToString

                    End If
                    txProdDesc.Text = frmPilih2.DataGridView1.Item("ProdDesc", frmPilih2.Pos).Value.ToString
                    txPONumber.Text = frmPilih2.DataGridView1.Item("PONumber", frmPilih2.Pos).Value.ToString
                    ' An empty PO number becomes "0", because btPrint_Click rejects an empty
                    ' visible text box.
                    If frmPilih2.DataGridView1.Item("PONumber", frmPilih2.Pos).Value.ToString = "" Then
                        txPONumber.Text = "0"
                    End If
                End If

            End If


        End If
    End Sub

    ''' <summary>
    ''' Adds a ProdDesc column to the weighing table. A second run raises a SQL error because the
    ''' column already exists.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim sd As New SqlClient.SqlDataAdapter("ALTER TABLE dbo.Ripper_CigWeigher ADD ProdDesc varchar(100) NULL", sql_conn)
        sd.Fill(New DataSet)
        MsgBox("Done")
    End Sub

    ''' <summary>
    ''' After the password check, opens the List editor on the resource table. The heading and row
    ''' settings are applied after Show. RefreshCB is not called here, so new resources appear in
    ''' the combo box after a restart.
    ''' </summary>
    Private Sub btResource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btResource.Click
        Dim pw As New Password
        pw.ShowDialog()
        If pw.OK = False Then Exit Sub
        Dim frmList As New List
        frmList.Sql_Conn = sql_conn
        frmList.libList = New DataGridViewLib
        frmList.libList.InsertRowHeight(30)
        frmList.Tipe = "Resource"
        frmList.Text = "Resource"
        frmList.OrderBy = "Deskripsi"
        frmList.Show()
        frmList.DG.Columns("Deskripsi").HeaderText = "Resource"

        frmList.libList.SetHeader(frmList.DG, 45, 0, 0, 0, False, 100, False, True)
        frmList.DG.ColumnHeadersVisible = True

    End Sub
    Private Sub btItemCodeCF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btItemCodeCF.Click
        Dim pw As New Password
        pw.ShowDialog()
        If pw.OK = False Then Exit Sub
        Dim frmList As New List
        frmList.Sql_Conn = sql_conn
        frmList.libList = New DataGridViewLib
        frmList.libList.InsertRowHeight(30)
        frmList.Tipe = "ItemCodeCF"
        frmList.Text = "ItemCode CF"
        frmList.OrderBy = "Deskripsi"
        frmList.Show()

        frmList.DG.Columns("Deskripsi").HeaderText = "Resource"

        frmList.libList.SetHeader(frmList.DG, 45, 0, 0, 0, False, 100, False, True)
        frmList.DG.ColumnHeadersVisible = True

    End Sub

    Private Sub btChooseCutFiller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChooseCutFiller.Click
        Dim frmPilih2 As New Pilih2
        Dim sqd As New SqlClient.SqlDataAdapter("Select ItemCodeCFID, Deskripsi from " & DBName & "_itemcodecf order by deskripsi", sql_conn)
        Dim dt As New DataTable
        sqd.Fill(dt)
        frmPilih2.DataGridView1.DataSource = dt
        frmPilih2.DataGridView1.Columns("Deskripsi").Width = 200
        frmPilih2.DataGridView1.Columns("ItemCodeCFID").Visible = False


        frmPilih2.Button1.Visible = False
        frmPilih2.ShowDialog()
        If frmPilih2.OK = True Then
            txCutFiller.Text = frmPilih2.DataGridView1.Item("Deskripsi", frmPilih2.Pos).Value.ToString

        End If
    End Sub

    Private Sub btChooseRipper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChooseRipper.Click
        Dim frmPilih2 As New Pilih2
        Dim sqd As New SqlClient.SqlDataAdapter("Select Kode, Deskripsi from " & DBName & "_rippershort where deskripsi Not Like '0%' order by deskripsi", sql_conn)
        Dim dt As New DataTable
        sqd.Fill(dt)
        frmPilih2.DataGridView1.DataSource = dt
        frmPilih2.DataGridView1.Columns("Deskripsi").Width = 200

        frmPilih2.Button1.Visible = False
        frmPilih2.ShowDialog()
        If frmPilih2.OK = True Then
            txRipper.Text = frmPilih2.DataGridView1.Item("Kode", frmPilih2.Pos).Value.ToString

        End If
    End Sub

    Private Sub btRipperShort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRipperShort.Click
        Dim pw As New Password
        pw.ShowDialog()
        If pw.OK = False Then Exit Sub
        Dim frmList As New List
        frmList.Sql_Conn = sql_conn
        frmList.libList = New DataGridViewLib
        frmList.libList.InsertRowHeight(30)
        frmList.Tipe = "RipperShort"
        frmList.Text = "Resource"
        frmList.OrderBy = "Deskripsi"
        frmList.Show()


        frmList.libList.SetHeader(frmList.DG, 45, 0, 0, 0, False, 100, False, True)
        frmList.DG.ColumnHeadersVisible = True

    End Sub


    ''' <summary>
    ''' The preview password turns on CheckBox1. From then on prints show a preview, but each one
    ''' still inserts a row, and the form is not cleared afterwards.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim pw As New Password
        pw.defpassword = "preview"
        pw.ShowDialog()
        If pw.OK = True Then
            CheckBox1.Checked = True
        End If
    End Sub

    Private Sub Button1_Click_3(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button1_Click_4(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub

    Private Sub btCigRejectTipe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCigRejectTipe.Click
        Dim pw As New Password
        pw.ShowDialog()
        If pw.OK = False Then Exit Sub
        Dim frmList As New List
        frmList.Sql_Conn = sql_conn
        frmList.libList = New DataGridViewLib
        frmList.libList.InsertRowHeight(30)
        frmList.Tipe = "RejectTipe"
        frmList.Text = "Cig.Reject Tipe"
        frmList.OrderBy = "Deskripsi"
        frmList.Show()

        frmList.libList.SetHeader(frmList.DG, 45, 0, 0, 0, False, 100, False, True)
        frmList.DG.ColumnHeadersVisible = True

    End Sub

    Private Sub btTipeCF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btTipeCF.Click
        Dim pw As New Password
        pw.ShowDialog()
        If pw.OK = False Then Exit Sub
        Dim frmList As New List
        frmList.Sql_Conn = sql_conn
        frmList.libList = New DataGridViewLib
        frmList.libList.InsertRowHeight(30)
        frmList.Tipe = "TipeCF"
        frmList.Text = "Tipe CF"
        frmList.OrderBy = "Deskripsi"
        frmList.Show()


        frmList.DG.Columns("Deskripsi").HeaderText = "Tipe CF"

        frmList.libList.SetHeader(frmList.DG, 45, 0, 0, 0, False, 100, False, True)
        frmList.DG.ColumnHeadersVisible = True

    End Sub

    Private Sub txPengurang_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txPengurang.TextChanged

    End Sub

    Private Sub txPengurang_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txPengurang.MouseClick

    End Sub

    Private Sub MainPage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' After the password check, asks for the empty-box weight to subtract. In "Ayakan" mode it
    ''' edits the Ayakan setting, otherwise the CF setting. The value is written to the SQLite
    ''' config table and to the in-memory row, and it becomes txPengurang, which the scale parser
    ''' subtracts. Cancel or empty input exits.
    ''' </summary>
    Private Sub btSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSet.Click
        Dim pass As New Password
        pass.ShowDialog()
        If pass.OK = False Then Exit Sub
' Invalid input shows a message and jumps back here to ask again, until the user enters a number
' or cancels.
a:
        If mode = "Ayakan" Then
            Dim iP As String = InputBox("Masukkan Nilai Dus Kosong ", "Dus Kosong", dtSetting.Rows(0)("Ayakan"))
            If iP = "" Then Exit Sub
            Try
                ' Int only proves the text is numeric and discards the result, so "1.5" is
                ' accepted and stored as typed. The update has no WHERE clause, so every row of
                ' the config table gets the value.
                Int(iP)
                Dim da As New SQLite.SQLiteDataAdapter("update config set ayakan=@value", sql_connLite)
                da.SelectCommand.Parameters.AddWithValue("@value", iP)
                dtSetting.Rows(0)("Ayakan") = iP
                da.Fill(New DataSet)
                txPengurang.Text = iP


            Catch ex As Exception
                MsgBox("Invalid format")
                GoTo a
            End Try
        Else
ab:
            Dim iP As String = InputBox("Masukkan Nilai Dus Kosong ", "Dus Kosong", dtSetting.Rows(0)("CF"))
            If iP = "" Then Exit Sub
            Try
                Int(iP)
                Dim da As New SQLite.SQLiteDataAdapter("update config set cf=@value", sql_connLite)
                da.SelectCommand.Parameters.AddWithValue("@value", iP)
                da.Fill(New DataSet)
                dtSetting.Rows(0)("CF") = iP
                txPengurang.Text = iP


            Catch ex As Exception
                MsgBox("Invalid format")
                GoTo ab
            End Try
        End If

    End Sub

    Private Sub Button3_Click_3(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Writes the printer chosen in the dialog to PrinterConfig.xml in the same one-column layout
    ''' as btSetPrinter_Click, but without the password check.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK) Then
            Dim ds As New DataSet
            ds.Tables.Add()
            ds.Tables(0).Columns.Add()
            Dim dr As DataRow = ds.Tables(0).NewRow
            dr(0) = PrintDialog1.PrinterSettings.PrinterName
            ds.Tables(0).Rows.Add(dr)
            ds.WriteXml(strpath & "\PrinterConfig.xml")
            MsgBox("Done")
        End If
    End Sub


End Class
