''' <summary>
''' Pairs a file name with an XML path, both set by the constructor and changeable later. The
''' constructor stores the name in its field directly and the path through the XMLPath property.
''' </summary>
Public Class DownloadItem

    Private _FileName As String
    Private _XMLPath As String


    Public Sub New(ByVal sFileName As String, ByVal sXMLPath As String)
        Me._FileName = sFileName
        Me.XMLPath = sXMLPath
    End Sub

    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value

        End Set
    End Property

    Public Property XMLPath() As String
        Get
            Return _XMLPath
        End Get
        Set(ByVal Value As String)
            _XMLPath = Value
        End Set
    End Property
End Class
