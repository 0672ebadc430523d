' SQL Server stand-in for QuanoRia (not Microsoft SQL Server): turns the T-SQL a batch holds into
' SQLite statements, by general rules: a batch splits into statements at ";" or where a new
' statement keyword starts, "select top N" becomes LIMIT N, getdate() the local time, @@IDENTITY the
' last inserted row id, "+" next to text "||", "delete T" gets its FROM, "dbo." and [brackets] go,
' and date text compared with or stored into a datetime column becomes the ISO text the data files
' hold, as SQL Server converts it to datetime.
Imports System.Globalization
Imports System.Text

Public Class SqlToken
    ''' <summary>w space or comment, s string, i identifier, n number, p @parameter, v @@variable, o operator</summary>
    Public Kind As Char
    Public Text As String
    Public Sub New(ByVal kind As Char, ByVal text As String)
        Me.Kind = kind
        Me.Text = text
    End Sub
End Class

Public Class SqlStatement
    Public Text As String
    ''' <summary>Parameters (lower case) that stand where a datetime value goes.</summary>
    Public DateParams As New HashSet(Of String)
End Class

Public Module TSqlToSqlite
    Public Const IsoDate As String = "yyyy-MM-dd HH:mm:ss.fff"
    ReadOnly statementWords As String() = {"select", "insert", "update", "delete", "alter", "create", "drop"}
    ReadOnly comparisons As String() = {"=", "<", ">", "<=", ">=", "<>", "!="}

    ''' <summary>
    ''' SQL Server's reading of date text, such as "15 Dec 2026" or "15 Dec 2026 14:30:00", as
    ''' the ISO text kept in the data files.
    ''' </summary>
    Public Function ToIsoDate(ByVal text As String) As String
        Dim d As DateTime
        ' Date text is read with the invariant culture whatever the session's language or
        ' DATEFORMAT setting. SQL Server's reading of the same text depends on those settings.
        If Not DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d) Then
            Throw New FormatException("Conversion failed when converting date and/or time from character string.")
        End If
        Return d.ToString(IsoDate, CultureInfo.InvariantCulture)
    End Function

    Public Function Tokenize(ByVal sql As String) As List(Of SqlToken)
        Dim list As New List(Of SqlToken)
        Dim i As Integer = 0
        Dim n As Integer = sql.Length
        While i < n
            Dim c As Char = sql(i)
            Dim nx As Char = If(i + 1 < n, sql(i + 1), ChrW(0))
            Dim j As Integer = i + 1
            If Char.IsWhiteSpace(c) Then
                While j < n AndAlso Char.IsWhiteSpace(sql(j))
                    j += 1
                End While
                list.Add(New SqlToken("w"c, sql.Substring(i, j - i)))
            ElseIf c = "-"c AndAlso nx = "-"c Then
                j = sql.IndexOf(vbLf, i)
                If j < 0 Then j = n
                list.Add(New SqlToken("w"c, " "))
            ElseIf c = "/"c AndAlso nx = "*"c Then
                j = sql.IndexOf("*/", i + 2)
                j = If(j < 0, n, j + 2)
                list.Add(New SqlToken("w"c, " "))
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso nx = "'"c) Then
                Dim start As Integer = If(c = "'"c, i, i + 1)
                j = start + 1
                While j < n
                    If sql(j) = "'"c Then
                        If j + 1 < n AndAlso sql(j + 1) = "'"c Then
                            j += 1
                        Else
                            Exit While
                        End If
                    End If
                    j += 1
                End While
                j = Math.Min(j + 1, n)
                list.Add(New SqlToken("s"c, sql.Substring(start, j - start)))
            ElseIf c = "["c OrElse c = """"c Then
                Dim close As Char = If(c = "["c, "]"c, """"c)
                j = sql.IndexOf(close, i + 1)
                If j < 0 Then j = n - 1
                list.Add(New SqlToken("i"c, """" & sql.Substring(i + 1, j - i - 1) & """"))
                j += 1
            ElseIf c = "@"c Then
                If nx = "@"c Then j += 1
                While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c)
                    j += 1
                End While
                list.Add(New SqlToken(If(nx = "@"c, "v"c, "p"c), sql.Substring(i, j - i)))
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "#"c OrElse sql(j) = "$"c)
                    j += 1
                End While
                list.Add(New SqlToken("i"c, sql.Substring(i, j - i)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso Char.IsDigit(nx)) Then
                While j < n AndAlso (Char.IsDigit(sql(j)) OrElse sql(j) = "."c)
                    j += 1
                End While
                list.Add(New SqlToken("n"c, sql.Substring(i, j - i)))
            Else
                Dim two As String = c & nx
                If two = "<=" OrElse two = ">=" OrElse two = "<>" OrElse two = "!=" OrElse two = "||" Then j += 1
                list.Add(New SqlToken("o"c, sql.Substring(i, j - i)))
            End If
            i = j
        End While
        Return list
    End Function

    Private Function Word(ByVal t As SqlToken) As String
        If t Is Nothing Then Return ""
        Return t.Text.ToLowerInvariant
    End Function

    ''' <summary>
    ''' T-SQL needs no ";" between statements: a statement keyword at the outer level starts the
    ''' next one, except the SELECT that feeds an INSERT or follows UNION.
    ''' </summary>
    Public Function SplitStatements(ByVal tokens As List(Of SqlToken)) As List(Of List(Of SqlToken))
        Dim result As New List(Of List(Of SqlToken))
        Dim cur As New List(Of SqlToken)
        Dim kind As String = ""
        Dim insertSource As Boolean = False
        Dim depth As Integer = 0
        Dim prev As String = ""
        For Each t As SqlToken In tokens
            If t.Kind = "o"c AndAlso t.Text = ";" AndAlso depth = 0 Then
                ' A statement whose first keyword is not in statementWords, such as SET, DECLARE,
                ' EXEC, IF or BEGIN TRAN, ends here with kind still empty. It is dropped and never
                ' runs, where SQL Server would execute it.
                If kind <> "" Then result.Add(cur)
                cur = New List(Of SqlToken) : kind = "" : insertSource = False : prev = ""
                Continue For
            End If
            If depth = 0 AndAlso t.Kind = "i"c Then
                Dim kw As String = Word(t)
                If Array.IndexOf(statementWords, kw) >= 0 AndAlso kind <> "" Then
                    Dim joins As Boolean = False
                    If kw = "select" Then
                        joins = (kind = "insert" AndAlso Not insertSource) OrElse kind = "create" OrElse
                                prev = "union" OrElse prev = "all" OrElse prev = "except" OrElse prev = "intersect"
                    End If
                    If Not joins Then
                        result.Add(cur)
                        cur = New List(Of SqlToken) : kind = "" : insertSource = False
                    End If
                End If
                If kind = "" AndAlso Array.IndexOf(statementWords, kw) >= 0 Then kind = kw
                If kind = "insert" AndAlso (kw = "select" OrElse kw = "values") Then insertSource = True
            End If
            If t.Kind = "o"c AndAlso t.Text = "(" Then depth += 1
            If t.Kind = "o"c AndAlso t.Text = ")" Then depth -= 1
            cur.Add(t)
            If t.Kind <> "w"c Then prev = Word(t)
        Next
        If kind <> "" Then result.Add(cur)
        Return result
    End Function

    ''' <summary>
    ''' Translates one batch. textParams names the parameters holding text; tables gives each
    ''' table's columns in order, each as {name, declared type}.
    ''' </summary>
    Public Function Translate(ByVal sql As String, ByVal textParams As ICollection(Of String), ByVal tables As Dictionary(Of String, List(Of String()))) As List(Of SqlStatement)
        Dim dateColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each cols As List(Of String()) In tables.Values
            For Each col As String() In cols
                If col(1).ToLowerInvariant.Contains("date") OrElse col(1).ToLowerInvariant.Contains("time") Then dateColumns.Add(col(0))
            Next
        Next
        Dim result As New List(Of SqlStatement)
        For Each st As List(Of SqlToken) In SplitStatements(Tokenize(sql))
            result.Add(TranslateStatement(st, textParams, tables, dateColumns))
        Next
        Return result
    End Function

    Private Function TranslateStatement(ByVal ts As List(Of SqlToken), ByVal textParams As ICollection(Of String), ByVal tables As Dictionary(Of String, List(Of String())), ByVal dateColumns As HashSet(Of String)) As SqlStatement
        Dim st As New SqlStatement
        ' Significant tokens only, so neighbours are found across spaces.
        Dim sig As New List(Of SqlToken)
        For Each t As SqlToken In ts
            If t.Kind <> "w"c Then sig.Add(t)
        Next
        Dim isText = Function(t As SqlToken) t IsNot Nothing AndAlso (t.Kind = "s"c OrElse (t.Kind = "p"c AndAlso textParams.Contains(Word(t))))
        Dim markDate = Sub(t As SqlToken)
                           If t Is Nothing Then Exit Sub
                           If t.Kind = "s"c Then t.Text = "'" & ToIsoDate(t.Text.Substring(1, t.Text.Length - 2).Replace("''", "'")) & "'"
                           If t.Kind = "p"c Then st.DateParams.Add(Word(t))
                       End Sub
        Dim isDateColumn = Function(t As SqlToken) t IsNot Nothing AndAlso t.Kind = "i"c AndAlso dateColumns.Contains(t.Text.Trim(""""c))
        Dim limits As New Dictionary(Of SqlToken, String)
        Dim k As Integer
        For k = 0 To sig.Count - 1
            Dim t As SqlToken = sig(k)
            Dim before As SqlToken = If(k > 0, sig(k - 1), Nothing)
            Dim after As SqlToken = If(k + 1 < sig.Count, sig(k + 1), Nothing)
            Select Case t.Kind
                Case "i"c
                    Select Case Word(t)
                        Case "dbo"
                            If Word(after) = "." Then t.Text = "" : after.Text = ""
                        Case "getdate"
                            ' The replacement takes SQLite's local time to the millisecond. SQL
                            ' Server's getdate() result is a datetime rounded to 1/300 of a
                            ' second.
                            If Word(after) = "(" AndAlso k + 2 < sig.Count AndAlso sig(k + 2).Text = ")" Then
                                t.Text = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"
                                after.Text = "" : sig(k + 2).Text = ""
                            End If
                        Case "delete"
                            If Word(after) <> "from" Then t.Text &= " from"
                        Case "top"
                            If (Word(before) = "select" OrElse Word(before) = "distinct") AndAlso after IsNot Nothing Then
                                Dim count As SqlToken = after
                                t.Text = ""
                                If count.Text = "(" AndAlso k + 3 < sig.Count Then
                                    count.Text = "" : sig(k + 3).Text = ""
                                    count = sig(k + 2)
                                End If
                                limits(t) = count.Text
                                count.Text = ""
                            End If
                    End Select
                Case "v"c
                    ' last_insert_rowid() gives the rowid of the last insert on this SQLite
                    ' connection, even for a table with no identity column. SQL Server's
                    ' @@IDENTITY is NULL when no identity value was inserted.
                    If Word(t) = "@@identity" Then t.Text = "last_insert_rowid()"
                Case "p"c
                    t.Text = Word(t)
                Case "o"c
                    If t.Text = "+" AndAlso (isText(before) OrElse isText(after)) Then t.Text = "||"
                    ' Date text is converted only when it stands directly beside a date column
                    ' across one of these operators. A date literal used with BETWEEN or IN, or
                    ' compared with a column wrapped in a function, stays as written and is
                    ' compared as plain text, whereas SQL Server converts it to datetime.
                    If Array.IndexOf(comparisons, t.Text) >= 0 Then
                        If isDateColumn(before) Then markDate(after)
                        If isDateColumn(after) Then markDate(before)
                    End If
            End Select
        Next
        If Word(sig(0)) = "insert" Then MarkInsertDates(sig, tables, markDate)
        NameColumnsAsWritten(sig)

        ' Each TOP becomes a LIMIT at the end of its own select, or of the subquery holding it.
        Dim sb As New StringBuilder
        Dim open As New Stack(Of String)
        open.Push("")
        For Each t As SqlToken In ts
            If limits.ContainsKey(t) Then
                Dim tail As String = open.Pop()
                open.Push(" LIMIT " & limits(t) & tail)
            End If
            If t.Kind = "o"c AndAlso t.Text = "(" Then open.Push("")
            If t.Kind = "o"c AndAlso t.Text = ")" AndAlso open.Count > 1 Then sb.Append(open.Pop())
            sb.Append(t.Text)
        Next
        sb.Append(open.Pop())
        st.Text = sb.ToString
        Return st
    End Function

    ''' <summary>
    ''' SQL Server names a result column that is a plain column reference as the query writes it
    ''' (p.FACode gives "FACode"); SQLite takes the spelling of the column's definition.
    ''' </summary>
    Private Sub NameColumnsAsWritten(ByVal sig As List(Of SqlToken))
        Dim live As List(Of SqlToken) = sig.FindAll(Function(t) t.Text <> "")
        Dim k As Integer = live.FindIndex(Function(t) Word(t) = "select")
        If k < 0 Then Exit Sub
        k += 1
        If k < live.Count AndAlso (Word(live(k)) = "distinct" OrElse Word(live(k)) = "all") Then k += 1
        Dim item As New List(Of SqlToken)
        Dim depth As Integer = 0
        While k <= live.Count
            Dim t As SqlToken = If(k < live.Count, live(k), Nothing)
            If t IsNot Nothing AndAlso t.Text = "(" Then depth += 1
            If t IsNot Nothing AndAlso t.Text = ")" Then depth -= 1
            If t Is Nothing OrElse depth < 0 OrElse (depth = 0 AndAlso (t.Text = "," OrElse Array.IndexOf({"from", "where", "order", "group", "union", "into"}, Word(t)) >= 0)) Then
                Dim simple As Boolean = item.Count = 1 OrElse (item.Count = 3 AndAlso item(1).Text = ".")
                If simple AndAlso RegularExpressions.Regex.IsMatch(item(item.Count - 1).Text, "^""?\w+""?$") Then
                    Dim last As SqlToken = item(item.Count - 1)
                    last.Text &= " AS """ & last.Text.Trim(""""c) & """"
                End If
                If t Is Nothing OrElse t.Text <> "," Then Exit While
                item.Clear()
            Else
                item.Add(t)
            End If
            k += 1
        End While
    End Sub

    ''' <summary>
    ''' INSERT INTO T (columns) SELECT/VALUES values: a value put into a datetime column is a date.
    ''' </summary>
    Private Sub MarkInsertDates(ByVal sig As List(Of SqlToken), ByVal tables As Dictionary(Of String, List(Of String())), ByVal markDate As Action(Of SqlToken))
        Dim live As List(Of SqlToken) = sig.FindAll(Function(t) t.Text <> "")
        Dim k As Integer = 1
        If k < live.Count AndAlso Word(live(k)) = "into" Then k += 1
        If k >= live.Count Then Exit Sub
        Dim table As String = live(k).Text.Trim(""""c)
        k += 1
        Dim columns As New List(Of String)
        If k < live.Count AndAlso live(k).Text = "(" Then
            k += 1
            While k < live.Count AndAlso live(k).Text <> ")"
                If live(k).Kind = "i"c Then columns.Add(live(k).Text.Trim(""""c))
                k += 1
            End While
            k += 1
        ElseIf tables.ContainsKey(table) Then
            For Each col As String() In tables(table)
                columns.Add(col(0))
            Next
        End If
        If k >= live.Count OrElse Not tables.ContainsKey(table) Then Exit Sub
        If Word(live(k)) = "values" Then k += 1
        k += 1
        Dim values As New List(Of List(Of SqlToken))
        values.Add(New List(Of SqlToken))
        Dim depth As Integer = 0
        While k < live.Count
            Dim t As SqlToken = live(k)
            If t.Text = "(" Then depth += 1
            If t.Text = ")" Then depth -= 1
            If depth < 0 OrElse (depth = 0 AndAlso t.Kind = "i"c AndAlso Array.IndexOf({"from", "where", "group", "order", "union"}, Word(t)) >= 0) Then Exit While
            If depth = 0 AndAlso t.Text = "," Then
                values.Add(New List(Of SqlToken))
            Else
                values(values.Count - 1).Add(t)
            End If
            k += 1
        End While
        For v As Integer = 1 To Math.Min(values.Count, columns.Count)
            Dim name As String = columns(v - 1)
            Dim col As String() = tables(table).Find(Function(c) c(0).Equals(name, StringComparison.OrdinalIgnoreCase))
            If col IsNot Nothing AndAlso values(v - 1).Count = 1 AndAlso (col(1).ToLowerInvariant.Contains("date") OrElse col(1).ToLowerInvariant.Contains("time")) Then
                markDate(values(v - 1)(0))
            End If
        Next
    End Sub
End Module
