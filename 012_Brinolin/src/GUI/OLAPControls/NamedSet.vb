' Holds the definition of one named set: a name, an MDX expression, whether it is a client or
' server set, and flags for error and expansion state. The properties IsExpanded, MDX, Name,
' Location and IsError are tagged with SaveAttribute as nodes for persistence. Cellset carries no
' such attribute and holds a query result that NamedSetList.GetRows fills in. The parameterless
' constructor leaves every field at its default: Nothing for the strings and cellset, False for
' the flags, and Client for the location.
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Controls
Imports Brinolin.General

Namespace GUI.OLAPControls
Public Class NamedSet
#Region "Member Variables"
    Private _sMDX As String
    Private _sName As String
    ''' <summary>
    ''' Nothing until a cellset is fetched. NamedSetList treats Nothing as "not loaded yet" and
    ''' treats the count of positions on axis 0 as the set's number of member rows.
    ''' </summary>
    Private _cs As ADOMD.Cellset
    ''' <summary>
    ''' NamedSetList.GetRows sets this to True when fetching or reading the cellset fails. Nothing
    ''' in this class resets it except the property setter.
    ''' </summary>
    Private _bIsError As Boolean
    ''' <summary>
    ''' When True and a cellset is loaded, NamedSetList counts one extra row for each position on
    ''' axis 0, placed below this set's header row.
    ''' </summary>
    Private _bIsExpanded As Boolean
    Private _enmNamedSetLocation As NamedSetLocation
#End Region

#Region "Initialization"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal name As String, ByVal location As NamedSetLocation, ByVal mdx As String)
        _sMDX = mdx
        _sName = name
        _bIsError = False
        _bIsExpanded = False
        _enmNamedSetLocation = location
    End Sub
#End Region

#Region "Enumerations"
    ''' <summary>
    ''' Client is value 0, so it is the location of any instance created with the parameterless
    ''' constructor.
    ''' </summary>
    Public Enum NamedSetLocation
        Client = 0
        Server = 1
    End Enum
#End Region

#Region "Properties"

    <Attributes.SaveAttribute("IsExpanded", True, Attributes.SaveAttribute.ElementType.Node)> _
    Public Property IsExpanded() As Boolean
        Get
            Return _bIsExpanded
        End Get
        Set(ByVal Value As Boolean)
            _bIsExpanded = Value
        End Set
    End Property

    <Attributes.SaveAttribute("MDX", True, Attributes.SaveAttribute.ElementType.Node)> _
    Public Property MDX() As String
        Get
            Return _sMDX
        End Get
        Set(ByVal Value As String)
            _sMDX = Value
        End Set
    End Property

    <Attributes.SaveAttribute("Name", True, Attributes.SaveAttribute.ElementType.Node)> _
    Public Property Name() As String
        Get
            Return _sName
        End Get
        Set(ByVal Value As String)
            _sName = Value
        End Set
    End Property

    <Attributes.SaveAttribute("Location", True, Attributes.SaveAttribute.ElementType.Node)> _
    Public Property Location() As NamedSetLocation
        Get
            Return _enmNamedSetLocation
        End Get
        Set(ByVal Value As NamedSetLocation)
            _enmNamedSetLocation = Value
        End Set
    End Property

    <Attributes.SaveAttribute("IsError", True, Attributes.SaveAttribute.ElementType.Node)> _
    Public Property IsError() As Boolean
        Get
            Return _bIsError
        End Get
        Set(ByVal Value As Boolean)
            _bIsError = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other properties, this has no SaveAttribute, so the cellset is not saved and must
    ''' be fetched again.
    ''' </summary>
    Public Property Cellset() As ADOMD.Cellset
        Get
            Return _cs
        End Get
        Set(ByVal Value As ADOMD.Cellset)
            _cs = Value
        End Set
    End Property
#End Region

End Class
End Namespace
