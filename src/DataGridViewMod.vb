''' <summary>
''' Subclasses the grid so that the keyboard drives data entry. Down arrow hands focus to an
''' attached list when the list is showing items. Enter no longer moves down a row; instead it moves
''' right to the next editable visible column, wraps to the next row, or on the last row falls back
''' to any visible column. ProcessCmdKey does the moving, and ProcessDialogKey drops Enter so the
''' base grid cannot add its own move afterwards.
''' </summary>
Public Class DataGridViewMod
    Inherits DataGridView
    Public ScannerMode As Boolean = False
    Public NoMove As Boolean = False
    ''' <summary>
    ''' When True, every command key is reported as handled before any check, so nothing reaches the
    ''' base grid.
    ''' </summary>
    Dim processcmddisable As Boolean = False
    Public IgnoreBlueColumn As Boolean = False
    Public eform As Object
    ''' <summary>
    ''' Optional list that receives focus on Down arrow; may be Nothing.
    ''' </summary>
    Public lstDG As ListBox
    Public dataInput As String = ""
    Public modeatas As Boolean = False
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If processcmddisable Then
            Return True
        End If
        If keyData = Keys.Down Then
            Try
                ' Clearing keyData and WParam stops the base grid from also moving down a row once
                ' focus has gone to the list; any exception here is ignored and the key passes on
                ' unchanged.
                If Not lstDG Is Nothing Then
                    If lstDG.Visible Then
                        If lstDG.Items.Count > 0 Then
                            lstDG.Focus()
                            lstDG.SelectedIndex = 0
                            keyData = Keys.None
                            msg.WParam = 0
                        End If
                    End If
                End If
            Catch ex As Exception
                Exit Try
            End Try
        End If
        If keyData = Keys.Enter Then
            keyData = Keys.None
            msg.WParam = 0
            Dim i As Short
            Dim columnfoundandfilled As Boolean
            columnfoundandfilled = False
            ' The counter is 1-based and columns are indexed i-1, so starting at X+2 checks the
            ' column right of the current one first, e.g. current X=2 in five columns checks
            ' indices 3 and 4.
            For i = Me.CurrentCellAddress.X + 2 To Me.Columns.Count
                'not the readonly column, maybe is a column blocked because blue named column
                If Not Me.Columns(i - 1).ReadOnly And Me.Columns(i - 1).Visible Then
                    Try
                        ' If setting the cell throws, the column still counts as found, so no row
                        ' move follows.
                        Me.CurrentCell = Me.Item(i - 1, Me.CurrentCellAddress.Y)
                    Catch ex As Exception
                        'eccezione od utilizzo errato della griglia
                        Exit Try
                    End Try
                    columnfoundandfilled = True
                    Exit For
                End If
            Next
            Dim rowmoved As Boolean = False
            ' Runs only when nothing editable lies to the right and a next row exists; rowmoved is
            ' set even if no editable column matched, and then the cell stays put.
            If Not columnfoundandfilled And Me.CurrentCellAddress.Y < Me.RowCount - 1 Then
                'next row
                For i = 1 To Me.Columns.Count
                    If Not Me.Columns(i - 1).ReadOnly And Me.Columns(i - 1).Visible Then
                        Me.CurrentCell = Me.Item(i - 1, Me.CurrentCellAddress.Y + 1)
                        Exit For
                    End If
                Next
                rowmoved = True
            End If
            ' Last row with no editable column to the right: read-only but visible columns are
            ' accepted; if none is visible, the cell does not move.
            If Not columnfoundandfilled And Not rowmoved Then
                'nessuna colonna editabile ed ultima riga, sfortuna dobbiamo comunque andare alla prima disponibile.
                For i = Me.CurrentCellAddress.X + 2 To Me.Columns.Count
                    If Me.Columns(i - 1).Visible Then
                        Try
                            Me.CurrentCell = Me.Item(i - 1, Me.CurrentCellAddress.Y)
                        Catch ex As Exception
                            'eccezione od utilizzo errato della griglia
                            Exit Try
                        End Try
                        Exit For
                    End If
                Next
            End If
        End If
        ' keyData may now be Keys.None, so the base class sees no Enter.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        If keyData = Keys.Enter Then
            keyData = Keys.None
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function
End Class
