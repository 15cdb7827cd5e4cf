''' <summary>
''' Says whether a member is saved, under which name, and whether it is written as a node or an
''' attribute.
''' </summary>
Public Class SaveAttribute
    Inherits Attribute
    Private _bSave As Boolean
    Private _sName As String
    Private _enmElementType As ElementType

    Public Enum ElementType
        Node
        Attribute
    End Enum
    ''' <summary>
    ''' Argument order is name, save, element type; unlike the other attributes the values stay
    ''' writable. Left out, save is True and the element type is Attribute.
    ''' </summary>
    Public Sub New(ByVal name As String, Optional ByVal save As Boolean = True, Optional ByVal elementType As ElementType = ElementType.Attribute)
        _bSave = save
        _enmElementType = elementType
        _sName = name
    End Sub
    Public Property Name() As String
        Get
            Return _sName
        End Get
        Set(ByVal Value As String)
            _sName = Value
        End Set
    End Property
    Public Property Save() As Boolean
        Get
            Return _bSave
        End Get
        Set(ByVal Value As Boolean)
            _bSave = Value
        End Set
    End Property
    Public Property ElemType() As ElementType
        Get
            Return _enmElementType
        End Get
        Set(ByVal Value As ElementType)
            _enmElementType = Value
        End Set
    End Property
End Class
