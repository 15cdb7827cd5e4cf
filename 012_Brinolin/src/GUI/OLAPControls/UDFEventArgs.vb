Namespace GUI.OLAPControls
''' <summary>
''' Event data of the UDF store's DocumentChanged. The UDF store always passes an empty Path.
''' </summary>
Public Class UDFEventArgs
    Inherits System.EventArgs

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
