''' <summary>
''' A dialog that returns a value in Val, with OK set to True when confirmed. Pilih takes the first
''' column of the current grid row, then replaces it with txCustom when that box is not empty. A
''' double-click clears txCustom first, so the clicked row's value is returned.
''' </summary>
Public Class PrinterDesignVariable

    Public Val As String = ""
    Public OK As Boolean = False
    Public pos As Short = 0
    Private Sub btOK_Click(sender As System.Object, e As System.EventArgs) Handles btOK.Click
        Pilih()
    End Sub

    Sub Pilih()


        If DataGridView1.CurrentCellAddress.Y > -1 Then
            Val = DataGridView1.Item(0, DataGridView1.CurrentCellAddress.Y).Value
        End If

        If txCustom.Text <> "" Then
            Val = txCustom.Text

        End If
        OK = True
        Me.Close()
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub DataGridView1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDoubleClick
        txCustom.Text = ""
        Pilih()
    End Sub
End Class
