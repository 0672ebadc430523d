Imports System.Data.SQLite
Imports System.IO

''' <summary>
''' The scale on COM1 of the working folder: the scale stand-in, or for frames no scale sends, a
''' second pseudo-terminal that the test writes into. Needs the modem-line shim preloaded (tests/run).
''' </summary>
<Collection("Station")>
Public Class WeightTests
    ''' <summary>
    ''' Polls until the gross weight text matches exactly. It returns False on timeout instead of
    ''' failing, so callers choose whether to assert true or false.
    ''' </summary>
    Private Shared Function Shows(ByVal main As MainPage, ByVal weight As String, Optional ByVal timeoutMs As Integer = 10000) As Boolean
        Return Pump(Function() main.txGrossWeight.Text = weight, timeoutMs)
    End Function

    <Fact>
    Public Sub WeightFollowsTheScale()
        Ui.Run(Sub()
                   ' Prepare runs after the working folder exists but before MainPage is created,
                   ' so the COM1 link already exists when the form opens the port.
                   Dim main As MainPage = Start("SAPON", prepare:=Sub() ScaleStandIn("12.5"))
                   Assert.True(main.SerialWeigher.IsOpen, "COM1 did not open: is the modem-line shim preloaded?")
                   ' The reading "12.5" is expected back with two decimals.
                   Assert.True(Shows(main, "12.50"), "weight shown: " & main.txGrossWeight.Text)
                   File.WriteAllText(Path.Combine(WorkDir, "scale.txt"), "7.25")
                   Assert.True(Shows(main, "7.25"), "weight shown: " & main.txGrossWeight.Text)
                   Assert.Contains("(mode: Gewinn)", main.Text)
                   ' With Real Time ticked the date and shift follow the clock moved back seven hours.
                   Dim j As DateTime = DateTime.Now.AddHours(-7)
                   Assert.Equal(j.ToString("dd MMM yyyy"), main.txTanggal.Text)
                   ' Example: at 15:00 the shifted time is 08:00, which is not greater than 8
                   ' hours, so shift "1" is expected. At 15:01 it would be "2".
                   Assert.Equal(If(j.TimeOfDay > TimeSpan.FromHours(16), "3", If(j.TimeOfDay > TimeSpan.FromHours(8), "2", "1")), main.txShift.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub MettlerReadingTurnsPinkWhileMovingAndSkyBlueWhenStable()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("SAPON", prepare:=Sub()
                                                                     ' This empty mettler.xml in the working folder is
                                                                     ' the only change before the title is expected to
                                                                     ' show Mettler mode.
                                                                     File.WriteAllText(Path.Combine(WorkDir, "mettler.xml"), "")
                                                                     ' The trailing " D" is the reading expected to show
                                                                     ' pink. The plain "3.45" later is expected to show
                                                                     ' sky blue.
                                                                     ScaleStandIn("3.40 D")
                                                                 End Sub)
                   Assert.Contains("(mode: Mettler)", main.Text)
                   Assert.True(Shows(main, "3.40"), "weight shown: " & main.txGrossWeight.Text)
                   Assert.Equal(Color.Pink, main.txGrossWeight.BackColor)
                   File.WriteAllText(Path.Combine(WorkDir, "scale.txt"), "3.45")
                   Assert.True(Shows(main, "3.45"), "weight shown: " & main.txGrossWeight.Text)
                   Assert.Equal(Color.SkyBlue, main.txGrossWeight.BackColor)
               End Sub)
    End Sub

    <Fact>
    Public Sub TareIsTakenOffInCfKurasan()
        Ui.Run(Sub()
                   Dim main As MainPage = Start("CF KURASAN", prepare:=Sub()
                                                                          ' Edits the copied SQLite database before the
                                                                          ' program reads it. With CF set to '2', the scale's
                                                                          ' 12.5 is expected to show as 10.50, that is 2 less.
                                                                          Using c As New SQLiteConnection("Data Source=" & Path.Combine(WorkDir, "myDB.s3db"))
                                                                              c.Open()
                                                                              Call New SQLiteCommand("update config set CF='2'", c).ExecuteNonQuery()
                                                                          End Using
                                                                          ScaleStandIn("12.5")
                                                                      End Sub)
                   Assert.True(Shows(main, "10.50"), "weight shown: " & main.txGrossWeight.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub FrameOfTheWrongLengthIsDropped()
        Ui.Run(Sub()
                   Dim device As FileStream = Nothing
                   Dim main As MainPage = Start("SAPON", prepare:=Sub()
                                                                     ' socat joins two pseudo-terminals: the program
                                                                     ' opens COM1 and the test writes into DEV1. The
                                                                     ' helper waits until the DEV1 link appears.
                                                                     Helper("socat", "PTY,link=" & WorkDir & "/COM1,raw,echo=0 PTY,link=" & WorkDir & "/DEV1,raw,echo=0", Path.Combine(WorkDir, "DEV1"))
                                                                     ' Opened in prepare so the writer exists before
                                                                     ' MainPage opens COM1.
                                                                     device = New FileStream(Path.Combine(WorkDir, "DEV1"), FileMode.Open, FileAccess.ReadWrite)
                                                                 End Sub)
                   Dim send = Sub(frame As String)
                                  Dim b As Byte() = Text.Encoding.ASCII.GetBytes(frame)
                                  device.Write(b, 0, b.Length)
                                  device.Flush()
                              End Sub
                   ' Frame layout: STX, "GW:", a value padded to 14 characters up to "(kg)", then
                   ' ETX.
                   send(ChrW(2) & "GW:  12.50(kg)" & ChrW(3))
                   Assert.True(Shows(main, "12.50"), "weight shown: " & main.txGrossWeight.Text)
                   ' This body is 12 characters, two fewer than the other frames. The program is
                   ' expected to drop it.
                   send(ChrW(2) & "GW: 9.50(kg)" & ChrW(3))
                   send(ChrW(2) & "GW:   8.00(kg)" & ChrW(3))
                   Assert.True(Shows(main, "8.00"), "weight shown: " & main.txGrossWeight.Text)
                   ' The dropped value must also not appear during the next half second.
                   Assert.False(Shows(main, "9.50", 500))
                   ' Closes the test's end before Run disposes the forms. socat itself is stopped
                   ' by the next NewWorkDir or by StopAll.
                   device.Dispose()
               End Sub)
    End Sub
End Class
