' The caller sets strsql and Sql_Conn before the form loads. Load runs the query and adds one
' button per row, labelled with its Deskripsi column and tagged with Keterangan when that column
' exists. A click stores the label in Val and the tag in Ket, sets OK and closes the form.
Imports System.Data
Imports System.Data.SqlClient
Public Class Pilih
    Public OK As Boolean = False
    Public Val As String = ""
    Public strsql As String = ""
    Public Sql_Conn As SqlConnection
    Public Ket As String
    Private Sub Pilih_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim da As New SqlDataAdapter(strsql, Sql_Conn)
        Dim dt As New DataTable
        da.Fill(dt)
        Dim i As Int16
        Dim tops, lefts As Int16
        lefts = 10
        tops = 10
        ' The loop counts from 1, so rows are read at i - 1; an empty result adds no buttons.
        For i = 1 To dt.Rows.Count
            Dim bt As New Button
            Me.Controls.Add(bt)
            bt.Text = dt.Rows(i - 1).Item("Deskripsi").ToString
            If dt.Columns.Contains("Keterangan") Then
                bt.Tag = dt.Rows(i - 1).Item("Keterangan").ToString
            End If
            bt.Width = 100
            bt.Height = 50
            bt.Left = lefts
            bt.Top = tops
            AddHandler bt.Click, AddressOf bt_Click
            bt.Show()
            lefts = bt.Right + 5
            ' Wraps when the next 100-wide button would pass the form width: with Width 330, lefts
            ' goes 10, 115, 220, then 325, and 325+105 > 330 resets to 10 with tops 65.
            If lefts + bt.Width + 5 > Me.Width Then
                lefts = 10
                tops = bt.Bottom + 5
            End If

        Next
    End Sub
    Private Sub bt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim bt As Button
        bt = CType(sender, Button)
        Val = bt.Text
        Try
            Ket = CStr(bt.Tag)
        Catch ex As Exception

        End Try

        OK = True
        Me.Close()
    End Sub
End Class
