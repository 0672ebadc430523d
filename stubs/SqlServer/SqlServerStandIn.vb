' SQL Server stand-in for QuanoRia (not Microsoft SQL Server). No SQL Server can be had on this
' machine, so this small TDS 7.4 listener on 127.0.0.1 takes the logins, SQL batches and
' sp_executesql calls that the real SqlClient sends, and hands every statement on to SQLite: one
' data file per database name, created from the schema file of that name (<Database>.sql beside
' this program) when missing or empty. Results go back as typed columns, SQLite errors as SQL errors.
' No sign-in check: every login is accepted. Start: mono SqlServer.exe [port] [data folder]
Imports System.Data.SQLite
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module SqlServerStandIn
    Public DataFolder As String
    Public ReadOnly DatabaseLocks As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Sub Main(ByVal args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 1433)
        DataFolder = Path.GetFullPath(If(args.Length > 1, args(1), "data"))
        Directory.CreateDirectory(DataFolder)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & port & ", data in " & DataFolder)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New TdsSession(client)
            Dim worker As New Thread(AddressOf session.Run)
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub
End Module

Public Class TdsSession
    ReadOnly client As TcpClient
    ReadOnly stream As NetworkStream
    Dim packetSize As Integer = 4096
    Dim packetId As Byte = 1
    Dim db As SQLiteConnection
    Dim dbLock As Object = New Object

    Public Sub New(ByVal client As TcpClient)
        Me.client = client
        stream = client.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim msgType As Integer
                Dim payload As Byte() = ReadMessage(msgType)
                If payload Is Nothing Then Exit Do
                Select Case msgType
                    Case &H12
                        SendPrelogin()
                    Case &H10
                        Login(payload)
                    Case &H1
                        Dim headers As Integer = BitConverter.ToInt32(payload, 0)
                        Execute(Encoding.Unicode.GetString(payload, headers, payload.Length - headers), New Dictionary(Of String, Object), False)
                    Case &H3
                        Rpc(payload)
                    Case &H6
                        Dim w As New TokenWriter
                        w.Done(&HFD, &H20, 0, 0)
                        Send(w.ToArray)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Finally
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

    Private Function ReadExact(ByVal count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim got As Integer = 0
        While got < count
            Dim n As Integer = stream.Read(buf, got, count - got)
            If n = 0 Then Return Nothing
            got += n
        End While
        Return buf
    End Function

    ''' <summary>Joins the packets of one message, up to the one marked end of message.</summary>
    Private Function ReadMessage(ByRef msgType As Integer) As Byte()
        Dim all As New MemoryStream
        Do
            Dim header As Byte() = ReadExact(8)
            If header Is Nothing Then Return Nothing
            msgType = header(0)
            Dim body As Byte() = ReadExact(header(2) * 256 + header(3) - 8)
            If body Is Nothing Then Return Nothing
            all.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return all.ToArray
        Loop
    End Function

    Private Sub Send(ByVal data As Byte())
        Dim pos As Integer = 0
        Do
            Dim size As Integer = Math.Min(packetSize - 8, data.Length - pos)
            Dim last As Boolean = pos + size >= data.Length
            Dim header As Byte() = {&H4, CByte(If(last, 1, 0)), CByte((size + 8) \ 256), CByte((size + 8) Mod 256), 0, 51, packetId, 0}
            packetId = CByte((packetId + 1) Mod 256)
            stream.Write(header, 0, 8)
            stream.Write(data, pos, size)
            pos += size
            If last Then Exit Do
        Loop
        stream.Flush()
    End Sub

    ''' <summary>Answers with encryption not supported, so the login and all after it stay plain.</summary>
    Private Sub SendPrelogin()
        Dim options As Byte()() = {New Byte() {15, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim ms As New MemoryStream
        Dim offset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            ms.Write(New Byte() {CByte(i), CByte(offset \ 256), CByte(offset Mod 256), 0, CByte(options(i).Length)}, 0, 5)
            offset += options(i).Length
        Next
        ms.WriteByte(&HFF)
        For Each opt As Byte() In options
            ms.Write(opt, 0, opt.Length)
        Next
        Send(ms.ToArray)
    End Sub

    Private Sub Login(ByVal payload As Byte())
        Dim asked As Integer = BitConverter.ToInt32(payload, 8)
        Dim dbName As String = Encoding.Unicode.GetString(payload, BitConverter.ToUInt16(payload, 68), BitConverter.ToUInt16(payload, 70) * 2)
        If dbName = "" Then dbName = "master"
        OpenDatabase(dbName)
        Dim w As New TokenWriter
        w.EnvChange(1, w.BVarchar(dbName), w.BVarchar("master"))
        w.EnvChange(7, New Byte() {5}.Concat(TokenWriter.Collation).ToArray, New Byte() {0})
        Dim size As Integer = If(asked >= 512 AndAlso asked <= 32767, asked, 4096)
        w.EnvChange(4, w.BVarchar(size.ToString), w.BVarchar(packetSize.ToString))
        Dim name As Byte() = w.BVarchar("SQL Server stand-in")
        w.Bytes(&HAD)
        w.WriteUShort(1 + 4 + name.Length + 4)
        w.Bytes(1, &H74, 0, 0, 4)
        w.Bytes(name)
        w.Bytes(15, 0, 7, 208)
        w.Done(&HFD, 0, 0, 0)
        Send(w.ToArray)
        packetSize = size
    End Sub

    Private Sub OpenDatabase(ByVal name As String)
        SyncLock DatabaseLocks
            If Not DatabaseLocks.ContainsKey(name) Then DatabaseLocks(name) = New Object
            dbLock = DatabaseLocks(name)
            db = New SQLiteConnection("Data Source=" & Path.Combine(DataFolder, name & ".s3db") & ";Version=3;")
            db.Open()
            Dim schema As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name & ".sql")
            Dim isNew As Boolean
            Using cmd As New SQLiteCommand("select count(*) from sqlite_master", db)
                isNew = CLng(cmd.ExecuteScalar()) = 0
            End Using
            If isNew AndAlso IO.File.Exists(schema) Then
                Using cmd As New SQLiteCommand(IO.File.ReadAllText(schema), db)
                    cmd.ExecuteNonQuery()
                End Using
            End If
        End SyncLock
    End Sub

    ''' <summary>sp_executesql: the statement, the declarations, then the named values.</summary>
    Private Sub Rpc(ByVal payload As Byte())
        Dim r As New BinaryReader(New MemoryStream(payload))
        r.BaseStream.Position = BitConverter.ToInt32(payload, 0)
        Dim nameLength As Integer = r.ReadUInt16()
        Dim proc As String
        If nameLength = &HFFFF Then
            proc = "#" & r.ReadUInt16()
        Else
            proc = Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2))
        End If
        r.ReadUInt16()
        Dim values As New List(Of Object)
        Dim names As New List(Of String)
        Try
            While r.BaseStream.Position < payload.Length
                names.Add(Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2)).ToLowerInvariant)
                r.ReadByte()
                values.Add(TypedValue.Read(r))
            End While
            ' Only sp_executesql, sent either by name or as procedure ID 10, is run here. Any
            ' other stored procedure call ends with a "Could not find stored procedure" error,
            ' whereas SQL Server runs any procedure that exists.
            If proc <> "#10" AndAlso proc.ToLowerInvariant <> "sp_executesql" Then Throw New NotSupportedException("Could not find stored procedure '" & proc & "'.")
        Catch ex As Exception
            Dim w As New TokenWriter
            w.SqlError(ex.Message)
            w.Done(&HFE, 2, 0, 0)
            Send(w.ToArray)
            Exit Sub
        End Try
        Dim params As New Dictionary(Of String, Object)
        ' Index 0 holds the statement and index 1 the declaration text, and the types in that text
        ' are ignored. Each value keeps the type its TYPE_INFO gave it, unlike SQL Server, which
        ' converts every value to the type the declaration names.
        For i As Integer = 2 To values.Count - 1
            params(names(i)) = values(i)
        Next
        Execute(CStr(values(0)), params, True)
    End Sub

    Private Function ReadTables() As Dictionary(Of String, List(Of String()))
        Dim tables As New Dictionary(Of String, List(Of String()))(StringComparer.OrdinalIgnoreCase)
        Using cmd As New SQLiteCommand("select name from sqlite_master where type='table'", db)
            Using r As SQLiteDataReader = cmd.ExecuteReader()
                While r.Read()
                    tables(r.GetString(0)) = New List(Of String())
                End While
            End Using
        End Using
        For Each table As String In tables.Keys
            Using cmd As New SQLiteCommand("pragma table_info(""" & table & """)", db)
                Using r As SQLiteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        tables(table).Add(New String() {r.GetString(1), r.GetString(2)})
                    End While
                End Using
            End Using
        Next
        Return tables
    End Function

    Private Shared Function SqliteValue(ByVal v As Object, ByVal isDate As Boolean) As Object
        If v Is Nothing OrElse v Is DBNull.Value Then Return DBNull.Value
        If TypeOf v Is DateTime Then Return CDate(v).ToString(IsoDate, CultureInfo.InvariantCulture)
        If TypeOf v Is Decimal Then Return CDbl(v)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Guid Then Return v.ToString
        If isDate AndAlso TypeOf v Is String Then Return ToIsoDate(CStr(v))
        Return v
    End Function

    ''' <summary>
    ''' Runs each statement of the batch in turn; a SELECT answers with its rows, the others with
    ''' the rows they touched. The first error ends the batch.
    ''' </summary>
    Private Sub Execute(ByVal sql As String, ByVal params As Dictionary(Of String, Object), ByVal isRpc As Boolean)
        Dim w As New TokenWriter
        Dim doneToken As Integer = If(isRpc, &HFF, &HFD)
        Dim failed As Boolean = False
        SyncLock dbLock
            Try
                Dim textParams As New HashSet(Of String)
                For Each p As KeyValuePair(Of String, Object) In params
                    If TypeOf p.Value Is String Then textParams.Add(p.Key)
                Next
                Dim statements As List(Of SqlStatement) = Translate(sql, textParams, ReadTables())
                If statements.Count = 0 AndAlso Not isRpc Then w.Done(&HFD, 0, 0, 0)
                For i As Integer = 1 To statements.Count
                    Dim st As SqlStatement = statements(i - 1)
                    Dim more As Integer = If(i < statements.Count OrElse isRpc, 1, 0)
                    Using cmd As New SQLiteCommand(st.Text, db)
                        For Each p As KeyValuePair(Of String, Object) In params
                            If RegularExpressions.Regex.IsMatch(st.Text, p.Key & "\b") Then
                                cmd.Parameters.AddWithValue(p.Key, SqliteValue(p.Value, st.DateParams.Contains(p.Key)))
                            End If
                        Next
                        Using r As SQLiteDataReader = cmd.ExecuteReader()
                            If r.FieldCount > 0 Then
                                Dim rows As Integer = w.ResultSet(r)
                                w.Done(doneToken, &H10 Or more, &HC1, rows)
                            Else
                                w.Done(doneToken, &H10 Or more, &HC3, Math.Max(r.RecordsAffected, 0))
                            End If
                        End Using
                    End Using
                Next
            Catch ex As Exception
                ' Any SQLite error ends the whole batch and the statements after it never run. SQL
                ' Server, by contrast, goes on with the rest of the batch after most
                ' statement-level errors.
                w.SqlError(ex.Message)
                failed = True
            End Try
        End SyncLock
        If isRpc Then
            w.Bytes(&H79)
            w.WriteInt(If(failed, 1, 0))
            w.Done(&HFE, If(failed, 2, 0), 0, 0)
        ElseIf failed Then
            w.Done(&HFD, 2, 0, 0)
        End If
        Send(w.ToArray)
    End Sub
End Class

''' <summary>The values of an RPC call, as the TYPE_INFO before each says.</summary>
Public Module TypedValue
    Public Function Read(ByVal r As BinaryReader) As Object
        Dim type As Byte = r.ReadByte()
        Select Case type
            Case &H26, &H68, &H6D, &H6F, &H24
                r.ReadByte()
                Dim len As Integer = r.ReadByte()
                If len = 0 Then Return DBNull.Value
                Dim b As Byte() = r.ReadBytes(len)
                Select Case type
                    Case &H26
                        Select Case len
                            Case 1 : Return CInt(b(0))
                            Case 2 : Return BitConverter.ToInt16(b, 0)
                            Case 4 : Return BitConverter.ToInt32(b, 0)
                            Case Else : Return BitConverter.ToInt64(b, 0)
                        End Select
                    Case &H68 : Return b(0) <> 0
                    Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H24 : Return New Guid(b)
                    Case Else
                        If len = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) * 10 / 3.0))
                End Select
            Case &H6A, &H6C
                r.ReadByte() : r.ReadByte()
                Dim scale As Byte = r.ReadByte()
                Dim len As Integer = r.ReadByte()
                If len = 0 Then Return DBNull.Value
                Dim positive As Boolean = r.ReadByte() = 1
                Dim b(15) As Byte
                r.ReadBytes(len - 1).CopyTo(b, 0)
                Return New Decimal(BitConverter.ToInt32(b, 0), BitConverter.ToInt32(b, 4), BitConverter.ToInt32(b, 8), Not positive, scale)
            Case &HE7, &HEF, &HA7, &HAF
                Dim maxLen As Integer = r.ReadUInt16()
                r.ReadBytes(5)
                Dim b As Byte() = VarBytes(r, maxLen)
                If b Is Nothing Then Return DBNull.Value
                If type = &HE7 OrElse type = &HEF Then Return Encoding.Unicode.GetString(b)
                Return Encoding.GetEncoding(1252).GetString(b)
            Case &HA5, &HAD
                Dim b As Byte() = VarBytes(r, r.ReadUInt16())
                If b Is Nothing Then Return DBNull.Value
                Return b
            Case Else
                ' Parameter types without a case above end the call with an error, though SQL
                ' Server accepts them. Examples are date, time, datetime2 and money.
                Throw New NotSupportedException("Parameter type 0x" & type.ToString("X2") & " is not served by the stand-in.")
        End Select
    End Function

    Private Function VarBytes(ByVal r As BinaryReader, ByVal maxLen As Integer) As Byte()
        If maxLen <> &HFFFF Then
            Dim len As Integer = r.ReadUInt16()
            If len = &HFFFF Then Return Nothing
            Return r.ReadBytes(len)
        End If
        If r.ReadUInt64() = UInt64.MaxValue Then Return Nothing
        Dim all As New MemoryStream
        Do
            Dim chunk As Integer = CInt(r.ReadUInt32())
            If chunk = 0 Then Exit Do
            all.Write(r.ReadBytes(chunk), 0, chunk)
        Loop
        Return all.ToArray
    End Function
End Module

''' <summary>Builds the token stream of a reply.</summary>
Public Class TokenWriter
    ' SQL_Latin1_General_CP1_CI_AS: LCID 0409, case-insensitive, sort order 52 (code page 1252).
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    ReadOnly ms As New MemoryStream

    Public Function ToArray() As Byte()
        Return ms.ToArray
    End Function
    Public Sub Bytes(ParamArray b As Byte())
        ms.Write(b, 0, b.Length)
    End Sub
    Public Sub WriteUShort(ByVal v As Integer)
        Bytes(BitConverter.GetBytes(CUShort(v)))
    End Sub
    Public Sub WriteInt(ByVal v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Public Function BVarchar(ByVal s As String) As Byte()
        Return New Byte() {CByte(s.Length)}.Concat(Encoding.Unicode.GetBytes(s)).ToArray
    End Function

    Public Sub EnvChange(ByVal type As Byte, ByVal newValue As Byte(), ByVal oldValue As Byte())
        Bytes(&HE3)
        WriteUShort(1 + newValue.Length + oldValue.Length)
        Bytes(type)
        Bytes(newValue)
        Bytes(oldValue)
    End Sub

    Public Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal command As Integer, ByVal rows As Long)
        Bytes(CByte(token))
        WriteUShort(status)
        WriteUShort(command)
        Bytes(BitConverter.GetBytes(rows))
    End Sub

    Public Sub SqlError(ByVal message As String)
        Dim server As Byte() = BVarchar("QuanoRia stand-in")
        Dim text As Byte() = Encoding.Unicode.GetBytes(message)
        Bytes(&HAA)
        WriteUShort(4 + 1 + 1 + 2 + text.Length + server.Length + 1 + 4)
        ' Every error goes out with number 50000, class 16 and state 1, carrying SQLite's message
        ' text, whatever failed. A client that checks SqlException.Number (for example 2627 for a
        ' duplicate key) therefore sees 50000 here, unlike SQL Server, which sends the specific
        ' number.
        WriteInt(50000)
        Bytes(1, 16)
        WriteUShort(message.Length)
        Bytes(text)
        Bytes(server)
        Bytes(0)
        WriteInt(1)
    End Sub

    ''' <summary>
    ''' Column types follow the declared type (int, decimal, datetime, else text); a column that is
    ''' an expression takes the type of its values.
    ''' </summary>
    Public Function ResultSet(ByVal r As SQLiteDataReader) As Integer
        Dim rows As New List(Of Object())
        While r.Read()
            Dim row(r.FieldCount - 1) As Object
            For i As Integer = 0 To r.FieldCount - 1
                Try
                    row(i) = r.GetValue(i)
                Catch ex As FormatException
                    row(i) = r.GetString(i)
                End Try
            Next
            rows.Add(row)
        End While
        Dim kinds(r.FieldCount - 1) As String
        Dim scales(r.FieldCount - 1) As Integer
        Bytes(&H81)
        WriteUShort(r.FieldCount)
        For i As Integer = 0 To r.FieldCount - 1
            Dim declared As String = ""
            Try
                declared = r.GetDataTypeName(i).ToLowerInvariant
            Catch ex As Exception
            End Try
            Dim col As Integer = i
            Dim values = rows.Select(Function(x) x(col)).Where(Function(v) v IsNot Nothing AndAlso v IsNot DBNull.Value).ToList
            ' Only six column types ever go back: int, bigint, float, decimal with precision 38,
            ' datetime and nvarchar(8000). A column declared bit holding 1 is read as a Long and
            ' becomes int, so the client gets an Int32 where SQL Server would give a Boolean. A
            ' varchar or char column comes back as nvarchar.
            Dim kind As String = "nvarchar"
            If declared.Contains("int") Then
                kind = "int"
            ElseIf declared.Contains("dec") OrElse declared.Contains("numeric") OrElse declared.Contains("money") Then
                kind = "decimal"
            ElseIf declared.Contains("date") OrElse declared.Contains("time") Then
                kind = "datetime"
            ElseIf declared.Contains("real") OrElse declared.Contains("floa") OrElse declared.Contains("doub") Then
                kind = "float"
            ElseIf Not declared.Contains("char") AndAlso Not declared.Contains("text") AndAlso values.Count > 0 Then
                If values.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer) Then
                    kind = "int"
                ElseIf values.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Double) Then
                    kind = "float"
                ElseIf values.All(Function(v) TypeOf v Is Decimal) Then
                    kind = "decimal"
                ElseIf values.All(Function(v) TypeOf v Is DateTime) Then
                    kind = "datetime"
                End If
            End If
            If kind = "int" AndAlso values.Any(Function(v) Convert.ToInt64(v) > Integer.MaxValue OrElse Convert.ToInt64(v) < Integer.MinValue) Then kind = "bigint"
            If kind = "decimal" Then
                Dim m = RegularExpressions.Regex.Match(declared, ",\s*(\d+)")
                scales(i) = If(m.Success, CInt(m.Groups(1).Value), values.Select(Function(v) (Decimal.GetBits(Convert.ToDecimal(v))(3) >> 16) And 255).DefaultIfEmpty(0).Max)
            End If
            kinds(i) = kind
            WriteInt(0)
            WriteUShort(1)
            Select Case kind
                Case "int" : Bytes(&H26, 4)
                Case "bigint" : Bytes(&H26, 8)
                Case "float" : Bytes(&H6D, 8)
                Case "decimal" : Bytes(&H6A, 17, 38, CByte(scales(i)))
                Case "datetime" : Bytes(&H6F, 8)
                Case Else
                    Bytes(&HE7)
                    WriteUShort(8000)
                    Bytes(Collation)
            End Select
            Bytes(BVarchar(r.GetName(i)))
        Next
        For Each row As Object() In rows
            Bytes(&HD1)
            For i As Integer = 0 To row.Length - 1
                WriteValue(kinds(i), scales(i), row(i))
            Next
        Next
        Return rows.Count
    End Function

    Private Sub WriteValue(ByVal kind As String, ByVal scale As Integer, ByVal v As Object)
        If v Is Nothing OrElse v Is DBNull.Value Then
            If kind = "nvarchar" Then WriteUShort(&HFFFF) Else Bytes(0)
            Exit Sub
        End If
        Select Case kind
            Case "int"
                Bytes(4)
                WriteInt(CInt(Convert.ToInt64(v)))
            Case "bigint"
                Bytes(8)
                Bytes(BitConverter.GetBytes(Convert.ToInt64(v)))
            Case "float"
                Bytes(8)
                Bytes(BitConverter.GetBytes(Convert.ToDouble(v)))
            Case "decimal"
                Dim d As Decimal = Decimal.Round(Convert.ToDecimal(v), scale)
                For s As Integer = 1 To scale
                    d *= 10
                Next
                Dim bits As Integer() = Decimal.GetBits(Decimal.Truncate(Math.Abs(d)))
                Bytes(17, CByte(If(d < 0, 0, 1)))
                WriteInt(bits(0)) : WriteInt(bits(1)) : WriteInt(bits(2)) : WriteInt(0)
            Case "datetime"
                Dim d As DateTime = If(TypeOf v Is DateTime, CDate(v), DateTime.Parse(CStr(v), CultureInfo.InvariantCulture))
                Bytes(8)
                WriteInt((d.Date - New DateTime(1900, 1, 1)).Days)
                ' The count of 1/300-second ticks is capped at the last tick of the day, so
                ' 23:59:59.999 stays on the same day. SQL Server's datetime would round that value
                ' up to 00:00:00.000 of the next day.
                WriteInt(CInt(Math.Min(Math.Round((d - d.Date).TotalMilliseconds * 0.3), 25919999)))
            Case Else
                Dim text As String = If(TypeOf v Is Double, CDbl(v).ToString(CultureInfo.InvariantCulture), Convert.ToString(v, CultureInfo.InvariantCulture))
                Dim b As Byte() = Encoding.Unicode.GetBytes(text)
                WriteUShort(b.Length)
                Bytes(b)
        End Select
    End Sub
End Class
