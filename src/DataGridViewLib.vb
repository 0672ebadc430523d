''' <summary>
''' Wraps a caller's panel in an editable grid bound to a DataTable. Read-only text boxes above it
''' act as multi-level headers, text boxes below it show column totals, and a pop-up list box offers
''' choices from SQL lookups. Callers register options through the Insert methods first, then call
''' CreateDatagrid, then SetHeader; ResetHeader replays SetHeader with the stored arguments. Grid
''' events feed ShowList, hideLst, CekDouble and the total summing, and all of them share the dg,
''' lstDG, dsLst and currentX/currentY fields. A 10 ms timer watches the current cell and focus so
''' the list closes when the user leaves it.
''' </summary>
Public Class DataGridViewLib
    ''' <summary>
    ''' Replaced by a new grid in CreateDatagrid. Most handlers act on this field, while some shadow
    ''' it with a local taken from sender.
    ''' </summary>
    Dim dg As New DataGridViewMod
    ''' <summary>
    ''' Cell address seen on the previous timer tick, compared on the next tick to detect that the
    ''' user moved to another cell.
    ''' </summary>
    Dim oldPosX, oldPosY As Int16
    Public CanCustom As Boolean = False
    ''' <summary>
    ''' Started by CreateDatagrid with a 10 ms interval; each tick runs tm_Tick.
    ''' </summary>
    Dim tm As New Timer
    Public DisableDeleteDG As Boolean = False
    Public JobMode As Boolean = False
    ''' <summary>
    ''' Row indices stored as text, filled from index 1 by InsertNumericRow; the scan in
    ''' txtNumeric_KeyPress stops at the first empty entry.
    ''' </summary>
    Public NumericRow(100) As String
    Dim gridPanel As Panel
    Dim MainPanel As Panel
    ''' <summary>
    ''' Column names whose values are summed into the totals row, filled from index 1 by
    ''' InsertSubTotal.
    ''' </summary>
    Dim AdaSubTotal(100) As String
    Public subtotalcnt As Int16 = 1
    Dim HScrollDG As HScrollBar
    Dim subtotalfont As New Font("Arial", 8, FontStyle.Bold)
    Dim titlefont As New Font("Arial", 8, FontStyle.Regular)
    Dim scrollEnable As Boolean = True
    ''' <summary>
    ''' Guard for dg_CellValueChanged, cleared while that handler writes cells itself so its own
    ''' writes do not run it again.
    ''' </summary>
    Dim cellchangeenable As Boolean = True
    Public ColumnTotal() As String
    Public panelTotal As Panel
    Public panelTotalFreeze As Panel
    Dim totalwidth As Int16 = 0
    Public rowheightcnt As Int16 = 1
    ''' <summary>
    ''' Height of each header text level, filled from index 1 by InsertRowHeight; level n of a split
    ''' header name uses entry n.
    ''' </summary>
    Dim rowheight(100) As Int16
    Dim querycnt As Int16 = 1
    ''' <summary>
    ''' Gates dg_ColumnWidthChanged. CreateDatagrid clears it and the first timer tick sets it, so
    ''' width changes made during setup do not rebuild the headers.
    ''' </summary>
    Public enableSet As Boolean = False
    Dim startSet As Boolean = True
    Dim uniqueCnt As Int16 = 1
    ''' <summary>
    ''' Columns registered by InsertUnique, filled from index 1; CekDouble stops at the first empty
    ''' entry.
    ''' </summary>
    Dim uniqueKolom(1000) As String
    Dim numericcnt As Int16 = 1
    ''' <summary>
    ''' These fields hold the arguments of the last SetHeader call so that ResetHeader can repeat
    ''' it; before that call they are zero or False.
    ''' </summary>
    Dim colwidthS, startxS, startyS, defaultRowS As Int16
    Dim kolomRataS As Boolean
    Dim persenRataS As Int16
    Dim autoSetWidthS As Boolean
    Dim dgS As DataGridView
    ''' <summary>
    ''' When True, SetHeader shows the grid's own column headers with line breaks for underscores,
    ''' and CreateHead is not used.
    ''' </summary>
    Public StandardHeader As Boolean = False
    ''' <summary>
    ''' Formats a number held as text with thousands commas, with cents when withComma is set, and
    ''' puts negatives in parentheses. For example, "-1234.5" with withComma True gives cents "5",
    ''' integer part "-1234" and grouping "-1,234"; cents are padded to "50", giving "-1,234.50" and
    ''' then "(1,234.50)".
    ''' </summary>
    Function add_comma(ByVal input As String, ByVal withComma As Boolean) As String
        Try
            ' Used only as a numeric test: text that Int cannot convert lands in the Catch and is
            ' returned unchanged.
            Int(input)
        Catch ex As Exception
            Return input
        End Try
        If (input Mod 0.01 > 0.005) Then
        End If
        input = Trim(input)
        Dim hasil As String = ""
        Dim i As Integer
        Dim in_point As Integer = 0
        ' Scans from the right for the last "."; in_point is its 1-based distance from the end,
        ' and stays 0 when there is no point.
        For i = 1 To input.Length
            If Mid(input, input.Length - i + 1, 1) = "." Then
                in_point = i
                Exit For
            End If
        Next
        Dim cent As String = ""
        If in_point > 0 Then
            ' Takes the digits after the point; the next step keeps only the first two, cutting
            ' off without rounding, so "1.239" gives "23".
            cent = Mid(input, input.Length - in_point + 2, in_point - 1)
            cent = Mid(cent, 1, 2)
            ' Drops the point and the cents, leaving only the integer part with its sign.
            input = Mid(input, 1, input.Length - in_point)
        End If
        For i = 1 To input.Length
            ' Walks the integer part right to left and puts a comma before every fourth, seventh
            ' and later digit from the right. The "-" test keeps "-123" from becoming "-,123".
            If (i - 1) Mod 3 = 0 And i <> 1 And Mid(input, input.Length - i + 1, 1) <> "-" Then hasil = "," & hasil
            hasil = Mid(input, input.Length - i + 1, 1) & hasil
        Next
        If hasil <> "" Then
        End If
        ' Missing cents become "00" and a single cent digit is padded on the right, so ".5" reads
        ' as 50 cents. Cents are appended only when withComma is True.
        If cent = "" Then cent = "00"
        If cent.Length = 1 Then cent = cent & "0"
        If cent <> "" And withComma Then hasil = hasil & "." & cent
        ' The sign test looks at the integer part after trimming. Replace turns the leading "-"
        ' into "(" and the closing bracket is appended.
        If Mid(input, 1, 1) = "-" Then
            hasil = Replace(hasil, "-", "(") & ")"
        End If

        Return hasil
    End Function

    ''' <summary>
    ''' Looks through the direct Controls of eform for a TextBox whose text, Tag text and right edge
    ''' all match, and returns it through outtx. CreateHead uses this to find a heading that the
    ''' column to the left already drew, so that it can widen it.
    ''' </summary>
    Private Function FindText(ByVal eform As Object, ByVal Name As String, ByVal posX As Int16, ByRef outtx As TextBox, ByVal tag As String) As Boolean
        Dim found As Boolean = False

        For Each ctrl As Object In eform.Controls
            If TypeOf ctrl Is TextBox Then
                Dim tx As TextBox = CType(ctrl, TextBox)
                If tx.Text = Name And tx.Tag.ToString = tag And tx.Right = posX Then
                    outtx = tx : found = True : Exit For
                End If
            End If
        Next
        Return found
    End Function
    ''' <summary>
    ''' Classifies input by comparing it with character ranges: "kecil" for a–z, "besar" for A–Z,
    ''' "angka" for 0–9, and an empty string otherwise. InsertSpace always passes one character.
    ''' </summary>
    Public Function TipeString(ByVal input As String) As String
        Dim huruf As String = ""
        If input >= "a" And input <= "z" Then huruf = "kecil"
        If input >= "A" And input <= "Z" Then huruf = "besar"
        If input >= "0" And input <= "9" Then huruf = "angka"
        Return huruf
    End Function
    ''' <summary>
    ''' Adds a space where a digit meets a character of another class, and where a lowercase letter
    ''' is followed by an uppercase one. For example, "TotalQty2" becomes "Total Qty 2": "l" then
    ''' "Q" adds a space, and "y" then "2" adds another.
    ''' </summary>
    Public Function InsertSpace(ByVal input As String) As String
        Dim huruf As String = ""
        For i As Int16 = 1 To input.Length
            If i > 1 Then
                If TipeString(input.Substring(i - 2, 1)) <> TipeString(input.Substring(i - 1, 1)) And (TipeString(input.Substring(i - 1, 1)) = "angka" Or TipeString(input.Substring(i - 2, 1)) = "angka") Then huruf += " "
                If TipeString(input.Substring(i - 2, 1)) = "kecil" And TipeString(input.Substring(i - 1, 1)) = "besar" Then huruf += " "
            End If
            huruf += input.Substring(i - 1, 1)
        Next
        Return huruf
    End Function
    ''' <summary>
    ''' Draws the header text boxes for one column by splitting Name on "_" into levels stacked from
    ''' posY down. Before a level is added, FindText looks for a box with the same text and parent
    ''' tag that ends at posX. If one exists, it is widened over this column, so shared group
    ''' headings merge. For example, "Qty_In" at 0 and "Qty_Out" at 80, each 80 wide, give one "Qty"
    ''' box 160 wide with separate "In" and "Out" boxes under it.
    ''' </summary>
    Private Sub CreateHead(ByVal panel As Object, ByVal posX As Int16, ByVal posY As Int16, ByVal colWidth As Int16, ByVal rowHeight() As Int16, ByVal MaxRow As Int16, ByVal Name As String)
        Dim DS As DataSet = BreakdownFilter(Name, "_")
        For x As Int32 = 1 To DS.Tables(0).Rows.Count
            Dim TagX As String = ""
            ' TagX is the text of the level above, so equal sub-headings under different parents
            ' stay separate boxes.
            If x > 1 Then
                TagX = InsertSpace(DS.Tables(0).Rows(x - 2).Item(0).ToString)
            Else
            End If
            Dim hd As String = InsertSpace(DS.Tables(0).Rows(x - 1).Item(0).ToString)
            Dim txH As New TextBox
            If FindText(panel, hd, posX, txH, TagX) Then
                With txH
                    If .Right = posX Then
                        ' Stretches the existing box from its left edge to this column's right
                        ' edge, and moves posY below it so the next level starts underneath.
                        .Width = posX + colWidth - .Left
                        posY = .Bottom
                    End If
                End With
            Else
                Dim rowheightA As Int16 = rowHeight(x)
                ' The last level of a shorter name also takes the heights of the remaining levels
                ' up to MaxRow, so every column's header ends at the same bottom. With MaxRow 3,
                ' "Total" gets rowHeight(1)+rowHeight(2)+rowHeight(3).
                If x = DS.Tables(0).Rows.Count Then
                    For y As Int16 = x + 1 To MaxRow
                        rowheightA += rowHeight(y)
                    Next
                End If
                Dim ctrl As New TextBox
                With panel.Controls
                    .Add(ctrl)
                End With
                With ctrl
                    .Top = posY
                    .Multiline = True
                    .Height = rowheightA
                    .TextAlign = HorizontalAlignment.Center
                    .ReadOnly = True
                    .Left = posX
                    .Width = colWidth
                    .Text = hd
                    .Tag = TagX
                    .Show() : .BringToFront()
                    posY = .Bottom
                End With
            End If
        Next
    End Sub
    ''' <summary>
    ''' Splits input on SeparatedChar into a one-column table "Data", one row per piece, keeping
    ''' empty pieces, so "a,,b" gives "a", "" and "b". The loop runs to Length+1 so the piece after
    ''' the last separator is added too. An empty string gives one empty row, and Nothing gives no
    ''' rows. With NoSharp, pieces containing "#" are skipped. Each position is compared as a single
    ''' character, so a longer separator never matches.
    ''' </summary>
    Public Function BreakdownFilter(ByVal input As String, Optional ByVal SeparatedChar As String = ",", Optional ByVal NoSharp As Boolean = False) As DataSet
        Dim DS As New DataSet
        DS.Tables.Add() : DS.Tables(0).Columns.Add("Data")
        If input IsNot Nothing Then
            Dim xx As Int16 = 1
            For i As Int16 = 1 To input.Length + 1
                If i = input.Length + 1 Or Mid(input, i, 1) = SeparatedChar Then
                    If NoSharp And Mid(input, xx, i - xx).Contains("#") Then
                        xx = i + 1
                    Else
                        Dim DR As DataRow = DS.Tables(0).NewRow
                        DR(0) = Mid(input, xx, i - xx)
                        DS.Tables(0).Rows.Add(DR) : xx = i + 1
                    End If
                End If
            Next
        End If
        Return DS
    End Function
    ''' <summary>
    ''' Pads on the left with "0" until the length reaches Count, so AddZero("7", 3) gives "007";
    ''' longer input is returned unchanged.
    ''' </summary>
    Public Function AddZero(ByVal Input As String, ByVal Count As Int16) As String
        Dim Res As String = Input
        Do While Res.Length < Count
            Res = "0" & Res
        Loop
        Return Res
    End Function
    ''' <summary>
    ''' Pop-up list of lookup results. CreateDatagrid replaces it with the ListBox that it adds to
    ''' the panel and hands to the grid.
    ''' </summary>
    Dim lstDG As New ListBox
    ''' <summary>
    ''' Cell that the list was opened for, set by ShowList. hideLst and the scroll handler write to
    ''' this cell even after the current cell has moved.
    ''' </summary>
    Dim currentX, currentY As Int16
    ''' <summary>
    ''' Lookup registrations from InsertQuery; one index ties together the custom flag, query,
    ''' column key and list size.
    ''' </summary>
    Public strCustom(100) As Boolean
    Public strSQL(100), strColumn(100) As String
    Public strHeight(100), strWidth(100) As Int16
    ''' <summary>
    ''' Result of the last ShowList query. List items are added in row order, so a list index is
    ''' also a row index here.
    ''' </summary>
    Dim dsLst As New DataSet
    ''' <summary>
    ''' Set when the editing control accepts a key press. It is cleared by Escape, and by the timer
    ''' while the list is hidden; hideLst only settles typed text when it is set.
    ''' </summary>
    Dim GantiNumeric As Boolean = False
    ''' <summary>
    ''' Text seen by the last TextChanged, so a lookup runs only when the text actually changes.
    ''' </summary>
    Dim oldnum As String = ""
    ''' <summary>
    ''' Closes the list and settles the cell it was opened for. With a selection, it writes that
    ''' row's Deskripsi. Without one, after typing, it keeps a case-insensitive match with the first
    ''' result and uses that result's casing. Otherwise it clears the cell for lookups that are not
    ''' custom (Tag 0), while custom lookups keep the typed text.
    ''' </summary>
    Public Sub hideLst()
        If lstDG.SelectedIndex = -1 Then
            If GantiNumeric Then
                Dim barulagi As Int16 = CType(lstDG.Tag, Int16)
                Dim ada1 As Boolean = False
                If dsLst.Tables(0).Rows.Count > 0 Then
                    If dsLst.Tables(0).Rows(0).Item("Deskripsi").ToString.ToUpper = dg.Item(currentX, currentY).Value.ToString.ToUpper Then
                        ada1 = True
                        dg.Item(currentX, currentY).Value = dsLst.Tables(0).Rows(0).Item("Deskripsi")
                    End If
                End If
                If barulagi = 0 And Not ada1 Then
                    dg.Item(currentX, currentY).Value = DBNull.Value
                End If
            End If
        Else
            If dg.AllowUserToAddRows Then
                ' When user rows are allowed, the grid's last row is the new-row placeholder, not
                ' a DataTable row. A real row is added first so the written value lands in data.
                If dg.RowCount - 1 = currentY Then
                    Dim dt As DataTable = CType(dg.DataSource, DataTable)
                    dt.Rows.Add()
                End If
            End If
            Dim out As String = dsLst.Tables(0).Rows(lstDG.SelectedIndex).Item("Deskripsi")
            dg.Item(currentX, currentY).Value = out
        End If
        lstDG.Hide()
    End Sub
    ''' <summary>
    ''' Runs every 10 ms. The first tick turns on enableSet. When the current cell changes while the
    ''' list is open, hideLst settles the old cell. When the grid, the list and the editing control
    ''' have all lost focus, the list is hidden without writing anything.
    ''' </summary>
    Private Sub tm_Tick(sender As Object, e As EventArgs)
        If startSet Then
            startSet = False
            enableSet = True
        End If
        If lstDG.Visible = False Then GantiNumeric = False
        If dg.CurrentCellAddress.X = oldPosX And dg.CurrentCellAddress.Y = oldPosY Then
        Else
            If lstDG.Visible Then
                hideLst()
            End If
        End If
        If dg.Focused Or lstDG.Focused Or txtNumeric.Focused Then
        Else
            If lstDG.Visible Then lstDG.Hide()
        End If
        oldPosX = dg.CurrentCellAddress.X
        oldPosY = dg.CurrentCellAddress.Y
    End Sub
    Private Sub dg_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        Dim dg As DataGridView = CType(sender, DataGridView)
        ' Double-clicking in the "no" column selects the whole row.
        If dg.Columns(dg.CurrentCellAddress.X).Name.ToLower = "no" Then dg.Rows(dg.CurrentCellAddress.Y).Selected = True
        If dg.CurrentCell.ReadOnly Then Exit Sub
        ' In JobMode, the list opens in the "Description" column only when the row's Department is
        ' "Purchasing"; other columns always open it. F1 and typing follow the same rule. The
        ' empty filter makes ShowList limit the query to 50 rows.
        If JobMode Then
            If dg.Item("Department", dg.CurrentCellAddress.Y).Value.ToString = "Purchasing" Or Not dg.Columns(dg.CurrentCellAddress.X).Name = "Description" Then
                ShowList("")
            End If
        Else
            ShowList("")
        End If
    End Sub
    Private Sub dg_MouseClick(sender As Object, e As MouseEventArgs)

    End Sub
    Private Sub dg_DataError(sender As Object, e As DataGridViewDataErrorEventArgs)

    End Sub
    Private Sub dg_KeyDown(sender As Object, e As KeyEventArgs)
        ' F1 opens the lookup filtered by the current cell's text, but only when no list is
        ' showing and a row is current.
        If e.KeyCode = Keys.F1 Then
            If lstDG.Visible = False Then
                Dim dg As DataGridView = CType(sender, DataGridView)
                Dim crY As Int16 = dg.CurrentCellAddress.Y
                If crY > -1 Then
                    If JobMode Then
                        If Convert.ToString(dg.Item("Department", crY).Value) = "Purchasing" Or Not dg.Columns(dg.CurrentCellAddress.X).Name = "Description" Then
                            ShowList(Convert.ToString(dg.CurrentCell.Value))
                        End If
                    Else
                        ShowList(Convert.ToString(dg.CurrentCell.Value))
                    End If
                End If
            End If
        End If
        ' Delete clears every editable selected cell to DBNull, unless deleting is disabled or
        ' whole rows are selected.
        If e.KeyCode = Keys.Delete Then
            If DisableDeleteDG = False And dg.SelectedRows.Count = 0 Then
                Dim dg As DataGridView = CType(sender, DataGridView)
                For Each selected As Object In dg.SelectedCells
                    If TypeOf selected Is DataGridViewCell Then
                        Dim cell As DataGridViewCell = CType(selected, DataGridViewCell)
                        If Not cell.ReadOnly Then cell.Value = DBNull.Value
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when Value already appears in column posX on a row other than posY, and only
    ''' for columns registered by InsertUnique (names compared case-insensitively). Cells are
    ''' compared as text, and the new-row placeholder is not checked. An empty Value returns False,
    ''' and so does any exception during the scan, because the result becomes True only just before
    ''' returning.
    ''' </summary>
    Public Function CekDouble(ByVal mydg As DataGridView, ByVal posX As Int16, ByVal posY As Int16, ByVal Value As String, Optional ByVal withMessage As Boolean = True) As Boolean 'Kalau ada double return true
        CekDouble = False
        If Value = "" Then Exit Function
        Try
            For i As Int16 = 1 To 1000
                If uniqueKolom(i) = "" Then Exit For
                If mydg.Columns(posX).Name.ToUpper = uniqueKolom(i).ToUpper Then
                    Dim AddRow As Int16 = 1
                    If mydg.AllowUserToAddRows = False Then AddRow = 0
                    For j As Int16 = 1 To mydg.RowCount - AddRow
                        If Not j - 1 = posY Then
                            If mydg.Item(posX, j - 1).Value.ToString = Value Then
                                If withMessage Then MsgBox(Value & " sudah ada dalam list")
                                CekDouble = True : Exit Function
                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Writes text into a cell, converted to the column's ValueType. Empty text, a read-only cell
    ''' and a row or column out of range are all ignored. A failed conversion leaves the cell as it
    ''' was.
    ''' </summary>
    Public Sub InsertValueIntoCell(ByVal mydg As DataGridView, ByVal posX As Int16, ByVal posY As Int16, ByVal out As String)
        If posY > mydg.RowCount - 1 Then Exit Sub
        If posX < mydg.ColumnCount Then
            If Not out = "" And Not mydg.Item(posX, posY).ReadOnly Then
                Dim Typ As String = mydg.Columns(posX).ValueType.ToString
                Select Case Typ
                    Case "System.DateTime"
                        Try
                            Dim DT As DateTime
                            DT = CDate(out)
                            ' Text holding only a time converts to year 1; it is moved onto a
                            ' fixed calendar date with the same time of day.
                            If DT.Year = 1 Then DT = CDate("2016/01/01 " & DT.ToString("HH:mm:ss"))
                            mydg.Item(posX, posY).Value = DT
                        Catch ex As Exception

                        End Try
                    Case "System.String"
                        Try
                            mydg.Item(posX, posY).Value = out
                        Catch ex As Exception

                        End Try
                    Case "System.Int32", "System.Int16", "System.Int64"
                        Try
                            Dim i As Int64 = CLng(out)
                            mydg.Item(posX, posY).Value = i
                        Catch ex As Exception

                        End Try
                    Case "System.Decimal"
                        Try
                            Dim i As Decimal = CDec(out)
                            mydg.Item(posX, posY).Value = i
                        Catch ex As Exception

                        End Try
                    ' Any other value type is tried as Decimal.
                    Case Else
                        Try
                            Dim i As Decimal = CDec(out)
                            mydg.Item(posX, posY).Value = i
                        Catch ex As Exception

                        End Try
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rows listed in NumericRow accept only digits, Backspace and "."; any other key is marked
    ''' handled and so is dropped. Escape leaves GantiNumeric cleared, and any key that is accepted
    ''' sets it.
    ''' </summary>
    Private Sub txtNumeric_KeyPress(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar = ChrW(Keys.Escape) Then
            GantiNumeric = False
            Exit Sub
        End If
        For i As Int16 = 1 To 100
            If NumericRow(i) = "" Then Exit For
            Try
                If Int(NumericRow(i)) = dg.CurrentCellAddress.Y Then
                    If (e.KeyChar >= "0" And e.KeyChar <= "9") Or e.KeyChar = Chr(Keys.Back) Or e.KeyChar = "." Then
                    Else
                        e.Handled = True : Exit Sub
                    End If
                End If
            Catch ex As Exception

            End Try
        Next
        GantiNumeric = True
    End Sub
    Private Sub dg_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Pastes clipboard text as a block starting at the current cell. CR moves to the next row
        ' and back to the starting column, Tab moves to the next visible column, and LF is ignored
        ' because CR already ends the line. Text without any CR goes into the current cell as it
        ' is.
        If e.KeyChar = Chr(22) Then 'ctrl v
            Dim dg As DataGridView = CType(sender, DataGridView)
            Dim crX As Int16 = dg.CurrentCellAddress.X
            Dim crY As Int16 = dg.CurrentCellAddress.Y
            Dim SX As Int16 = crX
            Dim SY As Int16 = crY
            Dim vs As String = Clipboard.GetText
            Dim x As Int16
            Dim y As Int16 = 0
            ' Counts CRs so enough DataTable rows can be appended before writing. With the current
            ' row 5 and two CRs, rows are added until RowCount exceeds 7.
            For x = 1 To vs.Length
                If vs.Substring(x - 1, 1) = vbCr Then
                    y = y + 1
                End If
            Next
            If dg.AllowUserToAddRows Then
                Do Until SY + y < dg.RowCount
                    Dim dt As DataTable = CType(dg.DataSource, DataTable)
                    Dim newrow As DataRow = dt.NewRow()
                    dt.Rows.Add(newrow)
                    ' Marks the added rows as unchanged, so they do not show up as added rows in
                    ' the table's change tracking.
                    dt.AcceptChanges()
                Loop
            End If
            Dim vs2 As String = ""
            If vs.Contains(vbCr) = False Then
                InsertValueIntoCell(dg, SX, SY, vs)
                Exit Sub
            End If
            For x = 1 To vs.Length
                Select Case Asc(vs.Substring(x - 1, 1))
                    Case Asc(vbCr)
                        InsertValueIntoCell(dg, SX, SY, vs2)
                        SY = SY + 1
                        SX = crX
                        vs2 = ""
                    Case Asc(vbTab)
                        InsertValueIntoCell(dg, SX, SY, vs2)
                        ' Tab moves to the next visible column and stays put at the last column.
                        ' Past the last visible column the values are dropped.
                        If SX < dg.Columns.Count - 1 Then
                            SX = SX + 1
                            Do Until SX = dg.Columns.Count OrElse dg.Columns(SX).Visible
                                SX = SX + 1
                            Loop
                        End If
                        vs2 = ""
                    Case Asc(vbLf)
                    Case Else
                        vs2 = vs2 & vs.Substring(x - 1, 1)
                End Select
            Next
        End If
    End Sub
    ''' <summary>
    ''' Any key in the list writes the selected row's Deskripsi into the grid's current cell, then
    ''' clears and hides the list and returns focus to the grid.
    ''' </summary>
    Private Sub lstDG_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim out As String = dsLst.Tables(0).Rows(lstDG.SelectedIndex).Item("Deskripsi")
        dg.CurrentCell.Value = out
        lstDG.Items.Clear()
        lstDG.Visible = False
        dg.Focus()

    End Sub
    Private Sub lstDG_MouseClick(sender As Object, e As MouseEventArgs)
        ' The Try keeps a click on an empty part of the list, where nothing is selected, from
        ' reaching the grid.
        Try
            Dim out As String = dsLst.Tables(0).Rows(lstDG.SelectedIndex).Item("Deskripsi")
            dg.CurrentCell.Value = out
            lstDG.Items.Clear()
            lstDG.Visible = False
            dg.Focus()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub gridPanel_Resize(sender As Object, e As EventArgs)
    End Sub
    ''' <summary>
    ''' Registers a total column. CreateDatagrid sizes the totals row from these entries, so they
    ''' must be added before it runs.
    ''' </summary>
    Public Sub InsertSubTotal(ByVal input As String)
        AdaSubTotal(subtotalcnt) = input
        subtotalcnt += 1
    End Sub
    ''' <summary>
    ''' Moves the header panel and totals panel left by the scroll value so they stay lined up with
    ''' the grid's scrolled columns. An open list writes its selected display text into its cell and
    ''' closes.
    ''' </summary>
    Private Sub HScrollBar1_ValueChanged(sender As Object, e As EventArgs)
        Dim Hscroll As HScrollBar = CType(sender, HScrollBar)
        MainPanel.Left = Hscroll.Value * -1
        panelTotal.Left = Hscroll.Value * -1
        If lstDG.Visible Then
            dg.Item(currentX, currentY).Value = lstDG.SelectedItem
            lstDG.Hide()
        End If

    End Sub
    Private Sub VScrollBar1_Scroll(sender As Object, e As ScrollEventArgs)
    End Sub
    Private Sub myform_MouseClick(sender As Object, e As MouseEventArgs)
        ' A click on the form closes the list through hideLst, so a pending choice is settled.
        If lstDG.Visible Then hideLst()
    End Sub
    ''' <summary>
    ''' Builds the controls inside mypanel: MainPanel for header boxes, the list, both totals
    ''' panels, and the grid placed below the header rows and bound to dt. Column widths are reset
    ''' to 80, with "no" at 40 and read-only. SubTotal and row height registrations must come first,
    ''' and SetHeader depends on the panels created here.
    ''' </summary>
    Public Function CreateDatagrid(ByVal mypanel As Panel, ByVal dt As DataTable, ByVal colwidth As Integer, ByVal StartX As Int16, ByVal StartY As Int16) As DataGridView
        enableSet = False
        Dim frm As Form = New Form
        Try
            ' A parent that is not a Form makes the cast throw; the Catch keeps the new Form,
            ' whose font is then used for the grid.
            frm = CType(mypanel.Parent, Form)
            AddHandler frm.MouseClick, AddressOf myform_MouseClick
        Catch ex As Exception

        End Try
        gridPanel = mypanel
        MainPanel = New Panel : gridPanel.Controls.Add(MainPanel)
        AddHandler tm.Tick, AddressOf tm_Tick
        MainPanel.Height = gridPanel.Height - 40
        lstDG = New ListBox : gridPanel.Controls.Add(lstDG)
        panelTotal = New Panel
        panelTotalFreeze = New Panel : gridPanel.Controls.Add(panelTotal) : gridPanel.Controls.Add(panelTotalFreeze)
        lstDG.Hide()
        Dim posX As Int16 = StartX
        Dim posY As Int16 = StartY
        Dim MaxRow As Int16 = GetMax(dt)
        Dim subtotal As Boolean = False
        ' Any non-empty subtotal entry gives the totals row a height of 24. Without one the totals
        ' row takes no space and the header panel grows by 22.
        For i As Int16 = 1 To AdaSubTotal.Length
            If AdaSubTotal(i - 1) <> "" Then
                subtotal = True : Exit For
            End If
        Next
        If subtotal Then 'subtotal
            panelTotal.Height = 24
            panelTotalFreeze.Height = 24
        Else
            panelTotal.Height = 0
            panelTotalFreeze.Height = 0
            MainPanel.Height += 22
        End If
        panelTotal.Top = MainPanel.Bottom
        panelTotal.Left = MainPanel.Left
        panelTotal.Width = MainPanel.Width


        panelTotalFreeze.Top = MainPanel.Bottom
        panelTotalFreeze.Left = MainPanel.Left
        panelTotalFreeze.Width = 0
        panelTotalFreeze.Visible = False
        panelTotalFreeze.BringToFront()

        AddHandler gridPanel.Resize, AddressOf gridPanel_Resize
        dg = New DataGridViewMod()
        Try
            dg.Font = frm.Font
        Catch ex As Exception
            dg.Font = titlefont
        End Try
        gridPanel.Controls.Add(dg)
        ' Finds the grid's own horizontal scroll bar among its child controls so scrolling can
        ' move the header and totals panels.
        For Each ctrl As Object In dg.Controls
            If TypeOf ctrl Is HScrollBar Then
                HScrollDG = CType(ctrl, HScrollBar) : Exit For
            End If
        Next
        dg.BackgroundColor = MainPage.BackColor
        dg.Show() : dg.BorderStyle = BorderStyle.None : dg.TabIndex = MainPanel.TabIndex
        dg.lstDG = lstDG
        AddHandler HScrollDG.ValueChanged, AddressOf HScrollBar1_ValueChanged : AddHandler lstDG.MouseClick, AddressOf lstDG_MouseClick
        AddHandler lstDG.KeyPress, AddressOf lstDG_KeyPress
        AddHandler dg.EditingControlShowing, AddressOf dg_EditingControlShowing
        AddHandler dg.CellValueChanged, AddressOf dg_CellValueChanged
        AddHandler dg.ColumnWidthChanged, AddressOf dg_ColumnWidthChanged
        AddHandler dg.KeyPress, AddressOf dg_KeyPress : AddHandler dg.KeyDown, AddressOf dg_KeyDown
        AddHandler dg.DataError, AddressOf dg_DataError
        AddHandler dg.MouseClick, AddressOf dg_MouseClick
        AddHandler dg.MouseDoubleClick, AddressOf dg_MouseDoubleClick
        Dim TotRH As Int16 = 0
        ' The grid starts below all header levels. With MaxRow 2, heights 20 and 20, and StartY 5,
        ' its Top is 45 plus MainPanel.Top.
        For i As Int16 = 1 To MaxRow
            TotRH += rowheight(i)
        Next
        dg.BringToFront() 'biar kelihatan gridnya
        dg.Top = StartY + TotRH + MainPanel.Top
        dg.Left = posX + MainPanel.Left - 2
        dg.DataSource = dt
        dg.ColumnHeadersVisible = False
        dg.RowHeadersVisible = False
        dg.AllowUserToResizeRows = False
        For i As Int16 = 1 To dg.Columns.Count
            dg.Columns(i - 1).Width = 80
            If dg.Columns(i - 1).Name.ToLower = "no" Then
                dg.Columns(i - 1).Width = 40
                dg.Columns(i - 1).ReadOnly = True
            End If
        Next
        CreateDatagrid = dg
        tm.Interval = 10
        tm.Enabled = True
    End Function

    ''' <summary>
    ''' Recomputes every total. For each column named in AdaSubTotal (case-insensitive), it adds up
    ''' the non-empty cells as Decimal, skipping the new-row placeholder. The sum goes into the
    ''' "tx"+name boxes of both totals panels: 1500 shows as "1,500" and 1500.25 as "1,500.25".
    ''' </summary>
    Public Sub SetSubTotal()
        Dim AddRow As Int16 = 1 'KalauAdaAddRowKurangiJmlRow
        If dg.AllowUserToAddRows = False Then AddRow = 0
        For i As Int16 = 1 To dg.Columns.Count
            For j As Int16 = 1 To 100
                If Not AdaSubTotal(j) = "" Then
                    If dg.Columns(i - 1).Name.ToLower = AdaSubTotal(j).ToLower Then 'ada subtotal
                        Dim jmlSub As Decimal = 0
                        For k As Int16 = 1 To dg.RowCount - AddRow
                            If Not dg.Item(i - 1, k - 1).Value.ToString = "" Then jmlSub += dg.Item(i - 1, k - 1).Value
                        Next
                        If panelTotal.Controls.ContainsKey("tx" & dg.Columns(i - 1).Name) Then
                            Dim txT As TextBox = CType(panelTotal.Controls.Item("tx" & dg.Columns(i - 1).Name), TextBox)
                            If jmlSub Mod 1 = 0 Then 'Int
                                txT.Text = add_comma(CStr(jmlSub), False)
                            Else 'Decimal
                                txT.Text = add_comma(CStr(jmlSub), True)
                            End If
                        End If
                        If panelTotalFreeze.Controls.ContainsKey("tx" & dg.Columns(i - 1).Name) Then
                            Dim txT As TextBox = CType(panelTotalFreeze.Controls.Item("tx" & dg.Columns(i - 1).Name), TextBox)
                            If jmlSub Mod 1 = 0 Then 'Int
                                txT.Text = add_comma(CStr(jmlSub), False)
                            Else 'Decimal
                                txT.Text = add_comma(CStr(jmlSub), True)
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Handles edits to data rows only, not the header row or the placeholder. It clears a
    ''' duplicate in a unique column, renumbers "No", updates the total of the edited column, and
    ''' resolves lookup columns through their query. The guard is cleared for the whole handler, so
    ''' its own cell writes return at once.
    ''' </summary>
    Private Sub dg_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        If cellchangeenable = False Then Exit Sub
        Dim i, AddRow As Int16
        AddRow = 1
        If dg.AllowUserToAddRows = False Then AddRow = 0
        If e.RowIndex = dg.RowCount - AddRow Then
            Exit Sub
        End If
        If e.RowIndex = -1 Then Exit Sub
        cellchangeenable = False
        If CekDouble(dg, e.ColumnIndex, e.RowIndex, dg.Item(e.ColumnIndex, e.RowIndex).Value.ToString) Then
            ' The guard is set again before this early return; otherwise every later edit would be
            ' ignored.
            dg.Item(e.ColumnIndex, e.RowIndex).Value = DBNull.Value : cellchangeenable = True : Exit Sub
        End If
        If dg.Columns.Contains("No") Then dg.Item("No", e.RowIndex).Value = e.RowIndex + 1
        For j As Int16 = 1 To 100
            If Not AdaSubTotal(j) = "" Then
                If dg.Columns(e.ColumnIndex).Name.ToLower = AdaSubTotal(j).ToLower Then 'ada subtotal
                    Dim jmlSub As Decimal = 0
                    For i = 1 To dg.RowCount - AddRow
                        If Not dg.Item(e.ColumnIndex, i - 1).Value.ToString = "" Then jmlSub += dg.Item(e.ColumnIndex, i - 1).Value
                    Next
                    If panelTotal.Controls.ContainsKey("tx" & dg.Columns(e.ColumnIndex).Name) Then
                        Dim txT As TextBox = CType(panelTotal.Controls.Item("tx" & dg.Columns(e.ColumnIndex).Name), TextBox)
                        If jmlSub Mod 1 = 0 Then 'Int
                            txT.Text = add_comma(CStr(jmlSub), False)
                        Else 'Decimal
                            txT.Text = add_comma(CStr(jmlSub), True)
                        End If
                    End If
                    If panelTotalFreeze.Controls.ContainsKey("tx" & dg.Columns(e.ColumnIndex).Name) Then
                        Dim txT As TextBox = CType(panelTotalFreeze.Controls.Item("tx" & dg.Columns(e.ColumnIndex).Name), TextBox)
                        If jmlSub Mod 1 = 0 Then 'Int
                            txT.Text = add_comma(CStr(jmlSub), False)
                        Else 'Decimal
                            txT.Text = add_comma(CStr(jmlSub), True)
                        End If
                    End If
                End If
            End If
        Next
        ' SetHeader paints lookup columns SkyBlue only when they have no color yet. A column with
        ' a color set beforehand is not resolved here.
        If dg.Columns(e.ColumnIndex).DefaultCellStyle.BackColor = Color.SkyBlue Then ' Button Search
            If dg.Item(e.ColumnIndex, e.RowIndex).Value.ToString = "" Then
                dg.Item(e.ColumnIndex, e.RowIndex).Value = DBNull.Value
            Else
                ' While the list is open, typed text is left for hideLst to settle.
                If Not lstDG.Visible Then
                    For i = 1 To 100
                        If strColumn(i) = dg.Columns(e.ColumnIndex).Name And Not strCustom(i) Then
                            ' Custom lookups keep free text and are skipped. The query is
                            ' uppercased, and the typed text with quotes doubled replaces
                            ' #FILTER#. Each form text box replaces #NAME#, with its name
                            ' uppercased to match. The first result's Deskripsi is written, or
                            ' DBNull when the query finds no rows.
                            Dim SQL As String = strSQL(i).ToUpper.Replace("#FILTER#", Replace(dg.Item(e.ColumnIndex, e.RowIndex).Value.ToString, "'", "''"))
                            Dim frm As Form = gridPanel.FindForm
                            For Each ctrl As Object In frm.Controls
                                If TypeOf ctrl Is TextBox Then
                                    Dim tx As TextBox = CType(ctrl, TextBox)
                                    SQL = SQL.Replace("#" & tx.Name.ToUpper & "#", Replace(tx.Text, "'", "''"))
                                End If
                            Next
                            Dim dads As New SqlClient.SqlDataAdapter(SQL, MainPage.sql_conn)
                            Dim DSs As New DataSet
                            dads.Fill(DSs)
                            If DSs.Tables(0).Rows.Count > 0 Then
                                dg.Item(e.ColumnIndex, e.RowIndex).Value = DSs.Tables(0).Rows(0).Item("Deskripsi")
                            Else
                                dg.Item(e.ColumnIndex, e.RowIndex).Value = DBNull.Value
                            End If
                        End If
                    Next
                End If
            End If
        End If
        cellchangeenable = True
    End Sub
    ''' <summary>
    ''' Counts the underscores in input, which GetMax turns into a number of header levels.
    ''' </summary>
    Public Function GetJmlUnder(ByVal input As String) As Int16
        Dim jml As Int16 = 0
        For i As Int16 = 1 To input.Length
            If input.Substring(i - 1, 1) = "_" Then jml = jml + 1
        Next
        Return jml
    End Function
    ''' <summary>
    ''' Number of header levels: the highest underscore count among the column names, plus one.
    ''' "Qty_In_Kg" gives 3.
    ''' </summary>
    Public Function GetMax(ByVal dt As DataTable) As Int16 'Ditentukan olah barisan dengan underscore paling banyak
        Dim maxRow As Int16 = 0
        For i As Int16 = 1 To dt.Columns.Count
            Dim jmlRow As Int16 = GetJmlUnder(dt.Columns(i - 1).ColumnName)
            If maxRow < jmlRow Then maxRow = jmlRow
        Next
        maxRow += 1
        Return maxRow
    End Function
    ''' <summary>
    ''' Same count taken from HeaderText. Once standard-header mode has replaced the underscores in
    ''' HeaderText, this returns 1.
    ''' </summary>
    Public Function GetMax(ByVal dt As DataGridView) As Int16 'Ditentukan olah barisan dengan underscore paling banyak
        Dim maxRow As Int16 = 0
        For i As Int16 = 1 To dt.Columns.Count
            Dim jmlRow As Int16 = GetJmlUnder(dt.Columns(i - 1).HeaderText)
            If maxRow < jmlRow Then maxRow = jmlRow
        Next
        maxRow += 1
        Return maxRow
    End Function
    ''' <summary>
    ''' Sets the height of the next header level, starting at level 1.
    ''' </summary>
    Public Sub InsertRowHeight(ByVal input As Int16)
        rowheight(rowheightcnt) = input
        rowheightcnt += 1
    End Sub
    Private Sub dg_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs)
        If enableSet Then
            ' Cleared during the rebuild because SetHeader changes column widths itself, which
            ' would raise this event again.
            enableSet = False
            ResetHeader()
            enableSet = True
        End If
    End Sub
    ''' <summary>
    ''' Repeats SetHeader with the stored arguments. The current ColumnHeadersVisible is passed as
    ''' NoAddOnHeader, so in standard mode no header text boxes are drawn again.
    ''' </summary>
    Public Sub ResetHeader()

        If dg.ColumnHeadersVisible Then
            SetHeader(dg, colwidthS, startxS, startyS, defaultRowS, kolomRataS, persenRataS, autoSetWidthS, True)
            dg.ColumnHeadersVisible = True
        Else
            SetHeader(dg, colwidthS, startxS, startyS, defaultRowS, kolomRataS, persenRataS, autoSetWidthS, False)
        End If
    End Sub
    Public Sub InsertUnique(ByVal Kolom As String)
        uniqueKolom(uniqueCnt) = Kolom
        uniqueCnt += 1
    End Sub
    ''' <summary>
    ''' Registers a lookup. kode is a column name, or text that parses as a 1-based row number once
    ''' "#" is removed. The query may hold #FILTER# and #TEXTBOXNAME# placeholders and must return
    ''' "Deskripsi", optionally with "Keterangan" for display. Sizes of 0 or less fall back to 100
    ''' by 200. CanCustom keeps typed text that matches no result.
    ''' </summary>
    Public Sub InsertQuery(ByVal lstheight As Int16, ByVal lstwidth As Int16, ByVal kode As String, ByVal query As String, Optional ByVal CanCustom As Boolean = False)
        strCustom(querycnt) = CanCustom
        strSQL(querycnt) = query
        strColumn(querycnt) = kode
        strHeight(querycnt) = lstheight
        strWidth(querycnt) = lstwidth
        querycnt += 1
    End Sub
    Public Sub InsertNumericRow(ByVal rownumber As Int16)
        ' The row number is stored as text in NumericRow.
        NumericRow(numericcnt) = rownumber
        numericcnt += 1
    End Sub
    ''' <summary>
    ''' Lays out the grid and its headers. It removes old header and total text boxes and scales
    ''' visible columns to the target width. It then draws headers and total boxes column by column,
    ''' computes totals and pads the table to DefaultRow rows. The arguments are stored first so
    ''' ResetHeader can repeat the same layout.
    ''' </summary>
    Public Sub SetHeader(ByVal dg As DataGridView, ByVal colwidth As Integer, ByVal StartX As Int16, ByVal StartY As Int16, Optional ByVal DefaultRow As Int16 = 10, Optional ByVal KolomRata As Boolean = False, Optional ByVal PersenRata As Int16 = 100, Optional ByVal AutoSetWidth As Boolean = True, Optional ByVal NoAddOnHeader As Boolean = False)
        For Each ctrl As Object In MainPanel.Controls.Cast(Of Control).ToList
            If TypeOf ctrl Is TextBox Then
                MainPanel.Controls.Remove(ctrl)
            End If
        Next
        For Each ctrl As Object In gridPanel.Controls.Cast(Of Control).ToList
            If TypeOf ctrl Is TextBox Then
                gridPanel.Controls.Remove(ctrl)
            End If
        Next
        dgS = dg
        colwidthS = colwidth
        startxS = StartX
        startyS = StartY
        defaultRowS = DefaultRow
        kolomRataS = KolomRata
        persenRataS = PersenRata
        autoSetWidthS = AutoSetWidth
        Dim posX As Int16 = 0
        Dim posY As Int16 = 0
        Dim heightRow As Int16 = 0
        ' Adds up every entry of rowheight, and the grid's height is what remains of MainPanel
        ' below the header levels.
        For i As Int16 = 1 To rowheight.Length
            heightRow += rowheight(i - 1)
        Next
        dg.Height = MainPanel.Height - heightRow
        For j As Int16 = 1 To 100
            For i As Int16 = 1 To dg.Columns.Count
                ' Columns with a lookup registration are painted SkyBlue, which is how
                ' dg_CellValueChanged recognises them.
                If strColumn(j) = dg.Columns(i - 1).Name Then
                    If dg.Columns(i - 1).DefaultCellStyle.BackColor.ToString = "Color [Empty]" Then
                        dg.Columns(i - 1).DefaultCellStyle.BackColor = Color.SkyBlue
                    End If
                End If
            Next
        Next
        Dim CountWidth As Int16 = 0
        For i As Int16 = 1 To dg.Columns.Count
            If dg.Columns(i - 1).Visible Then
                CountWidth += dg.Columns(i - 1).Width
                If dg.Columns(i - 1).ReadOnly Then
                    dg.Columns(i - 1).DefaultCellStyle.BackColor = Color.Silver
                End If
            End If
        Next
        If dg.RowHeadersVisible Then CountWidth += dg.RowHeadersWidth
        Dim KolomTerakhir As Int16 = 0
        Dim PercWidth As Int16 = 0
        ' With KolomRata, the target width is PersenRata percent of the panel: a 1000 wide panel
        ' at 90 gives 900. Otherwise PersenRata itself is used as pixels.
        Dim WidthTotal As Integer = gridPanel.Width * PersenRata / 100
        If KolomRata = False Then WidthTotal = PersenRata ' littel hack
        For i As Int16 = 1 To dg.Columns.Count
            If dg.Columns(i - 1).Visible Then
                KolomTerakhir = i
                ' Scales each visible width by (WidthTotal − 20) / CountWidth. Widths 80, 80 and
                ' 40 against 900 become 352, 352 and 176.
                If AutoSetWidth Then dg.Columns(i - 1).Width = dg.Columns(i - 1).Width * (WidthTotal - 20) / CountWidth
                PercWidth += dg.Columns(i - 1).Width
            End If
        Next
        If AutoSetWidth Then
            If dg.RowHeadersVisible Then
                ' The last visible column takes whatever rounding left over, so the visible widths
                ' add up to exactly WidthTotal − 20, less the row header width when row headers
                ' are shown.
                dg.Columns(KolomTerakhir - 1).Width += WidthTotal - dg.RowHeadersWidth - 20 - PercWidth
            Else
                dg.Columns(KolomTerakhir - 1).Width += WidthTotal - 20 - PercWidth
            End If
        End If
        posX = StartX
        ' Header boxes start to the right of the row header column when it is shown.
        If dg.RowHeadersVisible Then posX += dg.RowHeadersWidth
        posY = StartY
        ' Hidden while laying out; standard-header mode turns it back on.
        dg.ColumnHeadersVisible = False
        Dim MaxRow As Int16 = GetMax(dg)
        Dim FirstRun As Boolean = True
        ' Counted again from the scaled widths, for the header panel.
        CountWidth = 0
        If dg.RowHeadersVisible Then CountWidth += dg.RowHeadersWidth
        For Each ctrl As Object In panelTotal.Controls.Cast(Of Control).ToList
            If TypeOf ctrl Is TextBox Then
                panelTotal.Controls.Remove(ctrl)
            End If
        Next
        For Each ctrl As Object In panelTotalFreeze.Controls.Cast(Of Control).ToList
            If TypeOf ctrl Is TextBox Then
                panelTotalFreeze.Controls.Remove(ctrl)
            End If
        Next
        For i As Int16 = 1 To dg.Columns.Count
            If dg.Columns(i - 1).Visible Then
                ' Sets a default format only where none is set: dates "dd MMM yyyy" centred,
                ' integers "###,##0" and decimals "###,##0.00" right-aligned.
                If dg.Columns(i - 1).DefaultCellStyle.Format = "" Then
                    Select Case dg.Columns(i - 1).ValueType.ToString.ToLower
                        Case "system.datetime"
                            dg.Columns(i - 1).DefaultCellStyle.Format = "dd MMM yyyy"
                            dg.Columns(i - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Case "system.int16", "system.int32", "system.int64"
                            dg.Columns(i - 1).DefaultCellStyle.Format = "###,##0"
                            dg.Columns(i - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Case "system.decimal"
                            dg.Columns(i - 1).DefaultCellStyle.Format = "###,##0.00"
                            dg.Columns(i - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End Select
                End If
                Dim className As String = dg.Columns(i - 1).HeaderText
                CountWidth += dg.Columns(i - 1).Width
                Dim headerWidth As Int16 = dg.Columns(i - 1).Width
                ' The header width of the first visible column grows by one pixel when row headers
                ' are hidden; posX then moves by that widened width.
                If FirstRun Then
                    FirstRun = False
                    If dg.RowHeadersVisible = False Then headerWidth += 1
                End If
                For jj As Int32 = 1 To AdaSubTotal.Length
                    Dim searX As String = AdaSubTotal(jj - 1)
                    ' A total box is made when HeaderText equals the subtotal entry exactly and is
                    ' named "tx"+HeaderText. Summing looks boxes up by column Name, so totals
                    ' appear only where HeaderText equals Name.
                    If dg.Columns(i - 1).HeaderText = searX Then
                        Dim ctrlTotalss As New TextBox
                        ' In standard-header mode ResetHeader passes NoAddOnHeader, and the totals
                        ' removed above are added again.
                        If Not NoAddOnHeader Or StandardHeader Then
                            panelTotal.Controls.Add(ctrlTotalss)
                            With ctrlTotalss
                                .Name = "tx" & className : .Font = subtotalfont
                                .ReadOnly = True : .Top = 0 : .Left = posX - 2 : .Width = headerWidth
                                .TextAlign = HorizontalAlignment.Right : .BringToFront()
                            End With
                        End If
                    End If
                Next
                If StandardHeader = False Then 'Custom Header Where _ = _\r\n-------\r\n
                    If Not NoAddOnHeader Then CreateHead(MainPanel, posX - 2, StartY, headerWidth, rowheight, MaxRow, className)
                Else 'Standard Header
                    ' Repeated for every visible column. After the first pass the headers hold no
                    ' underscores, so later passes change nothing.
                    For x As Int16 = 1 To dg.Columns.Count
                        dg.Columns(x - 1).HeaderText = dg.Columns(x - 1).HeaderText.Replace("_", vbCrLf & "------" & vbCrLf)
                        dg.Columns(x - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Next
                    dg.ColumnHeadersVisible = True
                End If
                posX += headerWidth
            End If
        Next
        dg.Width = gridPanel.Width
        dg.BringToFront()
        ' Header panel width covers all columns plus 21, and may be wider than the grid; the
        ' scroll handler shifts it.
        MainPanel.Width = CountWidth + 21
        panelTotal.Width = MainPanel.Width
        ' Totals are summed here before the table is padded; SetSubTotal below sums them again
        ' afterwards.
        For i As Int16 = 1 To 100
            If Not AdaSubTotal(i) = "" Then
                Dim jmlSub As Decimal = 0
                For j As Int16 = 1 To dg.RowCount - 1
                    If Not dg.Item(AdaSubTotal(i), j - 1).Value.ToString = "" Then jmlSub += dg.Item(AdaSubTotal(i), j - 1).Value
                Next
                If panelTotal.Controls.ContainsKey("tx" & dg.Columns(AdaSubTotal(i)).Name) Then
                    Dim txT As TextBox = CType(panelTotal.Controls.Item("tx" & dg.Columns(AdaSubTotal(i)).Name), TextBox)
                    If jmlSub Mod 1 = 0 Then 'Int
                        txT.Text = add_comma(CStr(jmlSub), False)
                    Else 'Decimal
                        txT.Text = add_comma(CStr(jmlSub), True)
                    End If
                End If
                If panelTotalFreeze.Controls.ContainsKey("tx" & dg.Columns(AdaSubTotal(i)).Name) Then
                    Dim txT As TextBox = CType(panelTotalFreeze.Controls.Item("tx" & dg.Columns(AdaSubTotal(i)).Name), TextBox)
                    If jmlSub Mod 1 = 0 Then 'Int
                        txT.Text = add_comma(CStr(jmlSub), False)
                    Else 'Decimal
                        txT.Text = add_comma(CStr(jmlSub), True)
                    End If
                End If
            End If
        Next
        Dim dt As DataTable = CType(dg.DataSource, DataTable)
        ' Pads the table with blank rows up to DefaultRow, which defaults to 10. AcceptChanges
        ' then marks them unchanged, so they do not count as added rows.
        Do Until dt.Rows.Count >= DefaultRow
            Dim newrow As DataRow = dt.NewRow()
            dt.Rows.Add(newrow)
        Loop
        SetSubTotal()
        dt.AcceptChanges()
    End Sub
    ''' <summary>
    ''' Replaced by the grid's editing control each time editing starts; tm_Tick checks its focus.
    ''' </summary>
    Private WithEvents txtNumeric As New DataGridViewTextBoxEditingControl
    Private Sub dg_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
        txtNumeric = CType(e.Control, DataGridViewTextBoxEditingControl)
        ' The grid shows the same editing control again for every cell, so the handlers are taken
        ' off before they are added.
        RemoveHandler txtNumeric.TextChanged, AddressOf txtNumeric_TextChanged
        RemoveHandler txtNumeric.KeyPress, AddressOf txtNumeric_KeyPress
        AddHandler txtNumeric.TextChanged, AddressOf txtNumeric_TextChanged
        AddHandler txtNumeric.KeyPress, AddressOf txtNumeric_KeyPress

    End Sub

    ''' <summary>
    ''' Opens the list for the first registration that matches the current column's name, or its row
    ''' number when the column is editable. Scanning stops at the first empty registration. The
    ''' query runs on MainPage.sql_conn and fills dsLst, and the list shows Keterangan when present
    ''' and Deskripsi otherwise. The cell address is remembered for hideLst.
    ''' </summary>
    Public Sub ShowList(ByVal input As String)
        For i As Int16 = 1 To 100
            Dim barise As Integer = -1
            Try
                ' Stays −1 when the key is not a number, so a registration by column name can
                ' never match by row.
                barise = CInt(strColumn(i).Replace("#", ""))
            Catch ex As Exception
            End Try
            If strColumn(i) = "" Then
                Exit Sub
            End If
            If strColumn(i) = dg.Columns(dg.CurrentCellAddress.X).Name Or (Not dg.Columns(dg.CurrentCellAddress.X).ReadOnly And barise = dg.CurrentCellAddress.Y + 1) Then
                Dim SQL As String = input
                Try
                    If Not strHeight(i) <= 0 Then lstDG.Height = strHeight(i) Else lstDG.Height = 100
                Catch ex As Exception
                End Try
                Try
                    If Not strWidth(i) <= 0 Then lstDG.Width = strWidth(i) Else lstDG.Width = 200
                Catch ex As Exception
                End Try
                Dim sqlall As String = strSQL(i)
                ' Form text box placeholders are filled only when the query contains "#TX".
                If sqlall.Contains("#TX") Then


                    Dim curr As Form = gridPanel.FindForm
                    For Each ctrl As Object In curr.Controls
                        If TypeOf ctrl Is TextBox Then
                            Dim tx As TextBox = CType(ctrl, TextBox)
                            sqlall = sqlall.Replace("#" & tx.Name.ToUpper & "#", Replace(tx.Text, "'", "''"))
                        End If
                    Next
                End If
                ' An empty filter on a query without "select top " gets "top 50" inserted after a
                ' lowercase "select ", which keeps open-ended lists short. The filter replaces
                ' #FILTER# in either case.
                If input = "" And Not sqlall.ToLower.Contains("select top ") Then
                    sqlall = Replace(sqlall, "select ", "select top 50 ")
                    sqlall = Replace(sqlall, "#FILTER#", Replace(input, "'", "''"))
                Else
                    sqlall = Replace(sqlall, "#FILTER#", Replace(input, "'", "''"))
                End If
                Dim dads As New SqlClient.SqlDataAdapter(sqlall, MainPage.sql_conn)
                dsLst = New DataSet
                dads.Fill(dsLst)
                lstDG.Items.Clear()
                ' Tag 1 marks a custom lookup, so hideLst keeps typed text that matches no result.
                If strCustom(i) Then lstDG.Tag = 1 Else lstDG.Tag = 0
                For x As Int16 = 1 To dsLst.Tables(0).Rows.Count
                    If dsLst.Tables(0).Columns.Contains("Keterangan") Then
                        lstDG.Items.Add(dsLst.Tables(0).Rows(x - 1).Item("Keterangan"))
                    Else
                        lstDG.Items.Add(dsLst.Tables(0).Rows(x - 1).Item("Deskripsi"))
                    End If
                Next
                ' The list opens above the cell when opening below would pass the grid's bottom. A
                ' cell bottom of 200, grid top of 50 and list height of 100 give 350; against a
                ' grid bottom of 300, the list is placed at cell top + 50 − 100.
                If dg.GetCellDisplayRectangle(dg.CurrentCellAddress.X, dg.CurrentCellAddress.Y, False).Bottom + dg.Top + lstDG.Height > dg.Bottom Then
                    lstDG.Top = dg.GetCellDisplayRectangle(dg.CurrentCellAddress.X, dg.CurrentCellAddress.Y, False).Top + dg.Top - lstDG.Height
                    dg.modeatas = True
                Else
                    lstDG.Top = dg.GetCellDisplayRectangle(dg.CurrentCellAddress.X, dg.CurrentCellAddress.Y, False).Bottom + dg.Top
                    dg.modeatas = False
                End If
                lstDG.Left = dg.GetCellDisplayRectangle(dg.CurrentCellAddress.X, dg.CurrentCellAddress.Y, False).Location.X
                lstDG.BringToFront()
                currentX = dg.CurrentCellAddress.X
                currentY = dg.CurrentCellAddress.Y
                lstDG.Show()
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs the lookup again with the typed text as the filter each time the text really changes,
    ''' following the same JobMode rule as the double-click. Clearing the text runs it with an empty
    ''' filter, which limits the query to 50 rows.
    ''' </summary>
    Private Sub txtNumeric_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim tx As TextBox = CType(sender, TextBox)
        If Not oldnum = tx.Text Then
            If JobMode Then
                If dg.Item("Department", dg.CurrentCellAddress.Y).Value.ToString = "Purchasing" Or Not dg.Columns(dg.CurrentCellAddress.X).Name = "Description" Then
                    ShowList(txtNumeric.Text)
                End If
            Else
                ShowList(txtNumeric.Text)
            End If
        End If
        oldnum = tx.Text
    End Sub

End Class
