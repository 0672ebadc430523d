Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' The weighing station under test: the SQL Server stand-in started once on its own port and data
''' folder, and a fresh working folder (Config.xml pointing at it, myDB.s3db) for each start of the
''' program, which starts as My.Application starts it, through its default MainPage.
''' </summary>
Public Module Station
    Public Const Port As Integer = 14330
    Public ReadOnly Output As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Root As String = Path.GetFullPath(Path.Combine(Output, "..", "..", "..", ".."))
    Public ReadOnly Stubs As String = Path.Combine(Root, "stubs")
    Public WorkDir As String
    Private server As Process
    Private ReadOnly helpers As New List(Of Process)

    Public Function StubProgram(ByVal name As String) As String
        Return Path.Combine(Stubs, name, "bin", New DirectoryInfo(Output).Parent.Name, "net48", name & ".exe")
    End Function

    Public Sub EnsureServer()
        If server IsNot Nothing Then Exit Sub
        Dim data As String = Path.Combine(Path.GetTempPath(), "quanoria-tests-data")
        If Directory.Exists(data) Then Directory.Delete(data, True)
        server = Process.Start(New ProcessStartInfo("mono", """" & StubProgram("SqlServer") & """ " & Port & " """ & data & """") With {.UseShellExecute = False})
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", Port)
                End Using
                Exit Sub
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Function Connection(ByVal database As String) As String
        Return "Server=127.0.0.1," & Port & ";uid=sa;pwd=x;database=" & database
    End Function

    Public Function Query(ByVal database As String, ByVal sql As String, ParamArray values As Object()) As DataTable
        EnsureServer()
        Dim da As New SqlDataAdapter(sql, Connection(database))
        For i As Integer = 1 To values.Length
            da.SelectCommand.Parameters.AddWithValue("@p" & i, values(i - 1))
        Next
        Dim dt As New DataTable
        da.Fill(dt)
        Return dt
    End Function

    ''' <summary>Empties every table of both databases, so each test starts from no rows.</summary>
    Public Sub ClearTables()
        For Each t As String In {"Ripper_CigWeigher", "Ripper_Config", "Ripper_Resource", "Ripper_ItemCodeCF", "Ripper_RejectTipe", "Ripper_TipeCF", "Ripper_DeleteHistory"}
            Query("Ripper", "delete from " & t)
        Next
        Query("FGHS", "delete from cigcode delete from pohistory")
    End Sub

    ''' <summary>A fresh working folder: the shipped Config.xml aimed at the stand-in's port, and myDB.s3db.</summary>
    Public Sub NewWorkDir()
        StopHelpers()
        WorkDir = Path.Combine(Path.GetTempPath(), "quanoria-tests-work")
        If Directory.Exists(WorkDir) Then Directory.Delete(WorkDir, True)
        Directory.CreateDirectory(WorkDir)
        File.WriteAllText(Path.Combine(WorkDir, "Config.xml"), File.ReadAllText(Path.Combine(Output, "Config.xml")).Replace(">127.0.0.1<", ">127.0.0.1," & Port & "<"))
        File.Copy(Path.Combine(Output, "myDB.s3db"), Path.Combine(WorkDir, "myDB.s3db"))
        Directory.SetCurrentDirectory(WorkDir)
    End Sub

    ''' <summary>
    ''' Starts the program in a fresh working folder with this computer registered on the given COM
    ''' port, and picks the mode button captioned mode in the mode picker.
    ''' </summary>
    Public Function Start(ByVal mode As String, Optional ByVal comPort As Integer = 1, Optional ByVal prepare As Action = Nothing) As MainPage
        EnsureServer()
        ClearTables()
        NewWorkDir()
        Query("Ripper", "insert into Ripper_Config (ComputerName, WeigherPort, BeratDos) values (@p1, @p2, 16)", Environment.MachineName, comPort)
        If prepare IsNot Nothing Then prepare()
        PickMode(mode)
        Dim main As MainPage = QuanoRia.My.MyProject.Forms.MainPage
        main.Show()
        Return main
    End Function

    Public Sub PickMode(ByVal mode As String)
        Answer(Of QuanoRia.Mode)(Sub(m) FindControls(Of Button)(m).Find(Function(b) b.Text = mode).PerformClick())
    End Sub

    ''' <summary>The scale stand-in on COM1 of the working folder, reading its weight from scale.txt there.</summary>
    Public Sub ScaleStandIn(ByVal reading As String)
        File.WriteAllText(Path.Combine(WorkDir, "scale.txt"), reading)
        Helper("socat", "PTY,link=" & WorkDir & "/COM1,raw,echo=0 ""EXEC:mono " & StubProgram("Scale") & " " & WorkDir & "/scale.txt""", Path.Combine(WorkDir, "COM1"))
    End Sub

    ''' <summary>PrinterConfig.xml as Set Printer writes it, naming the cups-pdf queue.</summary>
    Public Sub UsePdfPrinter()
        File.WriteAllText(Path.Combine(WorkDir, "PrinterConfig.xml"), "<NewDataSet><Table1><Column1>PDF</Column1></Table1></NewDataSet>")
    End Sub

    ''' <summary>Runs a helper program (socat) for the length of one test.</summary>
    Public Sub Helper(ByVal file As String, ByVal args As String, ByVal waitFor As String)
        helpers.Add(Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False}))
        For i As Integer = 1 To 100
            If IO.File.Exists(waitFor) Then Exit Sub
            Threading.Thread.Sleep(50)
        Next
    End Sub

    Public Sub StopAll()
        StopHelpers()
        If server IsNot Nothing Then server.Kill()
        server = Nothing
    End Sub

    Private Sub StopHelpers()
        For Each p As Process In helpers
            Try
                p.Kill()
                p.WaitForExit(2000)
            Catch ex As Exception
            End Try
        Next
        helpers.Clear()
    End Sub
End Module
