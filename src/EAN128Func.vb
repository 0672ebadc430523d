''' <summary>
''' Turns a printable-ASCII string into a Code 128 character string with start, check and stop
''' characters. code128 starts in set C when enough leading digits exist, otherwise in set B, and
''' switches between them as it walks the input. At each step it asks testnum whether a run of
''' digits follows. In set C each digit pair becomes one character, and in set B each character is
''' copied as is. A modulo-103 check character and a stop character close the result.
''' </summary>
Public Class EAN128Func
    ''' <summary>
    ''' mini arrives as a count and is decremented into an offset; the loop checks positions i+mini
    ''' down to i and ends with mini=-1 only if all are digits, e.g. mini=4, chain "12345", i=1
    ''' checks 4,3,2,1 and leaves -1; if the run passes the end of chain, mini stays non-negative.
    ''' </summary>
    Public Sub testnum(ByRef mini, ByRef chain, ByRef i)
        mini = mini - 1
        If i + mini <= Len(chain) Then
            Do While mini >= 0
                If Asc(Mid(chain, i + mini, 1)) < 48 Or Asc(Mid(chain, i + mini, 1)) > 57 Then Exit Do
                mini = mini - 1
            Loop
        End If
    End Sub
    Public Function code128(ByVal input As String) As String
        Dim Result1 As String 'use this to return the result of the function
        Dim BC As String 'String to analyse
        Dim TEMPBC As String 'Barcode
        Dim WEIGHT As Decimal 'to calculate the checksum
        Dim I As Short
        Dim UCCEAN128 As Boolean
        Dim TYPECODE As Object
        Dim CURRENTCODE As Object
        Result1 = ""
        BC = input
        'Test if BC only contain ASCII character
        If Len(BC) > 0 Then
            For I = 1 To Len(BC)
                If Asc(Mid(BC, I, 1)) < 32 Or Asc(Mid(BC, I, 1)) > 126 Then
                    I = 0
                    Exit For
                End If
            Next
            TEMPBC = ""
            UCCEAN128 = True
            If I > 0 Then
                I = 1
                Do Until I > Len(BC)
                    If UCCEAN128 Then 'true for code 128 UCC
                        'determining the lenght of the list
                        'start code
                        TYPECODE = IIf(I = 1 Or I + 3 = Len(BC), 4, 6)
                        testnum(TYPECODE, BC, I) 'procedure
                        If TYPECODE < 0 Then
                            If I = 1 Then
                                TEMPBC = Chr(205) 'START CODE C
                            Else
                                TEMPBC = TEMPBC + Chr(199) 'code c
                            End If
                            UCCEAN128 = False
                        Else
                            If I = 1 Then TEMPBC = Chr(204) 'START CODE B
                        End If
                    End If
                    If Not UCCEAN128 Then
                        TYPECODE = 2
                        testnum(TYPECODE, BC, I)
                        If TYPECODE < 0 Then
                            ' Two digits become one character: values below 95 are shifted by 32,
                            ' others by 100, e.g. "12" gives 44 and "99" gives 199.
                            CURRENTCODE = Val(Mid(BC, I, 2))
                            CURRENTCODE = IIf(CURRENTCODE < 95, CURRENTCODE + 32, CURRENTCODE + 100)
                            TEMPBC = TEMPBC + Chr(CURRENTCODE)
                            I = I + 2
                        Else
                            ' Fewer than two digits left, so a switch back to set B is emitted and
                            ' the next character is copied.
                            TEMPBC = TEMPBC + Chr(200)  '128b
                            UCCEAN128 = True
                        End If
                    End If
                    If UCCEAN128 Then
                        TEMPBC = TEMPBC + Mid(BC, I, 1)
                        I = I + 1
                    End If
                Loop
                'calculation of the control character
                For I = 1 To Len(TEMPBC)
                    CURRENTCODE = Asc(Mid(TEMPBC, I, 1))
                    CURRENTCODE = IIf(CURRENTCODE < 127, CURRENTCODE - 32, CURRENTCODE - 100)
                    'start code
                    If I = 1 Then WEIGHT = CURRENTCODE
                    WEIGHT = (WEIGHT + ((I - 1) * CURRENTCODE)) Mod 103
                Next
                WEIGHT = IIf(WEIGHT < 95, WEIGHT + 32, WEIGHT + 100)
                Result1 = TEMPBC & Chr(WEIGHT) & Chr(206) 'stop code
            End If
        Else
            'No data to convert in Code 128
        End If
        ' Empty input or any invalid character yields an empty string.
        code128 = Result1
    End Function
End Class
