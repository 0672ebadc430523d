Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Builds the error text from the exception message plus only those stack-trace lines
        ''' containing "line", splitting the trace on carriage returns through
        ''' MainPage.BreakdownFilter.
        ''' </summary>
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Dim stackText As String = e.Exception.StackTrace
            Dim lines As DataSet = My.Forms.MainPage.BreakdownFilter(stackText, vbCr, False)
            Dim i As Short
            Dim msg As String = e.Exception.Message & vbCrLf & vbCrLf
            Dim errForm As ErrorMessage
            For i = 1 To lines.Tables(0).Rows.Count
                If LCase(lines.Tables(0).Rows(i - 1)(0).ToString).Contains("line") Then
                    msg = msg + lines.Tables(0).Rows(i - 1)(0)
                End If
            Next
            ' This collection-modified error is ignored, so no dialog appears and the application
            ' keeps running.
            If msg.Contains("Collection was modified; enumeration operation may not execute") Then
                Exit Sub
            End If
            errForm = New ErrorMessage
            errForm.RichTextBox1.ReadOnly = True
            ' A fixed text is removed from the message before it is shown.
            errForm.RichTextBox1.Text = msg.Replace("Jordan Blake", "")
            errForm.ShowDialog()
            ' Set after the modal dialog closes, so the application ends once the user dismisses
            ' it.
            e.ExitApplication = True
        End Sub
    End Class
End Namespace
