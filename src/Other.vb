''' <summary>
''' Checks three input fields and, only when all pass (FA code at least 11 characters, the other two
''' non-empty), copies them into MainPage's matching fields, sets its PO number to "-" and closes
''' this form.
''' </summary>
Public Class Other

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If txFACode.TextLength < 11 Then
            MsgBox("FA Code Not Completed (Must be 11 Character)")
            Exit Sub
        End If

        If txCigaretteCode.Text = "" Then
            MsgBox("Cigarette Code Kosong")
            Exit Sub
        End If

        If txProdDesc.Text = "" Then
            MsgBox("Deskripsi Kosong")
            Exit Sub
        End If
        ' PO number is fixed to "-" whenever details come from this form.
        MainPage.txCigaretteCode.Text = txCigaretteCode.Text
        MainPage.txFACode.Text = txFACode.Text
        MainPage.txProdDesc.Text = txProdDesc.Text
        MainPage.txPONumber.Text = "-"
        Me.Close()

    End Sub

End Class
