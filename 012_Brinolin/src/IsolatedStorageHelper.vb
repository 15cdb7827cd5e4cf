' Keeps four XML documents, one per FileType, in the user's assembly-scoped isolated storage under
' one folder, and holds parsed copies in a shared in-memory list. CreateFile seeds a stored file
' by copying an XML file from a Settings folder; CreateCache then loads all four into the list,
' after which GetFile returns the cached document instead of reading storage. SaveFile rewrites a
' stored file but leaves the cached copy unchanged. Every method that fails rethrows a plain
' Exception wrapping the original.
Imports System
Imports System.Xml
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Windows.Forms
Imports System.Collections

Public Class IsolatedStorageHelper
    Const DIRECTORY As String = "ClaudiaWin"
    Public Enum FileType
        UDF
        appSettings
        MDXFunctions
        MemberNames
    End Enum


    ''' <summary>
    ''' Keys are the FileType names as strings, and values are XmlDocument objects; it stays empty
    ''' until CreateCache runs.
    ''' </summary>
    Private Shared _cacheList As SortedList = New SortedList

    Public Shared Function ExistsInCache(ByVal ft As FileType)

        Try

            Return _cacheList.ContainsKey(ft.ToString)

        Catch ex As Exception

            Throw New Exception(ex.Message, ex)

        End Try

    End Function

    ''' <summary>
    ''' Call ExistsInCache first, because a missing key makes IndexOfKey return -1 and GetByIndex
    ''' then throws.
    ''' </summary>
    Public Shared Function GetFromCache(ByVal ft As FileType)
        Try

            Dim index As Integer = _cacheList.IndexOfKey(ft.ToString)

            Return CType(_cacheList.GetByIndex(index), XmlDocument)

        Catch ex As Exception

            Throw New Exception(ex.Message, ex)

        End Try
    End Function

    ''' <summary>
    ''' Each GetFile call here reads from storage because the list is still empty. A second call
    ''' fails on the first Add, since appSettings is already a key. If a later file is missing, the
    ''' documents added before it stay in the list.
    ''' </summary>
    Public Shared Sub CreateCache()

        Try
            Dim doc As XmlDocument

            doc = GetFile(FileType.appSettings)
            _cacheList.Add(FileType.appSettings.ToString, doc)

            doc = GetFile(FileType.MDXFunctions)
            _cacheList.Add(FileType.MDXFunctions.ToString, doc)

            doc = GetFile(FileType.MemberNames)
            _cacheList.Add(FileType.MemberNames.ToString, doc)

            doc = GetFile(FileType.UDF)
            _cacheList.Add(FileType.UDF.ToString, doc)

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    Private Shared _isoStore As IsolatedStorageFile

    Private Shared Function GetIsoStore() As IsolatedStorageFile

        Try

            ' The store is opened once and reused by every other method.
            If _isoStore Is Nothing Then
                _isoStore = IsolatedStorageFile.GetStore(IsolatedStorageScope.User Or IsolatedStorageScope.Assembly, Nothing, Nothing)
            End If

            Return _isoStore

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    Public Shared Function SaveFile(ByVal ft As FileType, ByVal doc As XmlDocument)
        Try
            If doc Is Nothing Then
                Throw New ArgumentNullException("doc")
            End If
            Dim iso As IsolatedStorageFile = GetIsoStore()

            ' FileMode.Truncate needs the file to exist already, so CreateFile must have run for
            ' this type first.
            Dim sw As StreamWriter = New StreamWriter(New IsolatedStorageFileStream(DIRECTORY & "/" & ft.ToString & ".xml", FileMode.Truncate, iso))
            sw.Write(doc.OuterXml)
            sw.Close()

        Catch ex As Exception

            Throw New Exception(ex.Message, ex)

        End Try
    End Function

    Public Shared Function GetFile(ByVal ft As FileType) As XmlDocument

        Dim doc As XmlDocument = New XmlDocument

        Try

            If Not ExistsInCache(ft) Then

                Dim iso As IsolatedStorageFile = GetIsoStore()

                ' This only makes sure the folder exists; opening with FileMode.Open still fails
                ' if the file itself was never created.
                If Not DirectoryExists() Then
                    CreateDirectory()
                End If

                Dim readerd As StreamReader = New StreamReader(New IsolatedStorageFileStream(DIRECTORY & "/" & ft.ToString & ".xml", FileMode.Open, iso))
                Dim doctexte As String = readerd.ReadToEnd()
                readerd.Close()

                doc.LoadXml(doctexte)

            Else
                doc = GetFromCache(ft)
            End If

            Return doc
        Catch ex As Exception

            Throw New Exception(ex.Message, ex)

        End Try

    End Function

    Public Shared Function DirectoryExists() As Boolean

        Dim exists As Boolean = False
        Try

            Dim iso As IsolatedStorageFile = GetIsoStore()
            ' The folder name is used as a search pattern, so exactly one match means the folder
            ' exists.
            Dim dirs() As String = iso.GetDirectoryNames(DIRECTORY)
            If dirs.GetLength(0) = 1 Then
                exists = True
            End If

            Return exists

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function

    Public Shared Sub CreateDirectory()
        Try

            If Not DirectoryExists() Then
                Dim iso As IsolatedStorageFile = GetIsoStore()
                iso.CreateDirectory(DIRECTORY)
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Sub
    Public Shared Sub CreateFile(ByVal ft As FileType)
        Dim doc As XmlDocument = New XmlDocument
        Try
            Dim path As String = Application.StartupPath
            ' For a startup path of C:\App\bin, the parts are C:, App and bin. The loop keeps all
            ' but the last part, giving C:\App\, so the source file is
            ' C:\App\Settings\appSettings.xml.
            Dim dirs() As String = path.Split("\")
            path = String.Empty

            For i As Integer = 0 To dirs.Length - 2
                path = path & dirs(i) & "\"
            Next

            path = path & "Settings\"

            path = path & ft.ToString & ".xml"

            doc.Load(path)

            Dim iso As IsolatedStorageFile = GetIsoStore()

            ' FileMode.Create overwrites any existing stored copy. Unlike GetFile, this does not
            ' create the folder first.
            Dim sw As StreamWriter = New StreamWriter(New IsolatedStorageFileStream(DIRECTORY & "/" & ft.ToString & ".xml", FileMode.Create, iso))
            sw.Write(doc.OuterXml)
            sw.Close()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    Public Shared Function FileExists(ByVal ft As FileType) As Boolean

        Dim exists As Boolean = False
        Try

            Dim fn As String = ft.ToString & ".xml"
            Dim iso As IsolatedStorageFile = GetIsoStore()
            ' As in DirectoryExists, the full file path is passed as a pattern, and exactly one
            ' match means the file is present.
            Dim files() As String = iso.GetFileNames(DIRECTORY & "/" & fn)
            If files.GetLength(0) = 1 Then
                exists = True
            End If

            Return exists

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function

End Class
