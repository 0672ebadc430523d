Imports System.Data.SQLite
Imports System.IO

''' <summary>
''' Every test class here is in the Station collection, so xUnit runs them one after another rather
''' than in parallel. They share the database and the work folder.
''' </summary>
<Collection("Station")>
Public Class ModeTests
    Private Shared Sub PrepareLists()
        ' Two reject types share a Deskripsi but differ in FACode, and the expected lists show
        ' Filter once.
        Query("Ripper", "insert into Ripper_RejectTipe (Deskripsi, FACode) values ('Filter', 'FA000000001') insert into Ripper_RejectTipe (Deskripsi, FACode) values ('Filter', 'FA000000002')")
        Query("Ripper", "insert into Ripper_TipeCF (Deskripsi, CF) values ('Kering', 'CF-01')")
        ' Ayakan and CF in the local SQLite config feed the tare, shown as tare 2 in RETURN AYAKAN
        ' and tare 3 in CF KURASAN.
        Using c As New SQLiteConnection("Data Source=" & Path.Combine(WorkDir, "myDB.s3db"))
            c.Open()
            Using cmd As New SQLiteCommand("update config set Ayakan='2', CF='3'", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' What each mode shows: chooser, link-up, FA code, PO/batch, tare, cut filler, type list (each
    ''' type once, "off" where it is disabled) and resource.
    ''' </summary>
    <Theory>
    <InlineData("SAPON", "-|LU|-|-|-|-|-|-")>
    <InlineData("CIGARETTE REJECT", "Choose Cig|LU|FA|PO Number|-|-|Tipe RS:Filter off|RS")>
    <InlineData("CF KURASAN", "Choose CF|LU|-|Batch|tare 3|-|Tipe:LES,NON LES|-")>
    <InlineData("RETURN AYAKAN", "Choose Cig|LU|FA|-|tare 2|CF|Tipe RS:Filter off|-")>
    <InlineData("MAKER", "Choose Cig|LU|-|Batch|-|-|Tipe:LES,NON LES|-")>
    <InlineData("OUTPUT", "Choose Cig|-|-|Batch|-|-|Tipe:LES,NON LES|-")>
    <InlineData("PACKER", "Choose Cig|LU|-|Batch|-|-|Tipe:LES,NON LES|-")>
    <InlineData("SPILLAGE FEEDER", "Choose CF|LU|-|Batch|-|-|Tipe CF:Kering off|-")>
    <InlineData("WINNOWER", "-|LU|-|-|-|-|-|-")>
    Public Sub EachModeShowsItsFields(ByVal mode As String, ByVal expected As String)
        Ui.Run(Sub()
                   Dim m As MainPage = Start(mode, prepare:=AddressOf PrepareLists)
                   Assert.Equal(expected, Shown(m))
                   ' The mode button names the mode the form started in.
                   Assert.Equal(mode, m.btMode.Text)
               End Sub)
    End Sub

    ''' <summary>
    ''' A mode picked after another one that disabled the type list sets its own list, enabled.
    ''' </summary>
    <Theory>
    <InlineData("CIGARETTE REJECT", "PACKER", "Choose Cig|LU|-|Batch|-|-|Tipe:LES,NON LES|-")>
    <InlineData("SPILLAGE FEEDER", "MAKER", "Choose Cig|LU|-|Batch|-|-|Tipe:LES,NON LES|-")>
    <InlineData("RETURN AYAKAN", "OUTPUT", "Choose Cig|-|-|Batch|-|-|Tipe:LES,NON LES|-")>
    Public Sub ModePickedAfterAnotherSetsItsOwnTypeList(ByVal before As String, ByVal mode As String, ByVal expected As String)
        Ui.Run(Sub()
                   Dim m As MainPage = Start(before, prepare:=AddressOf PrepareLists)
                   ' The mode answer is set up before the click that shows the picker.
                   PickMode(mode)
                   m.btMode.PerformClick()
                   Assert.Equal(expected, Shown(m))
               End Sub)
    End Sub

    ''' <summary>
    ''' Builds one token per field in a fixed order, with "-" for a hidden field. CIGARETTE REJECT,
    ''' for example, gives "Choose Cig|LU|FA|PO Number|-|-|Tipe RS:Filter off|RS". The type token
    ''' joins the label, the items and " off" when the list is disabled.
    ''' </summary>
    Private Shared Function Shown(ByVal m As MainPage) As String
        Return String.Join("|", {
            If(m.btChooseCode.Visible, m.btChooseCode.Text, "-"),
            If(m.txLinkUp.Visible, "LU", "-"),
            If(m.txFACode.Visible, "FA", "-"),
            If(m.txPONumber.Visible, m.lbPONumber.Text, "-"),
            If(m.txPengurang.Visible, "tare " & m.txPengurang.Text, "-"),
            If(m.txCutFiller.Visible, "CF", "-"),
            If(m.txTipe.Visible, m.lbTipe.Text & ":" & String.Join(",", m.txTipe.Items.Cast(Of String)) & If(m.txTipe.Enabled, "", " off"), "-"),
            If(m.txResource.Visible, "RS", "-")})
    End Function
End Class
