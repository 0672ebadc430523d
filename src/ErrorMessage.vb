''' <summary>
''' A message dialog whose button sets OK to True before closing, so a caller can read OK
''' afterwards; resizing keeps RichTextBox1 40 pixels narrower than the form.
''' </summary>
Public Class ErrorMessage
    Public OK As Boolean = False
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OK = True
        Me.Close()
    End Sub

    Private Sub ErrorMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ErrorMessage_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        RichTextBox1.Width = Me.Width - 40
    End Sub
End Class
