Namespace GUI.OLAPControls
''' <summary>
''' Separate from System.EventArgs. The UDF store always passes an empty Path.
''' </summary>
Public Class EventArgs

    Private _sPath As String

    Public Property Path() As String
        Get
            Path = _sPath
        End Get

        Set(ByVal Value As String)
            _sPath = Value
        End Set
    End Property

    Public Sub New(ByVal Path As String)
        _sPath = Path
    End Sub
End Class
End Namespace
