''' <summary>
''' Turns 12 digits into an EAN-13 character string. The check digit is computed and appended, and
''' the first digit is kept as is. The second digit maps from 'A', and digits 3 to 7 map from 'A' or
''' 'K' following the EAN-13 parity pattern chosen by the first digit. After a '*' separator the
''' last six digits map from 'a', and a '+' ends the string. Any other input returns an empty
''' string.
''' </summary>
Public Class EAN13Func
    Public Function ean13(ByVal chaine As String) As String
        Dim chaine2 As String

        Dim i As Object
        Dim somme As Decimal
        ean13 = ""

        '## Ne traite que les chaînes de 12 caractéres numériques sans espaces
        If Len(chaine) <> 12 Then Exit Function
        ' The loop leaves i at 13 only when all twelve characters are digits; a non-digit resets
        ' it to 0.
        For i = 1 To 12
            If Asc(Mid(chaine, i, 1)) < 48 Or Asc(Mid(chaine, i, 1)) > 57 Then
                i = 0
                Exit For
            End If
        Next

        '## Calcul de la clé de contrôle
        If i = 13 Then

            ' Even positions are summed and tripled, then odd positions are added, and the check
            ' digit is (10 - sum mod 10) mod 10, e.g. "400638133393" gives 69 + 20 = 89 and check
            ' digit 1.
            For i = 2 To 12 Step 2
                somme = somme + Val(Mid(chaine, i, 1))
            Next

            somme = somme * 3

            For i = 1 To 11 Step 2
                somme = somme + Val(Mid(chaine, i, 1))
            Next

            chaine = chaine & ((10 - (somme Mod 10)) Mod 10)

            chaine2 = Left(chaine, 1) & Chr(65 + Val(Mid(chaine, 2, 1)))

            ' For each of positions 3 to 7, the first digit selects offset 65 or 75; with first
            ' digit 0 all five use 65.
            For i = 3 To 7
                Select Case i
                    Case 3
                        Select Case Val(Left(chaine, 1))
                            Case 0 To 3
                                chaine2 = chaine2 & Chr(65 + Val(Mid(chaine, i, 1)))
                            Case Else
                                chaine2 = chaine2 & Chr(75 + Val(Mid(chaine, i, 1)))
                        End Select
                    Case 4
                        Select Case Val(Left(chaine, 1))
                            Case 0, 4, 7, 8
                                chaine2 = chaine2 & Chr(65 + Val(Mid(chaine, i, 1)))
                            Case Else
                                chaine2 = chaine2 & Chr(75 + Val(Mid(chaine, i, 1)))
                        End Select
                    Case 5
                        Select Case Val(Left(chaine, 1))
                            Case 0, 1, 4, 5, 9
                                chaine2 = chaine2 & Chr(65 + Val(Mid(chaine, i, 1)))
                            Case Else
                                chaine2 = chaine2 & Chr(75 + Val(Mid(chaine, i, 1)))
                        End Select
                    Case 6
                        Select Case Val(Left(chaine, 1))
                            Case 0, 2, 5, 6, 7
                                chaine2 = chaine2 & Chr(65 + Val(Mid(chaine, i, 1)))
                            Case Else
                                chaine2 = chaine2 & Chr(75 + Val(Mid(chaine, i, 1)))
                        End Select
                    Case 7
                        Select Case Val(Left(chaine, 1))
                            Case 0, 3, 6, 8, 9
                                chaine2 = chaine2 & Chr(65 + Val(Mid(chaine, i, 1)))
                            Case Else
                                chaine2 = chaine2 & Chr(75 + Val(Mid(chaine, i, 1)))
                        End Select
                End Select
            Next

            chaine2 = chaine2 & "*"

            ' Positions 8 to 13 include the appended check digit.
            For i = 8 To 13
                chaine2 = chaine2 & Chr(97 + Val(Mid(chaine, i, 1)))
            Next

            chaine2 = chaine2 & "+"

            ean13 = chaine2

        End If
    End Function
End Class
