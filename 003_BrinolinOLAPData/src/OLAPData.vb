' Holds one OLAP report definition: the target server, database and cube, a DimensionList of
' per-dimension set lists, formulas, properties, member names and named sets, plus filter, sort,
' percentage and formatting options. Methods that change a dimension first raise
' BeforeOLAPDataChanged, then OLAPDataChanged, and pass the dimension and hierarchy, or Nothing
' for changes that span the whole definition. The five nested lists are WithEvents fields, and the
' handlers at the end re-raise their events as these two. Drill methods rewrite a dimension's
' MDXList according to Expand, some after querying the cube through MDXBuilder, and
' GetDimensionSet turns the active sets into an MDX set string. Copies go through an XmlSerializer
' round trip, while ISerializable writes every public instance property by name and restores it
' through its setter.
Imports System.Text
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization


''' <summary>
''' Primary class containing data for OLAP report definition
''' </summary>
''' <LastUpdateDate>9/13/03 - Added events.  Fired only in methods that alter the data</LastUpdateDate>
<Serializable()> _
Partial Public Class OLAPData
    Implements Interfaces.IOLAPData, ISerializable

    ''' <summary>
    ''' XmlSerializer also uses this constructor when GetOLAPDataCopy deserializes. Calling
    ''' Initialize here means the lists exist and the enum fields start at their None values rather
    ''' than at enum value 0.
    ''' </summary>
    Public Sub New()
        Initialize()
    End Sub

    ''' <summary>
    ''' Deserialization constructor for ISerializable. It does not call Initialize, so lists and
    ''' settings come only from the entries GetObjectData wrote, and fields without a matching entry
    ''' keep their declaration initializers, such as Expand True.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext)

        Dim enumerator As SerializationInfoEnumerator
        Dim setter As Reflection.MethodInfo
        Dim property1 As Reflection.PropertyInfo
        Try
            enumerator = info.GetEnumerator()
            Do While enumerator.MoveNext()
                ' Each entry name is looked up as a public instance property of the runtime type.
                ' A name that matches no property leaves property1 Nothing, and the resulting
                ' NullReferenceException is rethrown below.
                property1 = Me.GetType().GetProperty(enumerator.Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
                setter = property1.GetSetMethod
                ' Properties without a setter are skipped, so their values are not restored from
                ' the stream.
                If Not setter Is Nothing Then
                    ' Setters run with their normal logic, including value comparisons and
                    ' RaiseEvent, but no handler can be attached yet. Setting a list property
                    ' assigns a WithEvents field, which connects the Handles methods below to the
                    ' restored list.
                    setter.Invoke(Me, New Object() {enumerator.Value})
                End If
            Loop
        Catch ex As Exception
            ' Any failure surfaces as a plain Exception with the original message and the original
            ' exception as inner exception.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one entry per public instance property, named after the property and holding its
    ''' getter's current value. The constructor above reads entries back by the same names, so
    ''' renaming a public property stops its value from being restored out of streams written under
    ''' the old name.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, _
    ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Dim property1 As System.Reflection.PropertyInfo
        Dim ary() As System.Reflection.PropertyInfo
        Dim getter As Reflection.MethodInfo
        Try
            ' RemoveEmptyCols and RemoveEmptyColsNoEvent read the same field, as do the two Rows
            ' properties, so each of those values is written and later restored twice.
            ary = Me.GetType.GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
            For Each property1 In ary
                getter = property1.GetGetMethod
                info.AddValue(property1.Name, getter.Invoke(Me, Nothing))
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the public constructor and Reset. Only the fields assigned below change, so any
    ''' field not named here keeps its value across a Reset.
    ''' </summary>
    Private Sub Initialize()
        Try
            ' FilterMode and SortDirection are set explicitly because their None values are not 0.
            _enmFilterMode = FilterMode.None
            _enmSortDirection = SortDirection.NONE
            ' Assigning new lists to WithEvents fields moves the Handles methods onto the new
            ' instances. The previous lists then no longer feed this object's events.
            _formulaList = New FormulaList
            _propertyList = New PropertyList
            _DimensionList = New DimensionList
            _memberNameList = New MemberNameList
            _namedSetList = New NamedSetList
            Me._bUserMDX = False
            _bCustomFormattingEnabled = False
            Me._bDivideByEnabled = False
            Me._iNoOfDecimals = -1
            Me._enmPercentageCalc = PercentageCalculation.None
            Me._enmPercentageRelation = PercentageRelation.Parent
            ' A newly built or reset definition counts as dirty, that is, not yet executed.
            Me._bDirtyFlag = True
            _bIncludeCellProperties = True
            _bUseServerFormatting = False

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deep copy by XML round trip. The copy is built by the public constructor and then filled
    ''' through the public read/write properties that XmlSerializer writes, so no event subscriber
    ''' of this object carries over to the copy.
    ''' </summary>
    Public Function GetOLAPDataCopy() As OLAPData
        Dim xo As New XmlRootAttribute
        Dim ms As MemoryStream
        Dim res As OLAPData, xs As XmlSerializer
        Try
            ms = New MemoryStream
            xs = New XmlSerializer(GetType(OLAPData))
            xs.Serialize(ms, Me)
            ' Rewinds the stream so Deserialize starts at the first byte Serialize wrote.
            ms.Seek(0, SeekOrigin.Begin)
            res = CType(xs.Deserialize(ms), OLAPData)
            Return res
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function


#Region " Members "

    ''' <summary>
    ''' The five nested lists are WithEvents so the handlers in the Event methods region can relay
    ''' their before and after events as this object's events.
    ''' </summary>
    Private WithEvents _memberNameList As MemberNameList
    Private WithEvents _namedSetList As NamedSetList
    Private WithEvents _formulaList As FormulaList
    Private WithEvents _propertyList As PropertyList
    Private WithEvents _DimensionList As DimensionList
    ''' <summary>
    ''' Server, database and cube start empty, and neither Initialize nor Reset touches them or the
    ''' connection.
    ''' </summary>
    Private _sServer As String = String.Empty
    Private _sDatabase As String = String.Empty
    Private _sCube As String = String.Empty
    Private _conn As Connection
    Private _sProvider As String
    ''' <summary>
    ''' When True the MDX text counts as user-written, and the MDX setter then raises events on a
    ''' change.
    ''' </summary>
    Private _bUserMDX As Boolean
    Private _sMDX As String = String.Empty
    Private _sFilterMeasure As String = String.Empty ' The unique name of a measure in the cube
    Private _sFilterTuple As String = String.Empty ' a tuple that defines the SliceMembers for the filtermeasure, e.g. [product].[products].[group].[drinks]
    Private _enmFilterMode As FilterMode   ' an Enumeration of the filtermethod, e.g. Top10
    ''' <summary>
    ''' Both filter bounds start at -1. Their setters raise events only while a filter mode other
    ''' than None is set.
    ''' </summary>
    Private _iFilterLowerValue As Double = -1 ' numeric value that defines the lowervalue - if neccesary
    Private _iFilterUpperValue As Double = -1 ' numeric value that defines the uppervalue - if neccesary
    Private _sSortTuple As String = String.Empty
    Private _enmSortDirection As SortDirection
    Private _enmPercentageCalc As PercentageCalculation
    Private _enmPercentageRelation As PercentageRelation
    Private _sCustomFormat As String = String.Empty
    ''' <summary>
    ''' Starts at -1 and is not reset by Initialize, unlike DivideByEnabled.
    ''' </summary>
    Private _dDivideByNumber As Double = -1
    Private _bDivideByEnabled As Boolean = False
    Private _iNoOfDecimals As Short = -1
    Private _bCustomFormattingEnabled As Boolean = False
    ''' <summary>
    ''' Each remove-empty flag is reachable through two properties, one that raises events and one
    ''' that stays silent.
    ''' </summary>
    Private _bRemoveEmptyCols As Boolean = False
    Private _bRemoveEmptyRows As Boolean = False
    Private _bUseServerFormatting As Boolean
    Private _bVisualTotals As Boolean = False
    Private _bIncludeCellProperties As Boolean
    Private _bKeepExpandedMembers As Boolean
    ''' <summary>
    ''' Selects how DrillDown and DrillUp edit a dimension. True adds or removes only child sets and
    ''' keeps the rest, while False replaces the whole MDXList.
    ''' </summary>
    Private _bExpand As Boolean = True
    ''' <summary>
    ''' The initializer is False, but Initialize sets True, so a constructed or reset object starts
    ''' dirty. The ISerializable constructor takes the value from the stream instead.
    ''' </summary>
    Private _bDirtyFlag As Boolean = False ' Internal Flag that signals the dirty state of the object

#End Region

#Region "Public Enum"
    ''' <summary>
    ''' ASC is 0 and NONE is 4, so a field left at its default would mean ASC.
    ''' </summary>
    Public Enum SortDirection
        ASC
        DESC
        BASC
        BDESC
        NONE
    End Enum

    ''' <summary>
    ''' Above is 0 and None, declared last, is 9, so an unassigned field would mean Above.
    ''' </summary>
    Public Enum FilterMode
        Above 'Return the members whose values are greater than <Value> in <Measure>.
        Below  'Return the members whose values are less than <Value> in <Measure>.
        Between  'Return the members whose values are between <lowerValue> and <upperValue> in <Measure>.
        TopCount  '<count> items having the highest values in <Measure>
        BottomCount '<count> items having the lowest values in <Measure>.
        BottomPercent 'Lowest <value> percent of the sum of the values in <Measure>
        TopPercent  'Highest <value> percent of the sum of the values in<Measure>.
        TopSum   '<value> members having the highest values in <Measure>.
        BottomSum '<value> members having the lowest values in <Measure>.
        None
    End Enum

    ''' <summary>
    ''' None is 0 here, so the field default and the Initialize value agree.
    ''' </summary>
    Public Enum PercentageCalculation
        None
        Column
        Row
        Total
    End Enum

    Public Enum PercentageRelation
        Parent
        TopMember
    End Enum

    ''' <summary>
    ''' Declaration order gives DrillDown 0, DrillUp 1, NoDrill 2, Level 3, DefaultMember 4 and
    ''' KeepChildren 5, so reordering changes the values.
    ''' </summary>
    Public Enum DrillAction
        ' Must be consistent with Member Constants
        DrillDown
        DrillUp
        NoDrill
        Level
        DefaultMember
        KeepChildren
    End Enum
#End Region

#Region " Methods Public"
    ''' <summary>
    ''' Appends every MDXSet in setList to the dimension's MDXList. A dimension not yet in
    ''' DimensionList is first added as a slicer.
    ''' </summary>
    Public Sub AddSets(ByVal dimension As String, _
    ByVal hierarchy As String, ByVal setList As ArrayList)
        Dim dimContainer As DimensionContainer
        Dim found As Boolean = False
        Dim set1 As MDXSet
        Try
            ' The before-event is raised even for an empty setList, while the after-event below
            ' fires only if at least one set was added.
            RaiseEvent BeforeOLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(dimension, hierarchy))
            dimContainer = _DimensionList.GetDimension(dimension, hierarchy)
            ' For a new container, ClearDimension finds it at once, raises its own before and
            ' after pair nested inside this one, and empties its MDXList.
            If dimContainer Is Nothing Then
                dimContainer = Me.DimensionList.Add(dimension, hierarchy, _
                DimensionContainer.DimensionType.Slicer)
                ClearDimension(dimension, hierarchy)
            End If
            ' For Each converts each element of the untyped ArrayList to MDXSet. An element of
            ' another type throws InvalidCastException, which is rethrown as ApplicationException,
            ' and sets added before it stay in the list.
            For Each set1 In setList
                dimContainer.MDXList.AddSet(set1.uniqueName, set1.MDX, _
                set1.DrillAction, set1.LevelDepth)
                found = True
            Next
            If found Then
                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(dimension, hierarchy))
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as AddSets, but it fills MDXExceptList, the list that CountEliminatedMembers
    ''' counts and RemoveEliminatedMembers clears.
    ''' </summary>
    Public Sub AddExceptSets(ByVal dimension As String, _
    ByVal hierarchy As String, ByVal setList As ArrayList)
        Dim dimContainer As DimensionContainer
        Dim set1 As MDXSet
        Try
            RaiseEvent BeforeOLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(dimension, hierarchy))
            dimContainer = _DimensionList.GetDimension(dimension, hierarchy)
            If dimContainer Is Nothing Then
                dimContainer = Me.DimensionList.Add(dimension, hierarchy, _
                DimensionContainer.DimensionType.Slicer)
                Me.ClearDimension(dimension, hierarchy)
            End If
            For Each set1 In setList
                dimContainer.MDXExceptList.AddSet(set1.uniqueName, set1.MDX, set1.DrillAction, set1.LevelDepth)
            Next
            ' Unlike AddSets, the after-event is raised even when setList was empty.
            RaiseEvent OLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(dimension, hierarchy))
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Single-set form of AddExceptSets. A missing dimension is created as a slicer first.
    ''' </summary>
    Public Sub AddExceptSet(ByVal dimension As String, _
    ByVal hierarchy As String, ByVal uniqueName As String, _
    ByVal mdx As String, ByVal drill As DrillAction, _
    ByVal levelDepth As Integer)
        Dim dimContainer As DimensionContainer
        Try
            RaiseEvent BeforeOLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(dimension, hierarchy))
            dimContainer = _DimensionList.GetDimension(dimension, hierarchy)
            If dimContainer Is Nothing Then
                dimContainer = Me.DimensionList.Add(dimension, hierarchy, _
                DimensionContainer.DimensionType.Slicer)
                Me.ClearDimension(dimension, hierarchy)
            End If
            dimContainer.MDXExceptList.AddSet(uniqueName, mdx, drill, levelDepth)
            RaiseEvent OLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(dimension, hierarchy))
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Single-set form of AddSets. The set goes into MDXList with the given drill action and level
    ''' depth, and a missing dimension is created as a slicer first.
    ''' </summary>
    Public Sub AddSet(ByVal dimension As String, _
    ByVal hierarchy As String, ByVal uniqueName As String, _
    ByVal mdx As String, ByVal drill As DrillAction, _
    ByVal levelDepth As Integer)
        Dim dimContainer As DimensionContainer
        Try
            RaiseEvent BeforeOLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(dimension, hierarchy))
            dimContainer = _DimensionList.GetDimension(dimension, hierarchy)
            If dimContainer Is Nothing Then
                dimContainer = Me.DimensionList.Add(dimension, hierarchy, _
                DimensionContainer.DimensionType.Slicer)
                Me.ClearDimension(dimension, hierarchy)
            End If
            dimContainer.MDXList.AddSet(uniqueName, mdx, drill, levelDepth)
            RaiseEvent OLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(dimension, hierarchy))
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds the children of parentMember to an existing dimension, optionally with the parent
    ''' itself in front. Unlike AddSet it never creates a missing dimension, and in that case only
    ''' the before-event is raised.
    ''' </summary>
    Public Sub AddChildren(ByVal dimension As String, _
    ByVal hierarchy As String, ByVal parentMember As String, _
    ByVal levelDepth As Integer, ByVal includeParent As Boolean)
        Dim dimContainer As DimensionContainer
        Dim set1, set2 As MDXSet
        Try
            RaiseEvent BeforeOLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(dimension, hierarchy))
            dimContainer = Me.DimensionList.GetDimension(dimension, hierarchy)
            If Not dimContainer Is Nothing Then
                If includeParent Then
                    set1 = New MDXSet(parentMember, parentMember, _
                    OLAPData.DrillAction.NoDrill, levelDepth)
                    dimContainer.MDXList.Add(set1)
                End If
                ' For parentMember "[Time].[2003]" this adds a DrillDown set named "[Time].[2003]"
                ' with MDX "[Time].[2003].Children". With includeParent, a NoDrill set with MDX
                ' "[Time].[2003]" comes first.
                set2 = New MDXSet(parentMember, String.Concat(parentMember, _
                ".Children"), _
                OLAPData.DrillAction.DrillDown, levelDepth)
                dimContainer.MDXList.Add(set2)
                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(dimension, hierarchy))
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Sub AddAllMembersInLevel(ByVal dimension As String, _
    ByVal hierarchy As String, ByVal levelDepth As Integer)
        Dim dimContainer As DimensionContainer
        Dim set1 As MDXSet
        Try
            RaiseEvent BeforeOLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(dimension, hierarchy))
            dimContainer = Me.DimensionList.GetDimension(dimension, hierarchy)
            If Not dimContainer Is Nothing Then
                ' Earlier sets are dropped, so the level set is the only entry in MDXList.
                ' MDXExceptList is left as it is.
                dimContainer.MDXList.Clear()
                ' For dimension "Time", hierarchy "" and levelDepth 2 the MDX is
                ' "[Time].Levels(2).AllMembers", and with hierarchy "Fiscal" it is
                ' "[Time].[Fiscal].Levels(2).AllMembers". hierarchy must not be Nothing, since its
                ' Length is read.
                set1 = New MDXSet(String.Empty, _
                String.Concat("[", dimension, "]", _
                IIf(hierarchy.Length = 0, String.Empty, ".[" & hierarchy & "]"), _
                ".Levels(" & levelDepth.ToString & ").AllMembers"), _
                DrillAction.Level, levelDepth)
                dimContainer.MDXList.Add(set1)
                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(dimension, hierarchy))
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Used to add all members in a level by first using a GetMembersInLevel
    ''' as opposed to the .AllMembers way.  This allows one to get aliases also
    ''' </summary>
    ''' <param name="dimContainer">a reference object whose MDXList will receive the members</param>
    ''' <param name="level">The level number of the level to expand data into MDXList</param>
    Public Sub AddMembersInLevel(ByRef dimContainer As DimensionContainer, ByVal level As Integer)
        Dim i As Integer
        Dim cellset As ADOMD.Cellset
        Dim member1 As ADOMD.Member
        Dim pos1 As ADOMD.Position
        Try
            ' The event arguments come from the container's own names, so dimContainer must not be
            ' Nothing.
            RaiseEvent BeforeOLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(dimContainer.Dimension, _
            dimContainer.Hierarchy))
            ' Reads axis 0 of the cellset from MDXBuilder.GetMembersInLevel and takes the first
            ' member of each position. Sets are appended, so anything already in MDXList remains.
            cellset = MDXBuilder.GetMembersInLevel(Me, dimContainer.Dimension, dimContainer.Hierarchy, level)
            For i = 0 To cellset.Axes.Item(0).Positions.Count - 1

                pos1 = cellset.Axes(0).Positions(i)
                member1 = pos1.Members(0)
                ' For member "[Time].[2003]" this adds "{[Time].[2003]}" as NoDrill and, outside
                ' Measures, "{[Time].[2003].CHILDREN}" as DrillDown, both at the member's own
                ' level depth.
                dimContainer.MDXList.AddSet(member1.UniqueName, String.Concat("{" & member1.UniqueName, "}"), DrillAction.NoDrill, member1.LevelDepth)
                If dimContainer.Dimension <> "Measures" Then
                    dimContainer.MDXList.AddSet(member1.UniqueName, String.Concat("{" & member1.UniqueName, ".CHILDREN}"), DrillAction.DrillDown, member1.LevelDepth)
                End If
            Next
            RaiseEvent OLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(dimContainer.Dimension, _
            dimContainer.Hierarchy))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the set from MDXList only, leaving the except list alone. A missing dimension yields
    ''' only the before-event.
    ''' </summary>
    Public Sub RemoveSet(ByVal dimension As String, _
    ByVal hierarchy As String, ByVal uniqueName As String)
        Dim dimContainer As DimensionContainer
        Try
            RaiseEvent BeforeOLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(dimension, hierarchy))
            dimContainer = _DimensionList.GetDimension(dimension, hierarchy)
            If Not dimContainer Is Nothing Then
                dimContainer.MDXList.RemoveSet(uniqueName)
                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(dimension, hierarchy))
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empties MDXList but leaves MDXExceptList. The Add methods call it right after creating a
    ''' slicer container.
    ''' </summary>
    Public Sub ClearDimension(ByVal dimension As String, ByVal hierarchy As String)
        Dim dimContainer As DimensionContainer
        Try
            ' Only send BeforeEvent when dimcontainer exists
            dimContainer = Me.DimensionList.GetDimension(dimension, hierarchy)
            If Not dimContainer Is Nothing Then
                RaiseEvent BeforeOLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(dimension, hierarchy))
                dimContainer.MDXList.Clear()
                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(dimension, hierarchy))
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' For each child of uniqueName returned by MDXBuilder.GetChildren, appends a DrillDown set
    ''' whose MDX is that child plus ".Children". A child "[Time].[2003].[Q1]" gives
    ''' "[Time].[2003].[Q1].Children" at Q1's level depth. Nothing changes and no event fires when
    ''' the dimension is missing.
    ''' </summary>
    Public Sub DrillDownToLevel(ByVal dimension As String, _
    ByVal hierarchy As String, ByVal uniqueName As String, _
    ByVal levelCount As Integer)
        Dim ds As ADOMD.Cellset
        Dim dimContainer As DimensionContainer
        Dim ix As Integer
        Dim member1 As ADOMD.Member
        Dim uniquename1 As String
        Try
            dimContainer = Me.DimensionList.GetDimension(dimension, _
            hierarchy)
            If Not dimContainer Is Nothing Then
                RaiseEvent BeforeOLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(dimension, hierarchy))
                ds = MDXBuilder.GetChildren(Me, uniqueName)
                For ix = 0 To ds.Axes(0).Positions.Count - 1
                    member1 = ds.Axes(0).Positions(ix).Members(0)
                    uniquename1 = member1.UniqueName
                    dimContainer.MDXList.Add(New MDXSet(uniquename1, _
                    String.Concat(uniquename1, _
                    ".Children"), DrillAction.DrillDown, member1.LevelDepth))
                Next

                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(dimension, hierarchy))
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calculated members found in FormulaList cannot be drilled, so the method returns with no
    ''' change and no events.
    ''' </summary>
    Public Sub DrillDown(ByVal dimension As String, _
    ByVal hierarchy As String, ByVal uniquename As String, ByVal levelDepth As Integer)
        Dim dimContainer As DimensionContainer
        Dim uniquename1 As String
        Try
            If Me.FormulaList.ExistsByUniqueName(uniquename) Then
                Return
            End If
            dimContainer = Me.DimensionList.GetDimension(dimension, hierarchy)
            If Not dimContainer Is Nothing Then
                ' Slicer dimensions are skipped entirely, also without events.
                If dimContainer.GetDimensionType <> DimensionContainer.DimensionType.Slicer Then
                    RaiseEvent BeforeOLAPDataChanged(Me, _
                    New OLAPDataChangedEventArgs(dimension, hierarchy))
                    uniquename1 = String.Concat(uniquename, ".CHILDREN")
                    'only replace selected tuple in list if an object lost focus 
                    'from a triggered event from rep
                    'then can be assumed that this object does not allow multiple selected members
                    If Me.Expand = False Then
                        ' With Expand False the list is replaced. For "[Time].[2003]" at depth 1
                        ' it becomes a NoDrill set "[Time].[2003]" followed by a DrillDown set
                        ' "[Time].[2003].CHILDREN".
                        dimContainer.MDXList.Clear()
                        dimContainer.MDXList.AddSet(uniquename, uniquename, DrillAction.NoDrill, levelDepth)
                        dimContainer.MDXList.AddSet(uniquename, uniquename1, DrillAction.DrillDown, levelDepth)
                    Else
                        ' With Expand True, earlier DrillDown sets of this member and its
                        ' descendants are removed first, so a repeated drill-down leaves one
                        ' children set and collapses deeper expansions. The member's own NoDrill
                        ' entry is not added here, so the list keeps whatever it already held.
                        RemoveMembers(DrillAction.DrillDown, dimContainer, uniquename, levelDepth)
                        dimContainer.MDXList.AddSet(uniquename, uniquename1, DrillAction.DrillDown, levelDepth)
                    End If
                    RaiseEvent OLAPDataChanged(Me, _
                    New OLAPDataChangedEventArgs(dimension, hierarchy))
                End If
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a container named "Measures" sits on columns or rows; slicer placement
    ''' does not count. With no return type declared, the Boolean comes back boxed as Object.
    ''' </summary>
    Public Function ExistsMeasureAsAxis()
        Dim measuresFound As Boolean = False
        Dim ary As ArrayList
        Dim dimension1 As DimensionContainer
        Try
            ary = Me.DimensionList.GetDimensions(DimensionContainer.DimensionType.Col)
            For Each dimension1 In ary
                If dimension1.Dimension = "Measures" Then
                    measuresFound = True
                    Exit For
                End If
            Next
            ' Exit For above leaves only the first loop, so rows are still scanned after a match
            ' on columns. The result is the same either way.
            ary = Me.DimensionList.GetDimensions(DimensionContainer.DimensionType.Row)
            For Each dimension1 In ary
                If dimension1.Dimension = "Measures" Then
                    measuresFound = True
                    Exit For
                End If
            Next
            Return measuresFound
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Formulas are skipped as in DrillDown, but unlike DrillDown, slicer dimensions are not
    ''' excluded here.
    ''' </summary>
    Public Sub DrillUp(ByVal dimension As String, ByVal hierarchy As String, _
    ByVal uniqueName As String, ByVal levelDepth As Integer)
        Dim dimContainer As DimensionContainer
        Dim name As String
        Dim uniquename1 As String
        Try
            If Me.FormulaList.ExistsByUniqueName(uniqueName) Then
                Return
            End If
            dimContainer = Me.DimensionList.GetDimension(dimension, hierarchy)
            If Not dimContainer Is Nothing Then
                name = dimContainer.Dimension
                RaiseEvent BeforeOLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(dimension, hierarchy))
                ' Expand True collapses the member by removing its DrillDown set and those of its
                ' descendants. Its NoDrill entry stays.
                If Me.Expand Then
                    RemoveMembers(DrillAction.DrillUp, dimContainer, uniqueName, levelDepth)
                Else
                    ' With Expand False at depth 0 nothing changes, but both events are still
                    ' raised. Otherwise the list becomes the parent plus its children: for
                    ' "[Time].[2003].[Q1]" with parent "[Time].[2003]" it holds "[Time].[2003]"
                    ' NoDrill and "[Time].[2003].CHILDREN" DrillDown, both stored with the passed
                    ' levelDepth.
                    If levelDepth <> 0 Then
                        dimContainer.MDXList.Clear()
                        uniquename1 = MDXBuilder.GetParentUniqueName(Me, uniqueName)
                        dimContainer.MDXList.Add( _
                        New MDXSet(uniquename1, uniquename1, DrillAction.NoDrill, levelDepth))
                        dimContainer.MDXList.Add( _
                        New MDXSet(uniquename1, String.Concat(uniquename1, ".CHILDREN"), DrillAction.DrillDown, levelDepth))
                    End If
                End If
                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(dimension, hierarchy))
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one dimension's MDX set from the active MDXList entries, comma-joined inside braces;
    ''' inactive entries are skipped and MDXExceptList is not consulted. Returns an empty string
    ''' when the dimension is missing or its list is empty.
    ''' </summary>
    Public Function GetDimensionSet(ByVal dimension As String, _
    ByVal hierarchy As String, ByVal includeCalculatedMembers As Boolean) As String
        Dim dimContainer As DimensionContainer
        Dim sql As New StringBuilder
        Dim mdxSet1 As MDXSet
        Try
            dimContainer = Me.DimensionList.GetDimension(dimension, hierarchy)
            If Not dimContainer Is Nothing Then
                If dimContainer.MDXList.Count <> 0 Then
                    ' For a non-Measures dimension with includeCalculatedMembers, the active sets
                    ' "[Time].[2003]" and "[Time].[2003].CHILDREN" give
                    ' "AddCalculatedMembers({[Time].[2003],[Time].[2003].CHILDREN})". Measures
                    ' never gets the wrapper.
                    If dimContainer.Dimension <> "Measures" And includeCalculatedMembers Then
                        sql.Append("AddCalculatedMembers(")
                    End If
                    sql.Append("{")
                    For Each mdxSet1 In dimContainer.MDXList
                        If mdxSet1.Active Then

                            sql.Append(String.Concat(mdxSet1.MDX, ","))
                        End If
                    Next
                    ' Drops the comma appended after the last active set.
                    sql.Remove(sql.Length - 1, 1)
                    sql.Append("}")
                    If dimContainer.Dimension <> "Measures" And includeCalculatedMembers Then
                        sql.Append(")")
                    End If
                End If
            End If
            Return sql.ToString
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Picks an unused formula name in the FormulaList of od, not of this object. It returns
    ''' "Ratio" if free, otherwise the first missing name in "Ratio1", "Ratio2" and so on. With
    ''' "Ratio" and "Ratio1" present it returns "Ratio2", and with "Ratio" and "Ratio2" present it
    ''' returns "Ratio1".
    ''' </summary>
    Public Function GetPercentageUniqeName(ByVal od As OLAPData) As String
        Dim ix As Integer
        Dim measure As Formula
        Dim measureName As String
        Try
            measure = od.FormulaList.FindByFormulaName("Ratio")
            If Not measure Is Nothing Then
                ' The loop stops at the first gap in the numbering, so the Int32.MaxValue bound is
                ' only an upper limit.
                For ix = 1 To Int32.MaxValue
                    measure = od.FormulaList.FindByFormulaName( _
                    String.Concat("Ratio", ix.ToString))
                    If measure Is Nothing Then
                        measureName = String.Concat("Ratio", ix.ToString)
                        Exit For
                    End If
                Next
            Else
                measureName = "Ratio"
            End If
            Return measureName
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Stored without events. Initialize sets it to False.
    ''' </summary>
    Public Property UseServerFormatting() As Boolean
        Get
            Return _bUseServerFormatting
        End Get
        Set(ByVal Value As Boolean)
            _bUseServerFormatting = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the size of MDXExceptList, or -1 for a missing dimension, so callers can tell an
    ''' absent dimension from one with no exclusions.
    ''' </summary>
    Public Function CountEliminatedMembers(ByVal dimension As String, _
    ByVal hierarchy As String) As Integer
        Dim count As Integer
        Dim dimContainer As DimensionContainer
        Try
            dimContainer = Me.DimensionList.GetDimension(dimension, hierarchy)
            If Not dimContainer Is Nothing Then
                count = dimContainer.MDXExceptList.Count
            Else
                count = -1
            End If
            Return count
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Clears every excluded set of a dimension and sets DirtyFlag before raising events. When the
    ''' except list is already empty, nothing happens, not even events.
    ''' </summary>
    Public Sub RemoveEliminatedMembers(ByVal dimension As String, _
    ByVal hierarchy As String)
        Dim dimContainer As DimensionContainer
        Try
            dimContainer = Me.DimensionList.GetDimension(dimension, hierarchy)
            If Not dimContainer Is Nothing Then
                If dimContainer.MDXExceptList.Count <> 0 Then
                    _bDirtyFlag = True
                    RaiseEvent BeforeOLAPDataChanged(Me, _
                    New OLAPDataChangedEventArgs(dimension, hierarchy))
                    dimContainer.MDXExceptList.Clear()
                    RaiseEvent OLAPDataChanged(Me, _
                    New OLAPDataChangedEventArgs(dimension, hierarchy))
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes each excluded set whose unique name matches exactly, duplicates included. It raises
    ''' no events and leaves DirtyFlag alone, unlike the two-argument overload.
    ''' </summary>
    Public Sub RemoveEliminatedMembers(ByVal dimension As String, _
    ByVal hierarchy As String, ByVal uniquename As String)
        Dim dimContainer As DimensionContainer
        Dim mdxSet1 As MDXSet
        Dim ix As Integer
        Try
            dimContainer = Me.DimensionList.GetDimension(dimension, hierarchy)
            If Not dimContainer Is Nothing Then
                ' Runs backwards so that removing an entry does not shift the indices still to be
                ' visited.
                For ix = dimContainer.MDXExceptList.Count - 1 To 0 Step -1
                    mdxSet1 = CType(dimContainer.MDXExceptList(ix), MDXSet)
                    If mdxSet1.uniqueName = uniquename Then
                        dimContainer.MDXExceptList.Remove(mdxSet1)
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Expand mode: removes the children set of uniqueName and the sets of its descendants
    ''' (unique names that start with uniqueName and a dot). DrillUp collapses the member this
    ''' way, and DrillDown clears what an earlier expansion left before adding the children again.
    ''' </summary>
    Private Sub RemoveMembers(ByVal drill As DrillAction, ByVal dimContainer As DimensionContainer, _
    ByVal uniqueName As String, ByVal levelDepth As Integer)
        Dim mdxSet1 As MDXSet
        ' Runs backwards for the same reason: a removal shifts only entries already visited.
        For ix As Integer = dimContainer.MDXList.Count - 1 To 0 Step -1
            mdxSet1 = CType(dimContainer.MDXList(ix), MDXSet)
            ' Only DrillDown sets match. For "[Time].[2003]" it removes sets named "[Time].[2003]"
            ' and "[Time].[2003].[Q1]", but keeps "[Time].[20031]", "[Time].[2004]" and every
            ' NoDrill set.
            If mdxSet1.DrillAction = DrillAction.DrillDown And (mdxSet1.uniqueName = uniqueName _
            Or mdxSet1.uniqueName.StartsWith(uniqueName & ".")) Then
                dimContainer.MDXList.Remove(mdxSet1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Report > Reset Report: every default of a new definition again, with fresh lists. Server,
    ''' database, cube and connection stay.
    ''' </summary>
    Public Sub Reset()
        ' Nothing for both arguments marks a change to the whole definition rather than to one
        ' dimension.
        RaiseEvent BeforeOLAPDataChanged(Me, New OLAPDataChangedEventArgs(Nothing, Nothing))
        ' Initialize resets the lists, filter and sort modes, percentage settings, decimals, the
        ' divide-by, custom-formatting, user-MDX, server-formatting and cell-property flags, and
        ' DirtyFlag. The MDX text, filter measure, tuple and bounds, sort tuple, divide-by number,
        ' custom format, empty row and column flags, visual totals, Expand and KeepExpandedMembers
        ' keep their values.
        Initialize()
        RaiseEvent OLAPDataChanged(Me, New OLAPDataChangedEventArgs(Nothing, Nothing))
    End Sub

    ''' <summary>
    ''' Keeps one dimension, drops the others, and places the kept one on columns at index 0. When
    ''' the dimension is not present, nothing changes and no event is raised.
    ''' </summary>
    Public Sub KeepDimension(ByVal dimension As String, ByVal hierarchy As String)
        Dim dimContainer As DimensionContainer
        Dim ix As Integer
        Try
            If Me.DimensionList.ExistsDimension(dimension, hierarchy) Then
                RaiseEvent BeforeOLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(dimension, hierarchy))
                ' Runs backwards so RemoveAt does not shift unvisited indices.
                For ix = Me.DimensionList.Count - 1 To 0 Step -1
                    dimContainer = CType(Me.DimensionList(ix), DimensionContainer)
                    ' With an empty hierarchy, only hierarchy-less containers of other dimensions
                    ' are removed. From Time(""), Product("") and Time("Fiscal"),
                    ' KeepDimension("Time", "") removes Product only, while KeepDimension("Time",
                    ' "Fiscal") removes Time("") and Product. hierarchy must not be Nothing.
                    If hierarchy.Length = 0 Then
                        If dimContainer.Dimension <> dimension And dimContainer.Hierarchy.Length = 0 Then
                            Me.DimensionList.RemoveAt(ix)
                        End If
                    Else
                        If Not (dimContainer.Dimension = dimension And dimContainer.Hierarchy = hierarchy) Then
                            Me.DimensionList.RemoveAt(ix)
                        End If
                    End If
                Next
                dimContainer = Me.DimensionList.GetDimension(dimension, hierarchy)
                dimContainer.SetDimensionType(DimensionContainer.DimensionType.Col)
                dimContainer.Index = 0
                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(dimension, hierarchy))
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Relays the named-set list's edit, passing the list's own sender and arguments.
    ''' </summary>
    Public Event NamedSetEdited(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised before a change. It carries the affected dimension and hierarchy, or Nothing for both
    ''' when the change spans the definition or is relayed from a nested list's before-event.
    ''' </summary>
    Public Event BeforeOLAPDataChanged(ByVal sender As Object, ByVal e As OLAPDataChangedEventArgs)
    ''' <summary>
    ''' Raised after a change. Some methods raise the before-event without this one when they end up
    ''' changing nothing, for example AddSets with an empty list or AddChildren on a missing
    ''' dimension.
    ''' </summary>
    Public Event OLAPDataChanged(ByVal sender As Object, ByVal e As OLAPDataChangedEventArgs)
#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the percentage calulation
    ''' </summary>
    ''' <value>None, Column, Row, Total</value>
    ''' <remarks>
    ''' This property does not denote which dimension or hierarchy to calculate across
    ''' </remarks>
    Public Property [PercentageCalc]() As PercentageCalculation
        Get
            Return _enmPercentageCalc
        End Get
        Set(ByVal Value As PercentageCalculation)
            ' Only a real change raises events, naming "Measures" with an empty hierarchy as the
            ' affected dimension.
            If Value <> Me._enmPercentageCalc Then
                ' Setting the percentage calc will change the olapdata
                RaiseEvent BeforeOLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs("Measures", String.Empty))


                Me._enmPercentageCalc = Value

                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs("Measures", String.Empty))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the relation of the percentage increase or decrease
    ''' </summary>
    ''' <value>Parent or TopMember relation</value>
    Public Property [PercRelation]() As PercentageRelation
        Get
            Return _enmPercentageRelation
        End Get
        Set(ByVal Value As PercentageRelation)
            ' Stored without events, although PercentageCalc raises them.
            Me._enmPercentageRelation = Value

        End Set
    End Property

    ''' <summary>
    ''' XmlElement with the item type makes XmlSerializer write the list's entries directly as
    ''' MemberName elements. NamedSetList, DimensionList, FormulaList and PropertyList use the same
    ''' pattern with their item types.
    ''' </summary>
    <XmlElement(GetType(MemberName))> _
    Public Property MemberNameList() As MemberNameList
        Get
            Return _memberNameList
        End Get
        Set(ByVal Value As MemberNameList)
            ' Assigning the WithEvents field moves the member-name handlers to the new list; after
            ' Nothing is assigned, no list's events are relayed.
            _memberNameList = Value
        End Set
    End Property

    <XmlElement(GetType(NamedSet))> _
    Public Property NamedSetList() As NamedSetList
        Get
            Return _namedSetList
        End Get
        Set(ByVal Value As NamedSetList)
            _namedSetList = Value
        End Set
    End Property

    ''' <summary>
    ''' No events are raised, and Initialize and Reset leave the connection in place.
    ''' </summary>
    Public Property Conn() As Connection
        Get
            Return _conn
        End Get
        Set(ByVal Value As Connection)
            _conn = Value
        End Set
    End Property

    ''' <summary>
    ''' Checks for presence of formula in the list by name
    ''' </summary>
    ''' <param name="name">find formula by name</param>
    ''' <returns>true if exists</returns>
    Public Function ExistsFormula(ByVal name As String) As Boolean
        Dim format1 As Formula
        Dim isFound As Boolean = False
        Try
            For Each format1 In _formulaList
                ' Matches case-insensitively through ToLower, so "ratio" finds "Ratio". A name of
                ' Nothing throws NullReferenceException, which is rethrown as Exception.
                If format1.FormulaName.ToLower = name.ToLower Then
                    isFound = True
                    Exit For
                End If
            Next
            Return isFound
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Property [Cube]() As String
        Get
            Return _sCube
        End Get
        Set(ByVal Value As String)
            _sCube = Value
        End Set
    End Property

    ''' <summary>
    ''' Interface implementation that behaves like SetFilterMode, raising events with no
    ''' dimension named.
    ''' </summary>
    Public Property FilterType() As FilterMode Implements Interfaces.IOLAPData.FilterMode
        Get
            Return _enmFilterMode
        End Get
        Set(ByVal Value As FilterMode)
            If Value <> _enmFilterMode Then
                ' Setting filter mode will change the olapdata
                RaiseEvent BeforeOLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))

                _enmFilterMode = Value

                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))
            End If
        End Set
    End Property


    Public Property [CustomFormat]() As String
        Get
            Return _sCustomFormat
        End Get
        Set(ByVal Value As String)
            _sCustomFormat = Value

        End Set
    End Property

    Public Property VisualTotals() As Boolean
        Get
            Return _bVisualTotals
        End Get
        Set(ByVal Value As Boolean)
            _bVisualTotals = Value
        End Set
    End Property


    ''' <summary>
    ''' Within this class it is set True only by Initialize, the two-argument
    ''' RemoveEliminatedMembers and the dimension moved/removed handler. Only this setter sets it
    ''' back to False.
    ''' </summary>
    Public Property DirtyFlag() As Boolean
        ' This flag is to indicate whether or not the Report has been executed yet
        Get
            Return _bDirtyFlag
        End Get
        Set(ByVal Value As Boolean)
            _bDirtyFlag = Value
        End Set
    End Property

    Public Property KeepExpandedMembers() As Boolean
        Get
            Return _bKeepExpandedMembers
        End Get
        Set(ByVal Value As Boolean)
            _bKeepExpandedMembers = Value
        End Set
    End Property

    Public Property [CustomFormattingEnabled]() As Boolean
        Get
            Return _bCustomFormattingEnabled
        End Get
        Set(ByVal Value As Boolean)
            _bCustomFormattingEnabled = Value
        End Set
    End Property


    Public Property [Database]() As String
        Get
            Return _sDatabase
        End Get
        Set(ByVal Value As String)
            _sDatabase = Value
        End Set
    End Property

    ''' <summary>
    ''' Removes the Formula from list by name
    ''' </summary>
    ''' <param name="formulaName">Name of formula that is in list</param>
    Public Sub RemoveFormula(ByVal formulaName As String)
        Dim formula As Formula
        Try
            ' The collection changes during For Each, but Exit For follows at once, so the
            ' enumerator is not advanced after the removal. Only the first formula with that
            ' exact, case-sensitive name is removed, unlike the case-insensitive ExistsFormula.
            For Each formula In _formulaList
                If formula.FormulaName = formulaName Then
                    ' The event arguments use the removed formula's own dimension and hierarchy.
                    RaiseEvent BeforeOLAPDataChanged(Me, _
                    New OLAPDataChangedEventArgs(formula.Dimension, formula.Hierarchy))
                    _formulaList.Remove(formula)
                    RaiseEvent OLAPDataChanged(Me, _
                    New OLAPDataChangedEventArgs(formula.Dimension, formula.Hierarchy))
                    Exit For
                End If
            Next

        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replacing the list moves the dimension handlers below to the new list.
    ''' </summary>
    <XmlElement(GetType(DimensionContainer))> _
    Public Property [DimensionList]() As DimensionList

        Get
            Return _DimensionList
        End Get
        Set(ByVal Value As DimensionList)
            _DimensionList = Value
        End Set
    End Property


    Public Property [DivideByEnabled]() As Boolean
        Get
            Return _bDivideByEnabled
        End Get
        Set(ByVal Value As Boolean)
            _bDivideByEnabled = Value
        End Set
    End Property


    Public Property [DivideByNumber]() As Double
        Get
            Return _dDivideByNumber
        End Get
        Set(ByVal Value As Double)
            _dDivideByNumber = Value
        End Set
    End Property


    ''' <summary>
    ''' DrillDown and DrillUp read it on every call, and Initialize does not reset it.
    ''' </summary>
    Public Property [Expand]() As Boolean
        Get
            Return _bExpand
        End Get
        Set(ByVal Value As Boolean)
            _bExpand = Value
        End Set
    End Property

    <XmlElement(GetType(Formula))> _
    Public Property [FormulaList]() As FormulaList
        Get
            Return _formulaList
        End Get
        Set(ByVal Value As FormulaList)
            _formulaList = Value
        End Set
    End Property

    Public Property [FilterLowerValue]() As Double
        Get
            Return _iFilterLowerValue
        End Get
        Set(ByVal Value As Double)
            Dim oldValue As Double = _iFilterLowerValue
            ' Events fire only when a filter mode is active and the value changes. With TopCount
            ' set, changing 10 to 5 raises both events, while with None the new value is stored
            ' silently. The old value is captured first so both checks compare against it after
            ' the store.
            If Not _enmFilterMode = FilterMode.None And Not Value = oldValue Then
                RaiseEvent BeforeOLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))
            End If

            _iFilterLowerValue = Value

            If Not _enmFilterMode = FilterMode.None And Not Value = oldValue Then
                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))
            End If
        End Set
    End Property


    ''' <summary>
    ''' Stored without events, as is FilterTuple.
    ''' </summary>
    Public Property [FilterMeasure]() As String
        Get
            Return _sFilterMeasure
        End Get
        Set(ByVal Value As String)
            _sFilterMeasure = Value
        End Set
    End Property


    Public Property [FilterTuple]() As String
        Get
            Return _sFilterTuple
        End Get
        Set(ByVal Value As String)
            _sFilterTuple = Value
        End Set
    End Property


    ''' <summary>
    ''' Follows the same rule as FilterLowerValue: events only while a filter mode is set and the
    ''' value changes.
    ''' </summary>
    Public Property [FilterUpperValue]() As Double
        Get
            Return _iFilterUpperValue
        End Get

        Set(ByVal Value As Double)
            Dim oldValue As Double = _iFilterUpperValue
            If Not _enmFilterMode = FilterMode.None And Not Value = oldValue Then
                RaiseEvent BeforeOLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))
            End If

            _iFilterUpperValue = Value

            If Not _enmFilterMode = FilterMode.None And Not Value = oldValue Then
                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The interface getters return the raw fields; SetFilterMode and SetSortDirection below are
    ''' the matching setters.
    ''' </summary>
    Public Function GetFilterMode() As FilterMode Implements Interfaces.IOLAPData.GetFilterMode
        Return _enmFilterMode
    End Function

    Public Function GetSortDirection() As SortDirection Implements Interfaces.IOLAPData.GetSortDirection
        Return _enmSortDirection
    End Function


    Public Property [IncludeCellProperties]() As Boolean
        Get
            Return _bIncludeCellProperties
        End Get
        Set(ByVal Value As Boolean)
            _bIncludeCellProperties = Value
        End Set
    End Property

    ''' <summary>
    ''' Property accessor for the MDX of OLAPData
    ''' </summary>
    ''' <value>returns mdx text from OLAPData</value>
    Public Property [MDX]() As String
        Get
            Return _sMDX
        End Get
        Set(ByVal Value As String)
            ' Events fire only for changed text while UserMDX is True. Otherwise the text is
            ' stored silently, for example whenever UserMDX is False.
            If Not Value = _sMDX And _bUserMDX Then
                RaiseEvent BeforeOLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))

                _sMDX = Value

                RaiseEvent OLAPDataChanged(Me, New OLAPDataChangedEventArgs(Nothing, Nothing))
            Else
                _sMDX = Value
            End If
        End Set
    End Property


    Public Property [NoOfDecimals]() As Short
        Get
            Return _iNoOfDecimals
        End Get
        Set(ByVal Value As Short)
            _iNoOfDecimals = Value
        End Set
    End Property

    Public Property [RemoveEmptyCols]() As Boolean
        Get
            Return _bRemoveEmptyCols
        End Get
        Set(ByVal Value As Boolean)
            ' If setting is different, report must be run again
            If Not Value = _bRemoveEmptyCols Then
                ' Setting Removeempty has a direct effect on output (mdx)
                RaiseEvent BeforeOLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))

                _bRemoveEmptyCols = Value

                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))

            End If
        End Set
    End Property


    Public Property [RemoveEmptyRows]() As Boolean
        Get
            Return _bRemoveEmptyRows
        End Get
        Set(ByVal Value As Boolean)
            ' If setting is different, report must be run again
            If Not Value = _bRemoveEmptyRows Then
                ' Setting Removeempty has a direct effect on output (mdx)
                RaiseEvent BeforeOLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))

                _bRemoveEmptyRows = Value

                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))

            End If
        End Set
    End Property

    ''' <summary>
    ''' Writes the same field as RemoveEmptyCols but never raises events. The If only skips
    ''' assigning an equal value.
    ''' </summary>
    Public Property [RemoveEmptyColsNoEvent]() As Boolean
        ' Used when setting removeRowsCol flags from mdx building
        Get
            Return _bRemoveEmptyCols
        End Get
        Set(ByVal Value As Boolean)
            If Not value = _bRemoveEmptyCols Then
                _bRemoveEmptyCols = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rows counterpart of RemoveEmptyColsNoEvent, sharing the field of RemoveEmptyRows and raising
    ''' no events.
    ''' </summary>
    Public Property [RemoveEmptyRowsNoEvent]() As Boolean
        Get
            Return _bRemoveEmptyRows
        End Get
        Set(ByVal Value As Boolean)
            If value <> _bRemoveEmptyRows Then
                _bRemoveEmptyRows = value
            End If
        End Set
    End Property


    Public Property [Server]() As String
        Get
            Return _sServer
        End Get
        Set(ByVal Value As String)
            _sServer = Value
        End Set
    End Property


    Public Property [SortTuple]() As String
        Get
            Return _sSortTuple
        End Get
        Set(ByVal Value As String)
            _sSortTuple = Value
        End Set
    End Property


    ''' <summary>
    ''' SortDir and SetSortDirection apply the same rule: events fire only when the direction
    ''' changes.
    ''' </summary>
    Public Property [SortDir]() As SortDirection
        Get
            Return _enmSortDirection
        End Get
        Set(ByVal Value As SortDirection)
            If Not Value = _enmSortDirection Then
                RaiseEvent BeforeOLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))

                _enmSortDirection = Value

                RaiseEvent OLAPDataChanged(Me, _
                New OLAPDataChangedEventArgs(Nothing, Nothing))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Behaves like the FilterType setter: events fire only when the mode changes, with no
    ''' dimension named.
    ''' </summary>
    Public Sub SetFilterMode(ByVal value As FilterMode) Implements Interfaces.IOLAPData.SetFilterMode
        If Not value = _enmFilterMode Then
            ' Setting filter mode will change the olapdata
            RaiseEvent BeforeOLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(Nothing, Nothing))

            _enmFilterMode = value

            RaiseEvent OLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(Nothing, Nothing))
        End If
    End Sub

    Public Sub SetSortDirection(ByVal value As SortDirection) Implements Interfaces.IOLAPData.SetSortDirection
        If Not value = _enmSortDirection Then
            RaiseEvent BeforeOLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(Nothing, Nothing))

            _enmSortDirection = value

            RaiseEvent OLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(Nothing, Nothing))
        End If
    End Sub

    ''' <summary>
    ''' Switching between user-written and generated MDX raises events only when the flag actually
    ''' changes.
    ''' </summary>
    Public Property [UserMDX]() As Boolean
        Get
            Return _bUserMDX
        End Get
        Set(ByVal Value As Boolean)
            If Not Value = _bUserMDX Then
                RaiseEvent BeforeOLAPDataChanged(Me, New OLAPDataChangedEventArgs(Nothing, Nothing))

                _bUserMDX = Value

                RaiseEvent OLAPDataChanged(Me, New OLAPDataChangedEventArgs(Nothing, Nothing))
            End If
        End Set
    End Property

    <XmlElement(GetType(_Property))> _
    Public Property [PropertyList]() As PropertyList
        Get
            Return _propertyList
        End Get
        Set(ByVal Value As PropertyList)
            _propertyList = Value
        End Set
    End Property

#End Region

#Region " Event methods"

    ''' <summary>
    ''' Handles both moved and removed dimensions. The after-event names the container when one is
    ''' given, and DirtyFlag is set either way. The matching before-event comes from
    ''' _DimensionList_DimensionBeforeAdded without a dimension name.
    ''' </summary>
    Private Sub _DimensionList_DimensionMoved(ByVal sender As Object, ByVal e As DimensionListEventArgs) _
    Handles _DimensionList.DimensionMoved, _DimensionList.DimensionRemoved
        If Not e.DimensionContainer Is Nothing Then
            RaiseEvent OLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(e.DimensionContainer.Dimension, _
            e.DimensionContainer.Hierarchy))
        End If
        _bDirtyFlag = True
    End Sub

    ''' <summary>
    ''' Relays added and inserted dimensions under the container's own names. It reads
    ''' e.DimensionContainer without a check, so these list events must carry a container.
    ''' </summary>
    Private Sub _DimensionList_DimensionAddedInserted(ByVal sender As Object, ByVal e As DimensionListEventArgs) _
    Handles _DimensionList.DimensionInserted, _DimensionList.DimensionAdded
        Try
            RaiseEvent OLAPDataChanged(Me, _
            New OLAPDataChangedEventArgs(e.DimensionContainer.Dimension, _
            e.DimensionContainer.Hierarchy))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Formula additions and removals are relayed with the formula's dimension and hierarchy.
    ''' </summary>
    Private Sub _formulaList_FormulaAddedRemoved(ByVal sender As Object, _
    ByVal e As FormulaEventArgs) Handles _formulaList.FormulaRemoved, _formulaList.FormulaAdded
        RaiseEvent OLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(e.Dimension, e.Hierarchy))
    End Sub

    ''' <summary>
    ''' Member-name changes are relayed without a dimension, since the arguments carry none.
    ''' </summary>
    Private Sub _memberNameList_MemberNameAdded(ByVal sender As Object, ByVal e As EventArgs) _
    Handles _memberNameList.MemberNameAdded
        RaiseEvent OLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(Nothing, Nothing))
    End Sub

    Private Sub _memberNameList_MemberNameRemoved(ByVal sender As Object, ByVal e As EventArgs) _
    Handles _memberNameList.MemberNameRemoved
        RaiseEvent OLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(Nothing, Nothing))
    End Sub

    ''' <summary>
    ''' Named-set additions are relayed with the set's dimension and hierarchy, and removals the
    ''' same way.
    ''' </summary>
    Private Sub _namedSetList_NamedSetAdded(ByVal sender As Object, _
    ByVal e As NamedSetEventArgs) Handles _namedSetList.NamedSetAdded
        RaiseEvent OLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(e.Dimension, e.Hierarchy))
    End Sub

    Private Sub _namedSetList_NamedSetRemoved(ByVal sender As Object, ByVal e As NamedSetEventArgs) _
    Handles _namedSetList.NamedSetRemoved
        RaiseEvent OLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(e.Dimension, e.Hierarchy))
    End Sub

    ''' <summary>
    ''' Property additions and removals are relayed with the property's dimension and hierarchy.
    ''' </summary>
    Private Sub _propertyList_PropertyAdded(ByVal sender As Object, _
    ByVal e As PropertyEventArgs) Handles _propertyList.PropertyAdded
        RaiseEvent OLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(e.Dimension, e.Hierarchy))
    End Sub

    Private Sub _propertyList_PropertyRemoved(ByVal sender As Object, _
    ByVal e As PropertyEventArgs) Handles _propertyList.PropertyRemoved
        RaiseEvent OLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(e.Dimension, e.Hierarchy))
    End Sub

    ''' <summary>
    ''' One handler relays the before-events of all four dimension-list operations, always with
    ''' Nothing arguments.
    ''' </summary>
    Private Sub _DimensionList_DimensionBeforeAdded(ByVal sender As Object, ByVal e As EventArgs) _
    Handles _DimensionList.DimensionBeforeInserted, _DimensionList.DimensionBeforeMoved, _
    _DimensionList.DimensionBeforeRemoved, _DimensionList.DimensionBeforeAdded
        RaiseEvent BeforeOLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(Nothing, Nothing))
    End Sub

    ''' <summary>
    ''' All nested-list before-events here are relayed with Nothing arguments, even where the
    ''' matching after-event names a dimension.
    ''' </summary>
    Private Sub _formulaList_FormulaBefore(ByVal sender As Object, ByVal e As EventArgs) _
    Handles _formulaList.FormulaBeforeAdded, _formulaList.FormulaBeforeRemoved
        RaiseEvent BeforeOLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(Nothing, Nothing))
    End Sub

    Private Sub _memberNameList_MemberNameBefore(ByVal sender As Object, ByVal e As EventArgs) _
    Handles _memberNameList.MemberNameBeforeAdded, _memberNameList.MemberNameBeforeRemoved
        RaiseEvent BeforeOLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(Nothing, Nothing))
    End Sub

    Private Sub _namedSetList_NamedSetBefore(ByVal sender As Object, ByVal e As EventArgs) _
    Handles _namedSetList.NamedSetBeforeAdded, _namedSetList.NamedSetBeforeRemoved
        RaiseEvent BeforeOLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(Nothing, Nothing))
    End Sub

    Private Sub _propertyList_PropertyBefore(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles _propertyList.PropertyBeforeAdded, _
    _propertyList.PropertyBeforeRemoved
        RaiseEvent BeforeOLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(Nothing, Nothing))
    End Sub

    ''' <summary>
    ''' After the after-event, NamedSetEdited is re-raised with the list's sender, not this object.
    ''' </summary>
    Private Sub _namedSetList_NamedSetEdited(ByVal sender As Object, ByVal e As EventArgs) _
    Handles _namedSetList.NamedSetEdited
        RaiseEvent OLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(Nothing, Nothing))

        RaiseEvent NamedSetEdited(sender, e)
    End Sub

    ''' <summary>
    ''' A clear relays only the before-event; this handler raises no after-event.
    ''' </summary>
    Private Sub _namedSetList_NamedSetCleared(ByVal sender As Object, ByVal e As EventArgs) _
    Handles _namedSetList.NamedSetCleared
        RaiseEvent BeforeOLAPDataChanged(Me, _
        New OLAPDataChangedEventArgs(Nothing, Nothing))
    End Sub

#End Region
End Class
