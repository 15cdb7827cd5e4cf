''' <summary>
''' Carries a dimension name and a hierarchy name to handlers of list-change events. Both values are
''' fixed at construction and exposed only through read-only properties, so one handler cannot alter
''' what another sees. PropertyList raises its PropertyAdded and PropertyRemoved events with this
''' type, and always passes "Measures" as the dimension and an empty string as the hierarchy,
''' whatever item changed.
''' </summary>
Public Class PropertyEventArgs
    Inherits System.EventArgs
    '******************************************************************************
    '*
    '* Private Declarations
    '*
    '******************************************************************************
    Private _sDimension As String
    Private _sHierarchy As String

    '******************************************************************************
    '*
    '* Overload Constructor.
    '*
    '******************************************************************************
    Public Sub New(ByVal dimension As String, ByVal hierarchy As String)
        _sDimension = dimension
        _sHierarchy = hierarchy
    End Sub

    '******************************************************************************
    '*
    '* Hierarchy Class Property. Readonly
    '*
    '******************************************************************************
    Public ReadOnly Property Hierarchy() As String
        Get
            Return _sHierarchy
        End Get
    End Property

    '******************************************************************************
    '*
    '* Dimension Class Property. Readonly
    '*
    '******************************************************************************
    Public ReadOnly Property Dimension() As String
        Get
            Return _sDimension
        End Get
    End Property
End Class
