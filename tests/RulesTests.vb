Imports System.IO

''' <summary>Rules the jobs rest on that need no server.</summary>
<Collection("Station")>
Public Class RulesTests
    <Fact>
    Public Sub BreakdownFilterKeepsEmptyFieldsInOrder()
        Ui.Run(Sub()
                   Dim main As New MainPage
                   Assert.Equal({"a", "b", "", "c"}, main.BreakdownFilter("a,b,,c").Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(0)))
                   Assert.Equal(0, main.BreakdownFilter(Nothing).Tables(0).Rows.Count)
                   Assert.Equal({"x", "y"}, main.BreakdownFilter("x" & vbCr & "y", vbCr).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(0)))
                   ' With NoSharp a field holding "#" is left out, and the next field starts after it.
                   Assert.Equal({"a", "c"}, main.BreakdownFilter("a,#b,c", ",", True).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(0)))
                   Assert.Equal({"a", "c"}, New DataGridViewLib().BreakdownFilter("a,#b,c", ",", True).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(0)))
               End Sub)
    End Sub

    <Fact>
    Public Sub PasswordsDecryptBackAndPlainTextIsRefused()
        Ui.Run(Sub()
                   Dim main As New MainPage
                   Dim secret As String = main.Encrypt("rahasia", "YOUR_PASSPHRASE", "YOUR_SALT_VALUE")
                   Assert.NotEqual("rahasia", secret)
                   Assert.Equal("rahasia", main.Decrypt(secret, "YOUR_PASSPHRASE", "YOUR_SALT_VALUE"))
                   ' A plain password in Config.xml does not decrypt, which is how the start knows to encrypt it.
                   Assert.ThrowsAny(Of Exception)(Function() main.Decrypt("ripper", "YOUR_PASSPHRASE", "YOUR_SALT_VALUE"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Code128PicksTheCodeSetAndAddsCheckAndStop()
        Dim f As New EAN128Func
        ' Digits in pairs under code set C: start C, 12, 34, check (105 + 12 + 2*34) Mod 103 = 82, stop.
        Assert.Equal(ChrW(205) & ",B" & ChrW(114) & ChrW(206), f.code128("1234"))
        ' Text under code set B: start B, "A", check (104 + 33) Mod 103 = 34.
        Assert.Equal(ChrW(204) & "AB" & ChrW(206), f.code128("A"))
        ' An odd digit left over switches back to code set B.
        Assert.Equal(ChrW(205) & ",B" & ChrW(200) & "5", f.code128("12345").Substring(0, 5))
        Assert.Equal("", f.code128(""))
    End Sub

    <Fact>
    Public Sub RefreshPageReadsTheLabelLayoutFromConfig()
        Ui.Run(Sub()
                   NewWorkDir()
                   File.WriteAllText("Config.xml", File.ReadAllText("Config.xml").Replace("<LebarPage>400<", "<LebarPage>420<").Replace("<TinggiPage>600<", "<TinggiPage>610<"))
                   Dim main As New MainPage
                   main.RefreshPage()
                   UsePdfPrinter()
                   main.CheckBox1.Checked = True
                   Answer(Of PrintPreviewDialog)(Sub(p) p.Close())
                   main.Print()
                   Assert.Empty(Messages)
                   Assert.Equal(420, main.Print_BarcodeSys.DefaultPageSettings.PaperSize.Width)
                   Assert.Equal(610, main.Print_BarcodeSys.DefaultPageSettings.PaperSize.Height)
                   File.WriteAllText("Config.xml", File.ReadAllText("Config.xml").Replace("<TopPos>10</TopPos>", ""))
                   Assert.Throws(Of ArgumentException)(Sub() main.RefreshPage())
               End Sub)
    End Sub
End Class
