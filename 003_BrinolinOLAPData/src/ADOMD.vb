' Keeps a list of MDX set expressions and joins the active ones into a single braced MDX set
' string. MDXSet holds one expression with its unique name, drill action, level depth and an
' Active flag. MDXList, an ArrayList of MDXSet items, adds, reactivates and removes sets; around
' each change it raises a "before" event with empty arguments and an "after" event whose
' MDXSetEventArgs carry the set's dimension and hierarchy. MemberName pairs a display name with a
' unique name. All three serializable classes write each public instance property by reflection in
' GetObjectData, and their deserialization constructors push every stored value back through the
' setter of the property with the same name.
Option Explicit On 

Imports System
Imports System.Runtime.Serialization
Imports Brinolin.General.Attributes
Imports Brinolin.OLAP.Constants

<Serializable()> _
Public Class MemberName
    Implements ISerializable

    Private _sMemberName As String
    Private _sUniqueName As String

    Public Sub New(ByVal memberName As String, ByVal uniqueName As String)
        _sMemberName = memberName
        _sUniqueName = uniqueName
    End Sub
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Rebuilds the object from the name/value pairs written by GetObjectData, so the stored keys
    ''' are the property names "memberName" and "UniqueName".
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            Dim enumerator As SerializationInfoEnumerator = info.GetEnumerator
            While enumerator.MoveNext
                ' The lookup is case-sensitive and needs a public instance property whose name
                ' matches the key exactly; renaming a property changes the key it is stored under.
                Dim myProperty As System.Reflection.PropertyInfo = Me.GetType().GetProperty(enumerator.Name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                Dim setMethod As System.Reflection.MethodInfo = myProperty.GetSetMethod
                ' Read-only properties are skipped here, so only values that have a setter come
                ' back.
                If Not setMethod Is Nothing Then
                    setMethod.Invoke(Me, New Object() {enumerator.Value})
                End If
            End While
        Catch ex As Exception
            ' Rethrows as a plain Exception with the original as InnerException, the same wrapping
            ' used throughout this file, so callers must look at InnerException for the original
            ' exception type.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ISerializable.GetObjectData
        Try
            Dim myProperties() As System.Reflection.PropertyInfo = Me.GetType().GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
            Dim myProperty As System.Reflection.PropertyInfo
            For Each myProperty In myProperties
                ' Each getter is invoked with no arguments, which only works for properties
                ' without index parameters.
                info.AddValue(myProperty.Name, myProperty.GetGetMethod.Invoke(Me, Nothing))
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    <SaveAttribute("MemberName")> _
    Public Property memberName() As String
        Get
            Return _sMemberName
        End Get
        Set(ByVal Value As String)
            _sMemberName = Value
        End Set
    End Property

    <SaveAttribute("UniqueName")> _
    Public Property UniqueName() As String
        Get
            Return _sUniqueName
        End Get
        Set(ByVal Value As String)
            _sUniqueName = Value
        End Set
    End Property
End Class

''' <summary>
''' One MDX set expression with its identity and state; MDXList reads MDX, uniqueName,
''' ParentUniqueName and Active to find, render and prune sets.
''' </summary>
<Serializable()> _
Public Class MDXSet
    Implements Interfaces.IMDXSet
    Implements ISerializable

    Private _sPath As String
    Private _sParentUniqueName As String
    Private _sCaption As String
    Private _sUniqueName As String
    Private _sMDX As String
    Private _enmDrillType As OLAPData.DrillAction
    ''' <summary>
    ''' Only sets with this flag True appear in MDXList.GetSet() output, and RemoveInActiveSets
    ''' drops the rest.
    ''' </summary>
    Private _bActive As Boolean
    Private _bUserSet As Boolean
    Private _iLevelDepth As Integer
    Private _sDimension As String
    Private _sHierarchy As String

    ''' <summary>
    ''' Active keeps its default False here, so a set built this way is left out of the rendered
    ''' string until Active is set to True.
    ''' </summary>
    Public Sub New(ByVal caption As String, ByVal uniqueName As String)
        'Replaces Add Member to MDX function
        Try
            _sCaption = caption
            _sUniqueName = uniqueName
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same reflection round trip as MemberName, over every public property of MDXSet,
    ''' including the two that implement IMDXSet.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            Dim enumerator As SerializationInfoEnumerator = info.GetEnumerator
            While enumerator.MoveNext
                Dim myProperty As System.Reflection.PropertyInfo = Me.GetType().GetProperty(enumerator.Name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                Dim setMethod As System.Reflection.MethodInfo = myProperty.GetSetMethod
                If Not setMethod Is Nothing Then setMethod.Invoke(Me, New Object() {enumerator.Value})
            End While
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ISerializable.GetObjectData
        Try
            Dim myProperties() As System.Reflection.PropertyInfo = Me.GetType().GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
            Dim myProperty As System.Reflection.PropertyInfo
            For Each myProperty In myProperties
                info.AddValue(myProperty.Name, myProperty.GetGetMethod.Invoke(Me, Nothing))
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Sub New()
        'Replaces Add Member to MDX function
    End Sub

    ''' <summary>
    ''' This is the constructor AddSet uses; the set starts active, while Caption, Dimension,
    ''' Hierarchy and ParentUniqueName stay Nothing until assigned.
    ''' </summary>
    Public Sub New(ByVal UniqueName As String, ByVal MDX As String, ByVal DrillAction As OLAPConstants.DrillAction, ByVal levelDepth As Integer)
        'Replaces Add Member to MDX function
        Try
            _sUniqueName = UniqueName
            _sMDX = MDX
            _enmDrillType = DrillAction
            _bActive = True
            _iLevelDepth = levelDepth
            _bActive = True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub

    Public Property UserSet() As Boolean
        Get
            Return _bUserSet
        End Get
        Set(ByVal Value As Boolean)
            _bUserSet = Value
        End Set
    End Property

    Public Property DrillAction() As OLAPConstants.DrillAction
        Get
            Return _enmDrillType
        End Get
        Set(ByVal Value As OLAPConstants.DrillAction)
            _enmDrillType = Value
        End Set
    End Property

    Public Property Dimension() As String
        Get
            Return _sDimension
        End Get
        Set(ByVal Value As String)
            _sDimension = Value
        End Set
    End Property

    Public Property Hierarchy() As String
        Get
            Return _sHierarchy
        End Get
        Set(ByVal Value As String)
            _sHierarchy = Value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return _sCaption
        End Get
        Set(ByVal Value As String)
            _sCaption = Value
        End Set
    End Property

    Public Property LevelDepth() As Integer
        Get
            Try
                Return _iLevelDepth
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                _iLevelDepth = Value
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' IsChildIncluded compares this value to find sets whose parent is a given member.
    ''' </summary>
    Public Property ParentUniqueName() As String
        Get
            Return _sParentUniqueName
        End Get
        Set(ByVal Value As String)
            _sParentUniqueName = Value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Try
                Return _bActive
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Try
                _bActive = Value
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The text GetSet() joins into the set string; AddSet and GetSet(mdx) treat two sets as the
    ''' same when this text is equal.
    ''' </summary>
    Public Property MDX() As String Implements Interfaces.IMDXSet.MDX
        Get
            Return _sMDX
        End Get
        Set(ByVal Value As String)
            _sMDX = Value
        End Set
    End Property
    ''' <summary>
    ''' RemoveSet and ExistsSlicerMember match sets by this name.
    ''' </summary>
    Public Property uniqueName() As String Implements Interfaces.IMDXSet.uniqueName
        Get
            Return _sUniqueName
        End Get
        Set(ByVal Value As String)
            _sUniqueName = Value
        End Set
    End Property
End Class

''' <summary>
''' Every stored item is expected to be an MDXSet; each scan below casts with CType and throws on
''' any other type.
''' </summary>
<Serializable()> _
Public Class MDXList
    Inherits ArrayList
    Implements ISerializable

    ''' <summary>
    ''' Removed and Added carry the dimension and hierarchy of the affected set, while the Before
    ''' events carry only empty EventArgs.
    ''' </summary>
    Event MDXSetRemoved(ByVal sender As Object, ByVal e As MDXSetEventArgs)
    Event MDXSetBeforeRemoved(ByVal sender As Object, ByVal e As EventArgs)

    Event MDXSetBeforeAdded(ByVal sender As Object, ByVal e As EventArgs)
    Event MDXSetAdded(ByVal sender As Object, ByVal e As MDXSetEventArgs)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Inherited ArrayList properties that have setters, such as Capacity, are restored in the same
    ''' way as declared ones.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            Dim enumerator As SerializationInfoEnumerator = info.GetEnumerator
            While enumerator.MoveNext
                Dim myProperty As System.Reflection.PropertyInfo = Me.GetType().GetProperty(enumerator.Name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                Dim setMethod As System.Reflection.MethodInfo = myProperty.GetSetMethod
                If Not setMethod Is Nothing Then setMethod.Invoke(Me, New Object() {enumerator.Value})
            End While
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ISerializable.GetObjectData
        Dim i As Integer = 0
        Try
            Dim myProperties() As System.Reflection.PropertyInfo = Me.GetType().GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
            Dim myProperty As System.Reflection.PropertyInfo
            For Each myProperty In myProperties
                ' The "Item" indexer needs an index argument, so invoking its getter with no
                ' arguments would fail; it is left out.
                If myProperty.Name <> "Item" Then info.AddValue(myProperty.Name, myProperty.GetGetMethod.Invoke(Me, Nothing))
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Added event reads Dimension and Hierarchy after the set is stored, so handlers see the
    ''' set already in the list.
    ''' </summary>
    Public Overloads Sub Add(ByVal mdxSet As MDXSet)
        Try
            ' raise the MDXSetBeforeAdded event if necessary
            RaiseEvent MDXSetBeforeAdded(Me, New System.EventArgs)
            MyBase.Add(mdxSet)
            ' raise the MDXSetAdded event if necessary
            RaiseEvent MDXSetAdded(Me, New MDXSetEventArgs(mdxSet.Dimension, mdxSet.Hierarchy))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both events fire even when the set is not in the list, because ArrayList.Remove simply does
    ''' nothing when it cannot find the item.
    ''' </summary>
    Public Overloads Sub Remove(ByVal mdxSet As MDXSet)
        Try
            ' raise the MDXSetBeforeRemoved event if necessary
            RaiseEvent MDXSetBeforeRemoved(Me, New System.EventArgs)

            MyBase.Remove(mdxSet)
            ' raise the MDXSetRemoved event if necessary
            RaiseEvent MDXSetRemoved(Me, New MDXSetEventArgs(mdxSet.Dimension, mdxSet.Hierarchy))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an active set for mdx, or reactivates the existing one with that exact text; either way
    ''' both Added events fire, so handlers cannot tell a new entry from a reactivated one.
    ''' </summary>
    Friend Sub AddSet(ByVal uniqueName As String, ByVal mdx As String, _
                      ByVal drill As OLAPConstants.DrillAction, ByVal levelDepth As Integer)
        Try
            Dim addedMember As MDXSet
            ' Skips creating a new set when a set with this mdx is already there, so repeated
            ' calls do not grow the list.
            If GetSet(mdx) Is Nothing Then
                ' A set created here has Dimension and Hierarchy still Nothing, so the Added event
                ' below carries Nothing for both.
                addedMember = New MDXSet(uniqueName, mdx, drill, levelDepth)
                ' raise the MDXSetBeforeAdded event if necessary
                RaiseEvent MDXSetBeforeAdded(Me, New System.EventArgs)
                MyBase.Add(addedMember)
                ' raise the MDXSetAdded event if necessary
                RaiseEvent MDXSetAdded(Me, New MDXSetEventArgs(addedMember.Dimension, addedMember.Hierarchy))
            Else 'If it exists and is inactive then we want to make it active. 
                ' The set whose MDX equals mdx is reactivated.
                addedMember = GetSet(mdx)
                If Not addedMember Is Nothing Then
                    RaiseEvent MDXSetBeforeAdded(Me, New System.EventArgs)
                    ' In this branch uniqueName, drill and levelDepth are not used; the existing
                    ' set keeps its own values.
                    addedMember.Active = True
                    RaiseEvent MDXSetAdded(Me, New MDXSetEventArgs(addedMember.Dimension, addedMember.Hierarchy))
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Linear scan returning the first set whose MDX equals mdx exactly, or Nothing.
    ''' </summary>
    Private Function GetSet(ByVal mdx As String) As MDXSet
        Try
            Dim currentSet As MDXSet
            Dim bFound As Boolean = False
            Dim o As Object
            For Each o In Me
                currentSet = CType(o, MDXSet)
                If currentSet.MDX = mdx Then
                    bFound = True
                    Exit For
                End If
            Next

            ' bFound is needed because after a full loop with no match currentSet still holds the
            ' last item.
            If bFound Then
                Return currentSet
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Scanning from the end, only the highest-index set with this unique name is removed; earlier
    ''' sets with the same name stay, and nothing happens when there is no match.
    ''' </summary>
    Friend Sub RemoveSet(ByVal uniqueName As String)
        Try
            Dim currentSet As MDXSet
            Dim i As Integer
            Dim iCount As Integer = Count - 1
            For i = iCount To 0 Step -1
                currentSet = CType(Me.Item(i), MDXSet)
                If currentSet.uniqueName = uniqueName Then
                    ' raise the MDXSetBeforeRemoved event if necessary
                    RaiseEvent MDXSetBeforeRemoved(Me, New System.EventArgs)
                    ' ArrayList.Remove uses Equals, which MDXSet does not override, so this
                    ' removes the first occurrence of this same instance.
                    MyBase.Remove(currentSet)
                    RaiseEvent MDXSetRemoved(Me, New MDXSetEventArgs(currentSet.Dimension, currentSet.Hierarchy))
                    Exit For
                End If
            Next

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks backwards so that RemoveAt(i) only shifts items already visited. Example: [A inactive,
    ''' B active, C inactive] gives i=2 removing C, i=1 keeping B, i=0 removing A, leaving [B], with
    ''' a Before/Removed pair of events for each removal.
    ''' </summary>
    Public Sub RemoveInActiveSets()
        Try
            Dim currentSet As MDXSet
            Dim i As Integer
            Dim iCount As Integer = Count - 1
            For i = iCount To 0 Step -1
                currentSet = CType(Me.Item(i), MDXSet)
                If Not currentSet.Active Then
                    ' raise the MDXSetBeforeRemoved event if necessary
                    RaiseEvent MDXSetBeforeRemoved(Me, New System.EventArgs)
                    RemoveAt(i)
                    RaiseEvent MDXSetRemoved(Me, New MDXSetEventArgs(currentSet.Dimension, currentSet.Hierarchy))
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' True when any set, active or not, has ParentUniqueName equal to the given name.
    ''' </summary>
    Public Function IsChildIncluded(ByVal UniqueName As String) As Boolean
        Try
            Dim currentSet As MDXSet
            Dim o As Object
            Dim bFound As Boolean = False
            For Each o In Me
                currentSet = CType(o, MDXSet)
                If currentSet.ParentUniqueName = UniqueName Then
                    bFound = True
                    Exit For
                End If
            Next
            Return bFound
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Exact comparison on uniqueName across all sets, active or not; the loop does not stop early
    ''' but the result is the same.
    ''' </summary>
    Public Function ExistsSlicerMember(ByVal UniqueName As String) As Boolean
        Dim mdxSets As MDXSet
        Dim o As Object
        Dim bExists As Boolean = False
        Try
            For Each o In Me
                mdxSets = CType(o, MDXSet)
                If mdxSets.uniqueName = UniqueName Then bExists = True
            Next
            Return bExists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Matches when mdx is contained anywhere in a set's MDX, unlike the exact match in
    ''' GetSet(mdx). Example: a set with MDX "{[X].[Y].Children}" makes ExistsSet("[X].[Y]") True,
    ''' while GetSet("[X].[Y]") returns Nothing.
    ''' </summary>
    Public Function ExistsSet(ByVal mdx As String) As Boolean
        Try
            Dim currentSet As MDXSet
            Dim o As Object
            Dim bFound As Boolean = False
            For Each o In Me
                currentSet = CType(o, MDXSet)
                If currentSet.MDX.IndexOf(mdx) >= 0 Then
                    bFound = True
                    Exit For
                End If
            Next
            Return bFound
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Counts active sets only, so it can be smaller than Count.
    ''' </summary>
    Private Function GetCount() As Integer
        Dim iCount As Integer = 0
        Dim i As Integer
        Dim currentSet As MDXSet
        Try
            For i = 0 To Count - 1
                currentSet = CType(Me.Item(i), MDXSet)
                If currentSet.Active Then iCount += 1
            Next
            Return iCount
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Joins the MDX of active sets in list order into one set. Example: sets "a" (active), "b"
    ''' (inactive) and "c" (active) give "{a,c}"; with no active sets the result is an empty string
    ''' with no braces.
    ''' </summary>
    Public Function GetSet() As String
        Try
            Dim i As Integer
            Dim currentSet As MDXSet
            Dim strBuilder As New System.Text.StringBuilder
            Try
                ' Opening and closing braces depend on GetCount rather than Count, so a list
                ' holding only inactive sets produces no empty braces.
                If GetCount <> 0 Then strBuilder.Append("{") 'Start of set
                For i = 0 To Count - 1
                    currentSet = CType(Me.Item(i), MDXSet)
                    If currentSet.Active Then
                        strBuilder.Append(currentSet.MDX)
                        strBuilder.Append(",")
                    End If
                Next
                If GetCount <> 0 Then
                    ' Only reached when at least one active set added text and a comma, so the
                    ' builder is never empty when the last character is removed.
                    strBuilder.Remove(strBuilder.Length - 1, 1) 'Getting rid of last ","
                    strBuilder.Append("}")
                End If
                ' End of set
                Return strBuilder.ToString
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Function
End Class

''' <summary>
''' Payload for MDXList's Added and Removed events, copied from the affected set at the moment of
''' the change.
''' </summary>
Public Class MDXSetEventArgs
    Inherits System.EventArgs

    Private _sDimension As String
    Private _sHierarchy As String

    Public Sub New(ByVal dimension As String, ByVal hierarchy As String)
        _sDimension = dimension
        _sHierarchy = hierarchy
    End Sub

    Public ReadOnly Property Dimension() As String
        Get
            Return _sDimension
        End Get
    End Property

    ''' <summary>
    ''' Returns the hierarchy passed to the constructor; callers must use the property name as
    ''' spelled here.
    ''' </summary>
    Public ReadOnly Property Hiearchy() As String
        Get
            Return _sHierarchy
        End Get
    End Property
End Class
