Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.IO
Imports System.Reflection
Public Class VersionControl


    ''' <summary>
    ''' Used only in the default server root when the environment variable is unset.
    ''' </summary>
    Private Const iPORT As Integer = 80

    ' The update server: BRINOLIN_UPDATE_SERVER names its root on this machine (an http URL, or a
    ' file URL of a folder laid out the same way); unset, it is this machine's web server.
    Private Shared Function UpdateServerRoot() As String
        Return If(Environment.GetEnvironmentVariable("BRINOLIN_UPDATE_SERVER"), "http://localhost:" & iPORT).TrimEnd("/"c)
    End Function
    Private Const sFILEPATH As String = "/UpdateServer/Files/"
    Private Const sPATH_XML As String = "/UpdateServer/VersionControl.aspx"
    Private Const sUSER_NAME As String = "YOUR_USER_NAME"
    Private Const sPASS As String = "YOUR_PASSWORD"
    Private Const sMESS_CAPTION As String = "Claudia Update"
    Private oArrFileList As New ArrayList

    ''' <summary>
    ''' This is the folder of the running executable with its trailing separator. For example,
    ''' C:\App\Setup.exe becomes C:\App\, and local versions are read and downloads written there.
    ''' </summary>
    Private sDEST_DIR As String = Assembly.GetExecutingAssembly.Location.Replace(Assembly.GetExecutingAssembly.GetName.Name & ".exe", "")
    Public Delegate Sub BeforeDownLoadEventHandler(ByVal sender As Object, ByVal e As DownLoadEventArgs)
    Public Delegate Sub AfterDownLoadEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub ItemDownLoadedEventHandler(ByVal sender As Object, ByVal e As DownLoadEventArgs)

    Public Event BeforeDownLoad As BeforeDownLoadEventHandler
    Public Event AfterDownLoad As AfterDownLoadEventHandler
    Public Event ItemDownLoaded As ItemDownLoadedEventHandler

    ''' <summary>
    ''' The check fetches the manifest, compares each listed file's version with the local copy, and
    ''' downloads newer ones in order. It raises BeforeDownLoad once, ItemDownLoaded after each
    ''' download, then AfterDownLoad.
    ''' </summary>
    Public Sub CheckVersion()

        Dim bGotNewVersion As Boolean
        Dim iCounter As Integer
        Dim ixxVal As Integer
        Dim oDoc As New XmlDocument()
        Dim xnVersionFile As XmlNode
        Dim xnFileList As XmlNode
        Dim iChildCount As Integer
        iCounter = 0
        Try


            Dim sXML As String = DownloadXML()
            oDoc.XmlResolver = Nothing
            oDoc.LoadXml(sXML)
            ' The manifest must have an XML root with a files element whose children carry name
            ' and version attributes. If files is missing this is Nothing, and the next line
            ' throws.
            xnFileList = oDoc.SelectSingleNode("XML/files")
            iChildCount = xnFileList.ChildNodes.Count

            ' The total counts every listed file, not only those that turn out newer, so the count
            ' passed later can stay below it.
            RaiseEvent BeforeDownLoad(Me, New DownLoadEventArgs(iChildCount, 0))

            Dim sServerFileVer As String
            Dim sCurrFileVer As String
            Dim sUpdateMessage As String

            For Each xnVersionFile In xnFileList.ChildNodes
                sServerFileVer = xnVersionFile.Attributes("version").Value
                sCurrFileVer = GetCurrentFileVersion(xnVersionFile.Attributes("name").Value)

                ' Local files that are missing or unreadable report "0.0", so any server version
                ' above that is downloaded. A version string without at least major.minor makes
                ' the Version constructor throw, which stops the remaining files.
                If New Version(sServerFileVer) > New Version(sCurrFileVer) Then
                    UpdateDownloadItem(xnVersionFile.Attributes("name").Value)
                    bGotNewVersion = True
                    iCounter = iCounter + 1
                    ' iCounter counts only updated files, so handlers see 1, 2, … up to the number
                    ' actually downloaded.
                    RaiseEvent ItemDownLoaded(Me, New DownLoadEventArgs(iChildCount, iCounter))

                End If
            Next
            ' This is raised only when every file was handled without an exception.
            RaiseEvent AfterDownLoad(Me, New EventArgs)
            ' A missing updatemessage element throws here after AfterDownLoad has already been
            ' raised, and the failure is mailed.
            sUpdateMessage = oDoc.SelectSingleNode("/XML/updatemessage").Attributes("message").Value
        Catch ex As Exception
            ' Failures are mailed, not rethrown, so CheckVersion always returns normally to its
            ' caller.
            ErrorHandler.MailError(ex)
        End Try

    End Sub

    Private Function DownloadXML() As String
        ' VB array bounds are inclusive, so this buffer holds 2551 bytes.
        Dim RecvBytes(2550) As Byte
        Dim iBytesRead As Integer
        Dim CredCache As New CredentialCache
        Dim oStrReader As IO.Stream
        Dim sbPageContent As String
        CredCache.Add(New Uri(UpdateServerRoot), "Basic", _
                 New NetworkCredential(sUSER_NAME, sPASS))

        Dim oServerReq As WebRequest = WebRequest.Create(UpdateServerRoot & sPATH_XML)
        oServerReq.Credentials = CredCache
        oServerReq.Timeout = 20000
        oStrReader = oServerReq.GetResponse.GetResponseStream
        ' The first chunk is read before the loop, and each pass appends then reads again. An
        ' empty response appends nothing and returns an empty string, which then makes LoadXml
        ' throw.
        iBytesRead = oStrReader.Read(RecvBytes, 0, RecvBytes.Length)
        Do
            ' Each chunk is decoded as ASCII, so any byte above 127 becomes "?".
            sbPageContent += New String(System.Text.Encoding.ASCII.GetChars(RecvBytes, 0, iBytesRead))
            iBytesRead = oStrReader.Read(RecvBytes, 0, RecvBytes.Length)
        Loop While iBytesRead <> 0
        Return sbPageContent
    End Function

    Private Function GetCurrentFileVersion(ByVal sFileName As String) As String
        Dim oAssembly As AssemblyName

        Try

            ' GetAssemblyName reads the manifest version from disk, and it throws for a missing
            ' file or one that is not a .NET assembly.
            oAssembly = AssemblyName.GetAssemblyName(sDEST_DIR & sFileName)
            Return oAssembly.Version.ToString
        Catch ex As Exception
            Return "0.0"
        End Try
    End Function

    Private Sub UpdateDownloadItem(ByVal sFileName As String)
        Dim iBytesRead As Integer
        Dim sFileNameTemp As String
        Dim iBytes As Integer

        ' The download goes to "<name>.temp" first, so the installed file is replaced only after
        ' the whole body has arrived.
        sFileNameTemp = sFileName & ".temp"
        Dim RecvBytes(2550) As Byte
        Dim oStrReader As IO.Stream
        Dim CredCache As New CredentialCache
        CredCache.Add(New Uri(UpdateServerRoot), "Basic", _
                 New NetworkCredential(sUSER_NAME, sPASS))
        Dim oServerReq As WebRequest = WebRequest.Create(UpdateServerRoot & sFILEPATH & sFileName)
        oServerReq.Timeout = 12000
        oServerReq.Credentials = CredCache
        Dim oServerRes As WebResponse = oServerReq.GetResponse
        oStrReader = oServerRes.GetResponseStream



        ' A stale temp file from an earlier run is removed because FileMode.CreateNew throws if
        ' the file exists.
        If File.Exists(sDEST_DIR & sFileNameTemp) Then
            File.Delete(sDEST_DIR & sFileNameTemp)
        End If
        Dim binWriter As New BinaryWriter(New FileStream(sDEST_DIR & sFileNameTemp, FileMode.CreateNew))
        ' The loop ends after a read returns zero, which writes nothing.
        Do
            iBytesRead = oStrReader.Read(RecvBytes, 0, RecvBytes.Length)
            binWriter.Write(RecvBytes, 0, iBytesRead)
            iBytes += iBytesRead

        Loop Until iBytesRead <= 0
        ' Closing flushes the writer, so the temp file is complete before it is copied.
        binWriter.Close()
        Try


            ' The file is replaced by delete then copy. If the target is locked, the delete
            ' throws, the temp file stays, and the rethrow ends CheckVersion's loop.
            If File.Exists(sDEST_DIR & sFileName) Then
                File.Delete(sDEST_DIR & sFileName)
            End If
            File.Copy(sDEST_DIR & sFileNameTemp, sDEST_DIR & sFileName)
            If File.Exists(sDEST_DIR & sFileNameTemp) Then
                File.Delete(sDEST_DIR & sFileNameTemp)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub


End Class
