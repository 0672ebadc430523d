' Scale stand-in for QuanoRia (a device, not rebuilt): answers each poll that MainPage sends with a
' frame holding the weight the tester writes into a file, read again on every poll. The file holds
' the weight, and "D" after it marks the reading as moving (stable otherwise), e.g. "12.5 D".
' Gewinn: STX "A" ETX is answered with STX "GW:" weight "(kg)" ETX, 15 characters before the ETX.
' Mettler: "SI" CR LF is answered with "S S" (stable) or "S D" (moving), the weight and " kg", then
' CR LF. It talks on standard input and output; socat links them to a pseudo-terminal named COM<n>.
' Start: socat PTY,link=COM1,raw,echo=0 EXEC:"mono Scale.exe scale.txt"
Imports System.Globalization
Imports System.IO
Imports System.Text

Module ScaleStandIn
    Sub Main(ByVal args As String())
        Dim weightFile As String = If(args.Length > 0, args(0), "scale.txt")
        Dim input As Stream = Console.OpenStandardInput()
        Dim output As Stream = Console.OpenStandardOutput()
        Dim poll As String = ""
        Dim weight As Decimal = 0
        Dim moving As Boolean = False
        Do
            Dim b As Integer = input.ReadByte()
            If b < 0 Then Exit Do
            poll &= ChrW(b)
            Dim reply As String = Nothing
            If poll.EndsWith(ChrW(2) & "A" & ChrW(3)) OrElse poll.EndsWith("SI" & vbCrLf) Then
                Try
                    Dim parts As String() = File.ReadAllText(weightFile).Split({" "c, vbTab, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                    weight = Decimal.Parse(parts(0), CultureInfo.InvariantCulture)
                    moving = parts.Length > 1 AndAlso parts(1).ToUpperInvariant.StartsWith("D")
                Catch ex As Exception
                    ' A file missing or half written keeps the last reading.
                End Try
                Dim text As String = weight.ToString("0.00", CultureInfo.InvariantCulture)
                If poll.EndsWith("SI" & vbCrLf) Then
                    reply = "S " & If(moving, "D", "S") & " " & text.PadLeft(10) & " kg" & vbCrLf
                Else
                    reply = ChrW(2) & "GW:" & text.PadLeft(7) & "(kg)" & ChrW(3)
                End If
                poll = ""
                Dim bytes As Byte() = Encoding.ASCII.GetBytes(reply)
                output.Write(bytes, 0, bytes.Length)
                output.Flush()
            End If
            If poll.Length > 16 Then poll = poll.Substring(poll.Length - 4)
        Loop
    End Sub
End Module
