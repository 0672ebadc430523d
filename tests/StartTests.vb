Imports System.IO
Imports System.Reflection

''' <summary>
''' In the Station collection with the other classes, so these tests never overlap them.
''' </summary>
<Collection("Station")>
Public Class StartTests
    <Fact>
    Public Sub FirstStartRegistersThisComputerAndEncryptsThePasswords()
        Ui.Run(Sub()
                   EnsureServer()
                   ' Cleared tables and a new work folder make this a first start, with no
                   ' registration for this computer yet.
                   ClearTables()
                   NewWorkDir()
                   ' The default instance from My.Forms, as the application would start it.
                   Dim main As MainPage = QuanoRia.My.MyProject.Forms.MainPage
                   ' Main_Load closes the form, as the first start does, before Show has finished.
                   Assert.Throws(Of ObjectDisposedException)(Sub() main.Show())
                   Dim config As DataTable = Query("Ripper", "select * from Ripper_Config")
                   Assert.Equal(1, config.Rows.Count)
                   Assert.Equal(Environment.MachineName, config.Rows(0)("ComputerName"))
                   Assert.Equal(1, config.Rows(0)("WeigherPort"))
                   ' The new row holds this computer's name and the defaults WeigherPort 1 and
                   ' BeratDos 16.
                   Assert.Equal(16, config.Rows(0)("BeratDos"))
                   Assert.Equal({"Restart Program for Initialization"}, Messages)
                   Dim ds As New DataSet
                   ds.ReadXml(Path.Combine(WorkDir, "Config.xml"))
                   ' Both passwords in Config.xml are now stored encrypted and decrypt back to
                   ' their plain values.
                   Assert.Equal("ripper", main.Decrypt(ds.Tables(0).Rows(0)("Password"), "YOUR_PASSPHRASE", "YOUR_SALT_VALUE"))
                   Assert.Equal("fghs", main.Decrypt(ds.Tables(0).Rows(0)("FGHSPassword"), "YOUR_PASSPHRASE", "YOUR_SALT_VALUE"))
               End Sub)
    End Sub

    <Fact>
    Public Sub RegisteredStartFillsTheResourcesAndGoesOnWithoutTheScalePort()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("CIGARETTE REJECT", 7, Sub() Query("Ripper", "insert into Ripper_Resource (Deskripsi) values ('RS 2') insert into Ripper_Resource (Deskripsi) values ('RS 1')"))
                   Assert.True(main.Visible)
                   ' The resources were inserted as RS 2 then RS 1 but are listed sorted.
                   Assert.Equal({"RS 1", "RS 2"}, main.txResource.Items.Cast(Of String))
                   Assert.Equal("COM7", main.SerialWeigher.PortName)
                   ' COM7 is built from the 7 given to Start. The port stays closed and the sender
                   ' timer off, yet the start goes on with the reading timer running.
                   Assert.False(main.SerialWeigher.IsOpen)
                   Assert.False(main.tmWeigherSend.Enabled)
                   Assert.True(main.tmWeigher.Enabled)
                   Assert.Equal("0", main.dtSetting.Rows(0)("Ayakan"))
                   Assert.Empty(Messages)
                   ' A password already encrypted by an earlier start is read back, not encrypted again.
                   Dim encrypted As String = File.ReadAllText(Path.Combine(WorkDir, "Config.xml"))
                   main.Dispose()
                   PickMode("SAPON")
                   ' After Dispose, My.Forms hands out a new MainPage, so this is a second start
                   ' on the same Config.xml.
                   QuanoRia.My.MyProject.Forms.MainPage.Show()
                   ' The file is the same byte for byte, so nothing was written back.
                   Assert.Equal(encrypted, File.ReadAllText(Path.Combine(WorkDir, "Config.xml")))
                   Assert.Equal("SAPON", QuanoRia.My.MyProject.Forms.MainPage.btMode.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub UnhandledErrorShowsTheErrorDialog()
        Ui.Run(Sub()
                   NewWorkDir()
                   Dim shown As String = Nothing
                   ' Set up before the handler runs: it records the error text and closes the
                   ' dialog.
                   Answer(Of ErrorMessage)(Sub(f)
                                               shown = f.RichTextBox1.Text
                                               f.Button1.PerformClick()
                                           End Sub)
                   Dim args As New ApplicationServices.UnhandledExceptionEventArgs(False, New InvalidOperationException("Koneksi gagal"))
                   ' The handler My.Application raises for an error nothing caught (the application's exit left out).
                   Dim app As New QuanoRia.My.MyApplication
                   ' The handler is private, so it is found and called by reflection with the
                   ' application as sender.
                   Dim handler As MethodInfo = app.GetType.GetMethod("MyApplication_UnhandledException", BindingFlags.NonPublic Or BindingFlags.Instance)
                   handler.Invoke(app, {app, args})
                   Assert.StartsWith("Koneksi gagal", shown)
                   ' After the dialog the application is set to exit.
                   Assert.True(args.ExitApplication)
                   ' The framework's own "collection was modified" error is passed over silently.
                   args = New ApplicationServices.UnhandledExceptionEventArgs(False, New InvalidOperationException("Collection was modified; enumeration operation may not execute."))
                   handler.Invoke(app, {app, args})
                   Assert.False(args.ExitApplication)
               End Sub)
    End Sub
End Class
