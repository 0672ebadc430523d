''' <summary>
''' Turns a plain TextBox into a lookup combo backed by a SQL query. CreateCombobox must run first:
''' it puts a hidden ListBox on the given form, starts a 100 ms timer and wires the events. Clicking
''' or typing in the text box runs ShowList, which fills the query placeholders, loads the rows into
''' dsLst and places the list below or above the box. Picking an item copies that row's Deskripsi
''' into the box. hidelist runs on Escape, on a form click or when the timer finds neither control
''' focused; it takes the selected row, accepts an exact match with the first row, or clears the
''' text unless CanCustom is set.
''' </summary>
Public Class ComboBoxLib
    Dim tm As Timer
    Public lstMain As ListBox
    Public txMain As TextBox
    Public eform As Form
    Public strSql As String
    Public sql_conn As SqlClient.SqlConnection

    Public diffConn As Boolean = False
    ''' <summary>
    ''' Holds the last query's rows; list item i was added from row i, so the selection handlers use
    ''' SelectedIndex directly as a row index.
    ''' </summary>
    Dim dsLst As New DataSet
    Public ShowListDisable As Boolean = False
    Public CanCustom As Boolean = False
    Private Sub myform_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If lstMain.Visible Then
            hidelist()
        End If
    End Sub
    Public Sub CreateCombobox(ByVal mainform As Form, ByVal textBox As TextBox, ByVal sqlquery As String, ByVal widthLst As Integer)
        txMain = textBox
        strSql = sqlquery
        eform = mainform

        tm = New Timer
        lstMain = New ListBox
        lstMain.Visible = False
        lstMain.Width = widthLst
        ' The list lives on eform, which need not be the text box's parent, hence the coordinate
        ' conversion in ShowList.
        eform.Controls.Add(lstMain)

        Try
            AddHandler eform.MouseClick, AddressOf myform_MouseClick
        Catch ex As Exception


        End Try

        tm.Interval = 100
        tm.Enabled = True
        AddHandler tm.Tick, AddressOf tm_Tick

        AddHandler txMain.MouseClick, AddressOf txMain_MouseClick
        AddHandler txMain.KeyDown, AddressOf txMain_KeyDown
        AddHandler txMain.TextChanged, AddressOf txMain_TextChanged
        AddHandler lstMain.KeyPress, AddressOf lstMain_KeyPress
        AddHandler lstMain.MouseClick, AddressOf lstMain_MouseClick

    End Sub
    Private Sub txMain_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If txMain.ReadOnly Then
            Exit Sub
        End If
        ShowList()
    End Sub
    Sub ShowList()
        If ShowListDisable Then
            Exit Sub
        End If
        ' Placeholders are matched in upper case: #NAME# takes the text of the TextBox called
        ' NAME, and #FILTER# takes this box's own text.
        Dim strShowList As String = strSql
        If txMain.Text = "" Then
            ' With an empty box the whole query is upper-cased and capped, so "select Deskripsi
            ' from T" becomes "SELECT top 50 DESKRIPSI FROM T".
            strShowList = strShowList.ToUpper.Replace("SELECT ", "SELECT top 50 ")
        End If
        Dim formx As Form = txMain.FindForm
        Dim txt As TextBox
        ' Only controls placed directly on the text box's form are scanned; text boxes inside
        ' panels or group boxes are not substituted.
        For Each xkom In formx.Controls
            If TypeOf xkom Is TextBox Then
                txt = xkom
                ' Single quotes are doubled so the value can sit inside a SQL string literal.
                strShowList = strShowList.Replace("#" & txt.Name.ToUpper & "#", txt.Text.Replace("'", "''"))
            End If
        Next
        Dim da As New SqlClient.SqlDataAdapter(Replace(strShowList, "#FILTER#", txMain.Text.Replace("'", "''")), sql_conn)
        dsLst = New DataSet
        Try
            da.Fill(dsLst)
        Catch ex As Exception
            MsgBox(ex.Message)
            lstMain.Hide()
            Exit Sub
        End Try
        lstMain.Items.Clear()
        ' Shows Keterangan when the result has that column, but every selection path writes
        ' Deskripsi back to the box.
        For i As Integer = 1 To dsLst.Tables(0).Rows.Count
            If dsLst.Tables(0).Columns.Contains("Keterangan") Then
                lstMain.Items.Add(dsLst.Tables(0).Rows(i - 1)("Keterangan"))
            Else
                lstMain.Items.Add(dsLst.Tables(0).Rows(i - 1)("Deskripsi"))
            End If
        Next
        ' The list sits on eform, so the text box's place is taken in eform's client coordinates.
        Dim pos As Point = eform.PointToClient(txMain.Parent.PointToScreen(txMain.Location))
        ' Example: the box is at Y 300 and is 20 high, the list is 100 high and the client area is
        ' 400; 420 exceeds 400, so the list opens above the box at 200.
        If pos.Y + txMain.Height + lstMain.Height > eform.ClientSize.Height Then
            lstMain.Top = pos.Y - lstMain.Height
        Else
            lstMain.Top = pos.Y + txMain.Height
        End If
        lstMain.Left = pos.X
        lstMain.BringToFront()
        lstMain.Show()
    End Sub
    Private Sub txMain_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ShowList()
    End Sub


    Private Sub txMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            If lstMain.Visible Then
                hidelist()
            End If
        End If
        If e.KeyCode = Keys.Down Then
            If lstMain.Visible Then
                Try
                    lstMain.SelectedIndex = 0
                Catch ex As Exception

                End Try
                lstMain.Focus()
            End If
        End If
    End Sub
    Private Sub tm_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The empty branch keeps the list open while either control has focus.
        If txMain.Focused Or lstMain.Focused Then
        Else
            If lstMain.Visible Then
                hidelist()
            End If
        End If
    End Sub

    Sub hidelist()
        If lstMain.SelectedIndex = -1 Then
            Dim gotit As Boolean = False
            If dsLst.Tables(0).Rows.Count > 0 Then
                If txMain.Text.ToUpper = dsLst.Tables(0).Rows(0).Item("Deskripsi").ToString.ToUpper Then
                    txMain.Text = dsLst.Tables(0).Rows(0).Item("Deskripsi").ToString
                    gotit = True
                End If
            End If
            If gotit = False Then
                ' With CanCustom the typed text is kept even when nothing matched.
                If CanCustom Then
                Else
                    txMain.Text = ""
                End If
            End If
        Else
            Dim s As String = dsLst.Tables(0).Rows(lstMain.SelectedIndex).Item("Deskripsi")
            txMain.Text = s
        End If
        lstMain.Hide()
    End Sub

    Private Sub lstMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try


            ' Any key pressed in the list commits its current row; with no selection the index is
            ' -1, the row lookup throws and the catch leaves everything as it was.
            Dim s As String = dsLst.Tables(0).Rows(lstMain.SelectedIndex).Item("Deskripsi")
            txMain.Text = s
            lstMain.Items.Clear()
            lstMain.Visible = False
            txMain.Focus()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lstMain_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try


            Dim s As String = dsLst.Tables(0).Rows(lstMain.SelectedIndex).Item("Deskripsi")
            txMain.Text = s
            lstMain.Items.Clear()
            lstMain.Visible = False
            txMain.Focus()
        Catch ex As Exception

        End Try
    End Sub

End Class
