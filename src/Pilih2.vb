Imports System.Data.SqlClient
''' <summary>
''' A picking dialog over a grid: the user picks a row, and the caller reads OK and Pos after the
''' form closes. When the caller has set strsql, pressing Enter in TextBox1 reruns that query with
''' the typed text. Otherwise Enter searches the current column from the row below the selection,
''' offering to wrap to the top. A one-shot timer colours rows whose Urutan column is "1". Button1
''' bypasses the grid, either writing a typed code into MainPage.txCigaretteCode or opening the
''' Other form.
''' </summary>
Public Class Pilih2

    Public OK As Boolean = False
    Public Pos As Short = -1
    Public cf As Boolean = False
    Private Sub btPilih_Click(sender As System.Object, e As System.EventArgs) Handles btPilih.Click
        Pilih()
    End Sub

    Public Sub Pilih()
        ' Pos is the row of the current cell, or -1 when there is none; in that case the form
        ' stays open and OK stays False.
        Pos = DataGridView1.CurrentCellAddress.Y
        If Pos = -1 Then
            Exit Sub
        End If

        OK = True
        Me.Close()
        Exit Sub
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

      
    End Sub

    Private Sub DataGridView1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDoubleClick
        Pilih()
    End Sub

    Private Sub tmStart_Tick(sender As System.Object, e As System.EventArgs) Handles tmStart.Tick
        ' The timer is switched off first so the highlighting runs once, after the grid has been
        ' filled.
        tmStart.Enabled = False

        Dim ct As Short = 1
        Dim jum As Short = DataGridView1.RowCount

        ' The loop counts from 1 and indexes ct - 1, so with 3 rows it visits rows 0, 1 and 2.
        For ct = 1 To jum
            If DataGridView1.Rows(ct - 1).Cells("Urutan").Value.ToString = "1" Then
                DataGridView1.Rows(ct - 1).DefaultCellStyle.BackColor = Color.SkyBlue
            End If
        Next


    End Sub

    
    Public strsql As String = ""
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' An empty or cancelled InputBox returns "", which leaves the form open.
        If cf Then
            Dim code As String = InputBox("Masukkan CF")
            If code = "" Then Exit Sub
            MainPage.txCigaretteCode.Text = code

            Me.Close()
        Else
            ' A one-column grid takes free text; otherwise the Other form is shown modally, and
            ' this form closes after it returns.
            If DataGridView1.ColumnCount = 1 Then
                Dim code As String = InputBox("Masukkan Other")
                If code = "" Then Exit Sub
                MainPage.txCigaretteCode.Text = code

                Me.Close()
            Else
                Dim form As New Other()
                form.ShowDialog()
                Me.Close()
            End If
        End If
    End Sub

    Sub Find(ByVal DG As DataGridView)
        With DG
            Dim ct As Integer
            ct = .CurrentCellAddress.Y
            ' The search starts at the row after the current one; a later pass restarts at row 0.
            ct = ct + 1


            Dim ctc As Short
            Dim ctr As Short


            While True
                ctc = .CurrentCellAddress.X
                Dim Found As Boolean = False
                For ctr = ct To .RowCount - 1
                    If .Item(ctc, ctr).Value.ToString.ToLower().Contains(TextBox1.Text.ToLower()) Then
                        .CurrentCell = .Item(ctc, ctr)
                        .FirstDisplayedScrollingRowIndex = ctr
                        Found = True
                        Exit For
                    End If
                Next
                If Found Then
                    Exit While
                End If
                ' If no match is found by the last row, the user may restart from the top; a
                ' second miss asks again.
                If MsgBox("Sudah mencapai akhir tabel, apakah ingin mengulang dari awal?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    Exit While

                End If
                ct = 0
            End While

        End With

    End Sub
    Private Sub Pilih2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' strsql is set by the caller before showing the form, and a non-empty value switches
        ' Enter from searching to querying.
        If strsql <> "" Then
            Label1.Text = "Filter"

        End If
    End Sub
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            If strsql <> "" Then
                ' #FILTER# is replaced by the typed text with single quotes doubled, so O'Neil
                ' becomes O''Neil.
                Dim adp As New SqlDataAdapter(strsql.Replace("#FILTER#", TextBox1.Text.Replace("'", "''")), MainPage.sql_conn)
                Dim dt As New DataTable
                adp.Fill(dt)
                DataGridView1.DataSource = dt
            Else
                If e.KeyChar = Chr(Keys.Enter) Then
                    Find(DataGridView1)
                End If
            End If
        End If


    End Sub
End Class
