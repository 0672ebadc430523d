''' <summary>
''' Password gate form: a click on Button1 or Enter in the password box compares the text with the
''' stored setting, ignoring case. A match sets OK and closes the form. A mismatch shows a message
''' and keeps the form open.
''' </summary>
Public Class Password
    ''' <summary>
    ''' Only a matching password sets this, so closing the form any other way leaves it False.
    ''' </summary>
    Public OK As Boolean = False
    ''' <summary>
    ''' The settings password, from the application setting Password in QuanoRia.exe.config.
    ''' </summary>
    Public defpassword As String = My.Settings.Password
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Both sides are lowercased, so "Secret" and "SECRET" both match "secret".
        If txPassword.Text.ToLower = defpassword.ToLower Then
            OK = True
            Me.Close()
        Else
            MsgBox("Password Invalid")
        End If
    End Sub

    Private Sub txPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txPassword.TextChanged

    End Sub

    Private Sub txPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txPassword.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            ' Marking the Enter key handled stops the text box from processing it after the check.
            e.Handled = True
            If txPassword.Text.ToLower = defpassword.ToLower Then
                OK = True
                Me.Close()
            Else
                MsgBox("Password Invalid")
            End If
        End If
    End Sub
End Class
