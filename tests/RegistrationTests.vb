Imports System.IO
Imports Brinolin.Admin.Registration
Imports Brinolin.Registration
Imports Microsoft.Win32

' The trial count and registration as Main.vb and frmRegistration use them, and the launcher's update check.
' The count lives in the user's registry; each test starts without it and puts back what was there.
Public Class RegistrationTests
    Implements IDisposable

    Private Const RegPath As String = "SOFTWARE\Brinolin\Claudia"
    Private ReadOnly _saved As Object
    Private ReadOnly _keyExisted As Boolean = Registry.CurrentUser.OpenSubKey("SOFTWARE\Brinolin") IsNot Nothing

    Public Sub New()
        Using key = Registry.CurrentUser.CreateSubKey(RegPath)
            _saved = key.GetValue("TimeLeft")
            key.DeleteValue("TimeLeft", False)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using key = Registry.CurrentUser.CreateSubKey(RegPath)
            If _saved Is Nothing Then key.DeleteValue("TimeLeft", False) Else key.SetValue("TimeLeft", _saved)
        End Using
        If Not _keyExisted Then Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\Brinolin")
    End Sub

    ' The first unregistered start finds no count and sets 20 (Main.vb).
    <Fact>
    Public Sub FreshStoreStartsAtTwenty()
        Dim o As New TrialAndRegistration
        Assert.False(o.ExistsTimeLeft)
        If Not o.ExistsTimeLeft Then o.SetTimeLeft(20)
        Assert.True(New TrialAndRegistration().ExistsTimeLeft)
        Assert.Equal(20, New TrialAndRegistration().GetTimeLeft)
    End Sub

    ' Each Evaluate uses up one start (a new instance each time, as frmRegistration does); at 0 it stays 0.
    <Fact>
    Public Sub ReduceTimeLeftCountsDownToZero()
        Call New TrialAndRegistration().SetTimeLeft(20)
        For i As Integer = 19 To 0 Step -1
            Call New TrialAndRegistration().ReduceTimeLeft()
            Assert.Equal(i, New TrialAndRegistration().GetTimeLeft)
        Next
        Call New TrialAndRegistration().ReduceTimeLeft()
        Assert.Equal(0, New TrialAndRegistration().GetTimeLeft)
        Assert.True(New TrialAndRegistration().ExistsTimeLeft)
    End Sub

    ' The licence server cannot be reached: every registration is refused and nobody is licensed.
    <Fact>
    Public Sub RegisterRefuses()
        Dim o As New TrialAndRegistration
        Assert.False(o.Register("user", "password"))
        Assert.False(o.IsRegistered)
        Assert.Null(o.GetUserId)
        Assert.False(New TrialAndRegistration().IsRegistered)
    End Sub

    ' A file whose manifest version is higher than the local assembly's is fetched; an equal one is left; a file
    ' that cannot be replaced is not counted as fetched.
    <Fact>
    Public Sub CheckVersionFetchesNewerFileAndLeavesEqual()
        Dim exe As String = GetType(VersionControl).Assembly.Location
        Dim dest As String = Path.GetDirectoryName(exe)
        Dim v As Version = GetType(VersionControl).Assembly.GetName().Version
        Dim server As String = Path.Combine(Path.GetTempPath(), "update-" & Guid.NewGuid().ToString("N"))
        Dim newer As String = Path.Combine(dest, "RegTestNewer.dll"), equal As String = Path.Combine(dest, "RegTestEqual.dll")
        Dim locked As String = Path.Combine(dest, "RegTestLocked.dll")
        Try
            Directory.CreateDirectory(Path.Combine(server, "UpdateServer", "Files"))
            File.WriteAllText(Path.Combine(server, "UpdateServer", "VersionControl.aspx"),
                "<XML><files><file name=""RegTestNewer.dll"" version=""" & New Version(v.Major, v.Minor, v.Build, v.Revision + 1).ToString() & """/>" &
                "<file name=""RegTestEqual.dll"" version=""" & v.ToString() & """/>" &
                "<file name=""RegTestLocked.dll"" version=""1.0.0.0""/></files><updatemessage message=""""/></XML>")
            File.WriteAllText(Path.Combine(server, "UpdateServer", "Files", "RegTestNewer.dll"), "new")
            File.WriteAllText(Path.Combine(server, "UpdateServer", "Files", "RegTestEqual.dll"), "new")
            File.WriteAllText(Path.Combine(server, "UpdateServer", "Files", "RegTestLocked.dll"), "new")
            File.Copy(exe, newer, True)
            File.Copy(exe, equal, True)
            Directory.CreateDirectory(locked)
            Environment.SetEnvironmentVariable("BRINOLIN_UPDATE_SERVER", New Uri(server).AbsoluteUri)
            Dim vc As New VersionControl, items As Integer, fetched As New List(Of Integer)
            AddHandler vc.BeforeDownLoad, Sub(s, e) items = e.NoOfDownLoadItems
            AddHandler vc.ItemDownLoaded, Sub(s, e) fetched.Add(e.CurrentDownLoadItemIndex)
            vc.CheckVersion()
            Assert.Equal(3, items)
            Assert.Equal({1}, fetched)
            Assert.Equal("new", File.ReadAllText(newer))
            Assert.Equal(File.ReadAllBytes(exe), File.ReadAllBytes(equal))
        Finally
            Environment.SetEnvironmentVariable("BRINOLIN_UPDATE_SERVER", Nothing)
            File.Delete(newer)
            File.Delete(equal)
            If Directory.Exists(locked) Then Directory.Delete(locked)
            File.Delete(locked & ".temp")
            If Directory.Exists(server) Then Directory.Delete(server, True)
        End Try
    End Sub

End Class
