' Holds one named set: a name, its MDX text, the dimension and hierarchy it belongs to, and
' whether it lives on the client or the server. Serialization goes through reflection, writing
' every public instance property by name and restoring each through its setter, so all five
' properties round-trip.
Imports System.Runtime.Serialization

<Serializable()> _
Public Class NamedSet
    Implements ISerializable

    ''' <summary>
    ''' Runs on deserialization in place of the parameterless constructor; each stored entry is
    ''' matched to the public property of the same name.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim enumerator As SerializationInfoEnumerator
        Dim mi As System.Reflection.MethodInfo

        Try
            enumerator = info.GetEnumerator()
            While enumerator.MoveNext()
                Dim [property] As System.Reflection.PropertyInfo = Me.GetType().GetProperty(enumerator.Name, System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                mi = [property].GetSetMethod
                If Not mi Is Nothing Then mi.Invoke(Me, New Object() {enumerator.Value})
            End While
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try

    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        Dim props As System.Reflection.PropertyInfo()
        Dim prop As System.Reflection.PropertyInfo

        Try
            props = Me.GetType.GetProperties(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
            For Each prop In props
                ' No property is excluded here, unlike MemberNameList, since NamedSet has no
                ' indexer.
                info.AddValue(prop.Name, prop.GetGetMethod().Invoke(Me, Nothing))
            Next
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Sub

    Private _sName As String
    Private _sMDX As String
    Private _sDimension As String
    Private _sHierarchy As String
    Private _enmNamedSetLocation As NamedSetLocation

    ''' <summary>
    ''' Client is 0, so a set made with the parameterless constructor reports Client until Location
    ''' is set.
    ''' </summary>
    Public Enum NamedSetLocation
        Client = 0
        Server = 1
    End Enum

    ''' <summary>
    ''' Leaves every string field Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The arguments arrive in a different order from the fields; location comes second, before
    ''' dimension and hierarchy.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal location As NamedSetLocation, ByVal dimension As String, ByVal hierarchy As String, ByVal mdx As String)
        _sName = name
        _sDimension = dimension
        _sMDX = mdx
        _sHierarchy = hierarchy
        _enmNamedSetLocation = location
    End Sub

    Public Property Name() As String
        Get
            Return (_sName)
        End Get
        Set(ByVal Value As String)
            _sName = Value
        End Set
    End Property

    ''' <summary>
    ''' MDX holds the set expression that NamedSetList.GetSet joins into a braced list.
    ''' </summary>
    Public Property MDX() As String
        Get
            Return (_sMDX)
        End Get
        Set(ByVal Value As String)
            _sMDX = Value
        End Set
    End Property

    Public Property Location() As NamedSetLocation
        Get
            Return (_enmNamedSetLocation)
        End Get
        Set(ByVal Value As NamedSetLocation)
            _enmNamedSetLocation = Value
        End Set
    End Property

    Public Property Dimension() As String
        Get
            Return (_sDimension)
        End Get
        Set(ByVal Value As String)
            _sDimension = Value
        End Set
    End Property

    Public Property Hierarchy() As String
        Get
            Return (_sHierarchy)
        End Get
        Set(ByVal Value As String)
            _sHierarchy = Value
        End Set
    End Property
End Class
