' Describes one dimension and hierarchy placed in an OLAP layout: its DimensionType group, its
' zero-based Index inside that group, a show mode and two MDXList collections of MDXSet entries.
' DimensionList creates these containers and keeps Index consistent within each group, and
' CompareTo orders them by Index when a group is sorted. Binary serialization is
' reflection-driven: GetObjectData writes every public instance property by name, and the
' protected constructor passes each stored value back through the setter of the property with that
' name, so only state exposed as public properties survives a round trip.
Imports Brinolin.General.Attributes
Imports System
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.Runtime.Serialization

Imports DlcDGD = Brinolin.OLAP.Data

<Serializable()> _
Public Class DimensionContainer
    Inherits Object
    Implements Brinolin.OLAP.Data.Interfaces.IDimensionContainer
    Implements IComparable
    Implements ISerializable

    Dim _sDimension As String
    Dim _enmDimensionType As DimensionType
    Dim _MDXList As MDXList
    Dim _MDXExceptList As MDXList
    ''' <summary>
    ''' Show mode is reached only through SetShowMode and GetShowMode, not a property, so
    ''' serialization skips it and a deserialized container reads Automatic, the enum's first value.
    ''' </summary>
    Dim _enmShowMode As ShowMode
    ''' <summary>
    ''' Position among containers of the same DimensionType; DimensionList assigns and renumbers it,
    ''' and CompareTo sorts on it.
    ''' </summary>
    Dim _iIndex As Integer

    Dim _sHierarchy As String

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            Dim en As SerializationInfoEnumerator = info.GetEnumerator
            Dim Method As MethodInfo
            Dim Prop As PropertyInfo
            While en.MoveNext
                ' Each stored name is looked up as a public instance property; properties without
                ' a public setter are skipped.
                Prop = Me.GetType.GetProperty(en.Name, BindingFlags.Public Or BindingFlags.Instance)
                Method = Prop.GetSetMethod
                If Not Method Is Nothing Then
                    Method.Invoke(Me, New Object() {en.Value})
                End If
            End While
        Catch ex As Exception
            ' Catch blocks in these classes rethrow a plain Exception with the same message and
            ' the original as InnerException, so callers cannot catch the original exception type
            ' directly.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The names written here are the property names the deserialization constructor looks up, so
    ''' renaming a public property changes the stored form.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Try
            Dim props() As PropertyInfo = Me.GetType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            Dim prop As PropertyInfo
            For Each prop In props
                info.AddValue(CType(prop, MemberInfo).Name, CType(prop, PropertyInfo).GetGetMethod.Invoke(Me, Nothing))
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' New containers start with empty MDX lists, Automatic show mode and Index 0; DimensionList
    ''' sets the real Index after construction.
    ''' </summary>
    Public Sub New(ByVal dimension As String, ByVal hierarchy As String, ByVal dimType As DimensionType)
        _sDimension = dimension
        _sHierarchy = hierarchy
        _MDXList = New MDXList()
        _MDXExceptList = New MDXList()
        _enmDimensionType = dimType
        _enmShowMode = DimensionContainer.ShowMode.Automatic
    End Sub

    ''' <summary>
    ''' Orders by ascending Index for ArrayList.Sort. Equal indices compare
    ''' as 0. Index 0 against Index 2 gives -1.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Try
            ' A Nothing argument passes the cast and fails on other.Index, and a
            ' non-DimensionContainer fails the cast; both surface as wrapped exceptions.
            Dim other As DimensionContainer = CType(obj, DimensionContainer)
            If other.Index > Me.Index Then
                Return -1
            ElseIf other.Index < Me.Index Then
                Return 1
            Else
                Return 0
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Leaves strings and both MDX lists as Nothing, the type as Col and the show mode as
    ''' Automatic, the enums' zero values.
    ''' </summary>
    Public Sub New()

    End Sub

#Region "Properties"

    Public Property Dimension() As String Implements Interfaces.IDimensionContainer.Dimension
        Get
            Return _sDimension
        End Get
        Set(ByVal Value As String)
            _sDimension = Value
        End Set
    End Property

    Public Property Hierarchy() As String
        Get
            Return Me._sHierarchy
        End Get
        Set(ByVal Value As String)
            Me._sHierarchy = Value
        End Set
    End Property

    Public Function GetDimensionType() As DimensionType Implements Interfaces.IDimensionContainer.GetDimensionType
        Try
            Return _enmDimensionType
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Sub SetDimensionType(ByVal type As DimensionType) Implements Interfaces.IDimensionContainer.SetDimensionType
        Try
            _enmDimensionType = type
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads and writes the same field as GetDimensionType and SetDimensionType; being a property,
    ''' it is the route by which the type gets serialized.
    ''' </summary>
    Public Property DimType() As DimensionType
        Get
            Return _enmDimensionType
        End Get
        Set(ByVal Value As DimensionType)
            _enmDimensionType = Value
        End Set
    End Property

    Public Property Index() As Integer Implements Interfaces.IDimensionContainer.Index
        Get
            Return _iIndex
        End Get
        Set(ByVal Value As Integer)
            _iIndex = Value
        End Set
    End Property
#End Region

    Public Sub SetShowMode(ByVal showMode As ShowMode) Implements Interfaces.IDimensionContainer.SetShowMode
        _enmShowMode = showMode
    End Sub

    Public Function GetShowMode() As ShowMode Implements Interfaces.IDimensionContainer.GetShowMode
        Return _enmShowMode
    End Function

#Region "Properties"
    ''' <summary>
    ''' XmlSerializer writes each item of the list as an MDXSet element directly inside the
    ''' container, without a wrapping list element.
    ''' </summary>
    <XmlElement(GetType(MDXSet))> _
    Public Property MDXList() As MDXList
        Get
            Return _MDXList
        End Get
        Set(ByVal Value As MDXList)
            _MDXList = Value
        End Set
    End Property

    <XmlElement(GetType(MDXSet))> _
    Public Property MDXExceptList() As MDXList
        Get
            Return _MDXExceptList
        End Get
        Set(ByVal Value As MDXList)
            _MDXExceptList = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Scans from the end, so the entry deactivated is the last one in list order whose uniqueName
    ''' matches; earlier matches stay active and no match leaves the list untouched.
    ''' </summary>
    Private Sub MarkExpandedMemberAsInActive(ByVal UniqueName As String)
        Try
            Dim i As Integer

            For i = Me.MDXList.Count - 1 To 0 Step -1
                Dim currentSet As MDXSet = Me.MDXList.Item(i)
                Select Case currentSet.uniqueName
                    Case Is = UniqueName
                        CType(Me.MDXList.Item(i), MDXSet).Active = False
                        Exit For
                End Select
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub
    Enum DimensionType
        Col
        Row
        Slicer
    End Enum
    Enum ShowMode
        Automatic
        Custom
    End Enum
End Class
