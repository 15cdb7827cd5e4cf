''' <summary>
''' Event data holding a dimension name and a hierarchy name, both set once in the constructor and
''' exposed only through read-only properties.
''' </summary>
Public Class OLAPDataChangedEventArgs
    Inherits EventArgs

    Dim _sDimension As String
    Dim _sHierarchy As String

    Public Sub New(ByVal dimension As String, ByVal hierarchy As String)
        _sDimension = dimension
        _sHierarchy = hierarchy
    End Sub

    Public ReadOnly Property Dimension() As String
        Get
            Return (_sDimension)
        End Get
    End Property

    Public ReadOnly Property Hierarchy() As String
        Get
            Return (_sHierarchy)
        End Get
    End Property
End Class
