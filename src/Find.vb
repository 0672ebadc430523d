''' <summary>
''' Searches the grid's current column for the typed text, ignoring case, and moves the current cell
''' to the next matching row below it, scrolling that row into view. The button or Enter starts a
''' search from the row after the current cell. At the end a Yes/No prompt offers to wrap to row 0.
''' Escape closes the form. DG must be assigned before any search runs.
''' </summary>
Public Class Find
  Public DG As DataGridView

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    FindNext()
  End Sub
  Sub FindNext()
    Dim pos As Integer
    Dim i, j As Short
    Dim b As Boolean
    With DG
      pos = .CurrentCellAddress.Y
      ' With the current cell on row 4, scanning begins at row 5.
      pos = pos + 1
      Do
        j = .CurrentCellAddress.X
        b = False
        ' The loop stops at RowCount - 2, so the last row is never scanned; with 10 rows, it
        ' checks rows pos through 8.
        For i = pos To .RowCount - 2 Step 1
          If .Item(j, i).Value.ToString.ToLower.Contains(TextBox1.Text.ToLower) = True Then
            .CurrentCell = .Item(j, i)
            .FirstDisplayedScrollingRowIndex = i
            b = True
            Exit For
          End If
        Next
        If b = True Then
          Exit Do
        Else
          ' Yes rescans from row 0. If nothing matches anywhere, this prompt comes back after
          ' every pass until No is chosen.
          If MsgBox("Sudah mencapai akhir tabel, apakah ingin mengulang dari awal?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            pos = 0
          Else
            Exit Do
          End If
        End If
      Loop
    End With

  End Sub

  Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
    ' Enter runs the same search as the button.
    If e.KeyChar = Chr(Keys.Enter) Then
      FindNext()
    End If
  End Sub

  Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

  End Sub

  Private Sub Find_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyData = Keys.Escape Then
      Me.Close()
    End If

  End Sub

  Private Sub Find_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

  End Sub

  Private Sub Find_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

  End Sub
End Class
