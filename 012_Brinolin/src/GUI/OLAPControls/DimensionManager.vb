' Hosts one DimensionMemberContainer per cube dimension in a scrolling panel, laid out in a row
' or, on request, one per tab page of a TabControl. An ordered list of the containers drives
' layout, lookups and reordering. Connect reads the cube's dimensions and hierarchies through
' OLAPMetaData and creates the containers, so the OLAPData property must be set first because its
' connection is reused. The active container's events are re-raised through the WithEvents field,
' while DimensionChanged is wired for every container. When the shared OLAPData reports a change,
' affected containers get fresh member cellsets and counts built from a copy of the query, and
' IntelliSelect narrows the other containers to members that have data for the active container's
' selection.
Namespace GUI.OLAPControls

''' <summary>
''' Represents the space in which <see cref="DimensionMemberContainer"/>s 
''' are contained
''' </summary>
''' <remarks></remarks>
Public Class DimensionManager
    Inherits System.Windows.Forms.Panel

    ''' <summary>
    ''' The width (in pixels) that each <see cref="DimensionMemberContainer"/> is
    ''' created with
    ''' </summary>
    ''' <remarks></remarks>
    Private Const DEFAULTWIDTH As Integer = 180
    Private Const SCROLLBARWIDTH As Integer = 16

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' An enumeration denoting how searching is performed
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SearchMode
        LEFT
        RIGHT
        INSTR
    End Enum

#Region " Events "
    ''' <summary>
    ''' Raised by Reset when any step of the reset fails, just before the exception is rethrown to
    ''' the caller.
    ''' </summary>
    Public Event ResetFailedEvent(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Bubbled from the <see cref="DimensionMemberContainer"/>'s DimensionMoving event
    ''' </summary>
    ''' <remarks></remarks>
    Public Event DimensionMoving(ByVal sender As Object, ByVal e As DimensionMovingEventArgs)

    ''' <summary>
    ''' Occurs when the LayoutMode property has been changed 
    ''' </summary>
    ''' <remarks></remarks>
    Public Event LayoutModeChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Occurs when the Dim of the active <see cref="DimensionMemberContainer"/> has been changed
    ''' </summary>
    ''' <remarks></remarks>
    Public Event DimensionChanged(ByVal sender As Object, ByVal e As DimensionChangedEventArgs)

    ''' <summary>
    ''' Occurs when a checkbox has been checked
    ''' </summary>
    ''' <remarks></remarks>
    Public Event MemberClicked(ByVal sender As Object, ByVal e As MemberClickedEventArgs)

    ''' <summary>
    ''' Bubbled from the <see cref="DimensionMemberContainer"/>'s MouseUp event
    ''' </summary>
    ''' <remarks></remarks>
    Public Event MouseUpEvent(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Occurs when a namedset has been clicked
    ''' </summary>
    ''' <remarks></remarks>
    Public Event NamedSetClicked(ByVal sender As Object, ByVal e As NamedSetEventArgs)

    ''' <summary>
    ''' Occurs before the relevant contextmenu is shown
    ''' </summary>
    ''' <remarks></remarks>
    Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As GUI.Controls.CustomMenuItemEventArgs)

    ''' <summary>
    ''' Occurs when changes have been registered that affect the cube data
    ''' </summary>
    ''' <remarks></remarks>
    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Bubbled from the active DimensionMemberContainer's ActionContextMenuBeforeDisplayed event,
    ''' keeping the container as sender.
    ''' </summary>
    Public Event ActionContextMenuBeforeDisplayed(ByVal sender As Object, ByVal e As ActionEventArgs)
    ''' <summary>
    ''' Bubbled from the <see cref="DimensionMemberContainer"/>'s DimensionMoved event
    ''' </summary>
    ''' <remarks></remarks>
    Public Event DimensionMoved(ByVal sender As Object, ByVal e As DimensionMovingEventArgs)

#End Region

    ''' <summary>
    ''' The active <see cref="DimensionMemberContainer"/>
    ''' </summary>
    ''' <remarks></remarks>
    Dim WithEvents _activeExplorer As DimensionMemberContainer

    ''' <summary>
    ''' The <see cref="OLAPData"/> object beloning to the active <see cref="DimensionMemberContainer"/>
    ''' </summary>
    ''' <remarks></remarks>
    Dim WithEvents _od As OLAP.Data.OLAPData

    ''' <summary>
    ''' The name og the server 
    ''' </summary>
    ''' <remarks></remarks>
    Dim _sServer As String

    ''' <summary>
    ''' The name of the OLAP Database
    ''' </summary>
    ''' <remarks></remarks>
    Dim _sDatabase As String

    ''' <summary>
    ''' The name of the OLAP cube
    ''' </summary>
    ''' <remarks></remarks>
    Dim _sCube As String

    ''' <summary>
    ''' Is <c>true</c> if <see cref="DimensionMemberContainer"/>s should show
    ''' the members as having data when hovering over the relevant member 
    ''' </summary>
    ''' <remarks></remarks>
    Dim _bMark As Boolean

    ''' <summary>
    ''' Is <c>true</c> if <see cref="DimensionMemberContainer"/>s should only
    ''' show members as having data when any member is selected
    ''' </summary>
    ''' <remarks></remarks>
    Dim _bKeep As Boolean

    ''' <summary>
    ''' Is <c>true</c> if the <see cref="DimensionManager"/> should automatically 
    ''' be resized to show all <see cref="DimensionMemberContainer"/> objects
    ''' </summary>
    ''' <remarks></remarks>
    Dim _bExpanded As Boolean

    ''' <summary>
    ''' The Height that the object should 
    ''' automatically be set to when expanded
    ''' </summary>
    ''' <remarks></remarks>
    Dim _iHeight As Integer

    ''' <summary>
    ''' The mode in which members should be searched for 
    ''' </summary>
    ''' <remarks></remarks>
    Dim _enmSearchMode As SearchMode

    ''' <summary>
    ''' Is <c>true</c> if search results should
    ''' be added to the query when searching
    ''' </summary>
    ''' <remarks></remarks>
    Dim _bAddSearchResultWhenSearching As Boolean

    ''' <summary>
    ''' An <see cref="ArrayList"/> containing <see cref="DimensionMemberContainer"/> objects
    ''' </summary>
    ''' <remarks></remarks>
    Private _dimensions As New ArrayList

    ''' <summary>
    ''' Is <c>true</c> if intelliselect should be performed
    ''' </summary>
    ''' <remarks></remarks>
    Private _bDimensionInteraction As Boolean

    ''' <summary>
    ''' The color of member that have data. Defaults to <c>Tan</c>
    ''' </summary>
    ''' <remarks></remarks>
    Private _colorMember As System.Drawing.Color

    ''' <summary>
    ''' The COMMIT-member string for the intelliselect-measure.
    ''' Defaults to <c>[Measures].DefaultMember</c>
    ''' </summary>
    ''' <remarks></remarks>
    Dim _sIntelliSelectMeasure As String

    ''' <summary>
    ''' The color of selected members
    ''' </summary>
    ''' <remarks></remarks>
    Private _memberSelColor As System.Drawing.Color

    ''' <summary>
    ''' The contextmenu of the <see cref="DimensionManager"/>
    ''' </summary>
    ''' <remarks></remarks>
    Friend _ctxMenu As ContextMenu

    ''' <summary>
    ''' Hosts the containers after ShowDimensionsInTabpage(True). Its Visible state tells the Layout
    ''' handler which mode is active.
    ''' </summary>
    Public _tabCtrl As TabControl

    ''' <summary>
    ''' Taken from the OLAPData connection in Connect and ResetDimensions.
    ''' </summary>
    Friend _connObject As Brinolin.OLAP.Data.Connection

    ''' <summary>
    ''' Defaults to True, so data-change notifications rebuild member cellsets until a caller turns
    ''' this off.
    ''' </summary>
    Dim _bExecOLAPDataChangedImpl As Boolean = True

    ''' <summary>
    ''' Stores the panel's starting height in _iHeight and enables intelliselect interaction before
    ''' the defaults and the tab control are set up. The browser argument is not stored by this
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal browser As OLAPBrowser)
        MyBase.New()

        _iHeight = Me.Height

        _bDimensionInteraction = True
        Initialize()
    End Sub

    ''' <summary>
    ''' When False, the OLAPDataChanged handler returns at once, so many query changes can be made
    ''' without recomputing each container every time. SetDimensions and direct OLAPDataChangedImpl
    ''' calls ignore this flag.
    ''' </summary>
    Public Property ExecOLAPDataChangedImpl() As Boolean
        Get
            Return _bExecOLAPDataChangedImpl
        End Get
        Set(ByVal Value As Boolean)
            _bExecOLAPDataChangedImpl = Value
        End Set
    End Property

#Region " Control Initialization "

    ''' <summary>
    ''' Creates the tab control during construction, so ShowDimensionsInTabpage and the Layout
    ''' handler can rely on it existing afterwards. Any failure is rethrown with the same message
    ''' and the original as inner exception.
    ''' </summary>
    Private Sub Initialize()
        Try
            _memberSelColor = Color.SteelBlue
            _enmSearchMode = SearchMode.LEFT
            Me.AutoScroll = True
            _bKeep = False
            _bMark = False
            _bExpanded = True
            _colorMember = Color.Tan
            _sIntelliSelectMeasure = "[Measures].DefaultMember"
            _tabCtrl = New TabControl()
            AddHandler _tabCtrl.SelectedIndexChanged, AddressOf tabControl_SelectedIndexChanged
            Me.Controls.Add(_tabCtrl)
            _tabCtrl.Multiline = True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the container hosted on the newly selected tab page the active one. The field is
    ''' assigned directly, so the property setter's invalidation does not run. Instead every
    ''' container's title bar is refreshed, so the active highlighting follows the tab.
    ''' </summary>
    Private Sub tabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim tp As System.Windows.Forms.TabPage = _tabCtrl.SelectedTab
            ' After all pages are cleared there is no selected tab, and the active container stays
            ' as it was.
            If tp Is Nothing Then Exit Sub
            Dim ctl As Control
            For Each ctl In tp.Controls
                If ctl.GetType Is GetType(DimensionMemberContainer) Then
                    Exit For
                End If
            Next
            ' Assigning the WithEvents field moves every Handles _activeExplorer subscription to
            ' this container, so only its events bubble up from now on.
            _activeExplorer = CType(ctl, DimensionMemberContainer)
            Dim dmc As DimensionMemberContainer
            For Each dmc In GetDimensions()
                dmc.pnlTitleBar.Refresh()
            Next
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only for a container that matches both dimension and hierarchy and is also
    ''' visible. If the loop throws, the exception is handled and the function falls through with
    ''' its default value of False.
    ''' </summary>
    Public Function IsDimensionVisible(ByVal dimension As String, ByVal hierarchy As String) As Boolean
        Try
            Dim bRet As Boolean = False
            Dim dmc As DimensionMemberContainer
            For Each dmc In _dimensions
                If dmc.Visible And dmc.Dimension = dimension And dmc.Hierarchy = hierarchy Then
                    bRet = True
                    Exit For
                End If
            Next
            Return bRet
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Switches between tab mode and row mode. In tab mode, each visible container moves into its
    ''' own page, captioned with its dimension name and docked to fill it. Adding a control to a tab
    ''' page takes it out of this panel's Controls. Turning tab mode off moves the first container
    ''' of every page back into the panel, undocks it and lays the row out again.
    ''' </summary>
    Public Sub ShowDimensionsInTabpage(ByVal value As Boolean)
        Try
            ' The panel stays hidden while controls are moved between parents. The Finally block
            ' shows it again even if the switch fails.
            Me.Visible = False
            If value Then
                _tabCtrl.TabPages.Clear()
                _tabCtrl.Dock = DockStyle.Fill

                Dim dmc As DimensionMemberContainer
                Dim tp As System.Windows.Forms.TabPage
                For Each dmc In _dimensions
                    If dmc.Visible Then
                        tp = New System.Windows.Forms.TabPage(dmc.Dimension)
                        _tabCtrl.TabPages.Add(tp)
                        tp.Controls.Add(dmc)
                        dmc.Dock = DockStyle.Fill
                    End If
                Next

                _tabCtrl.SelectedIndex = 0
                _tabCtrl.Visible = True
                _tabCtrl.BringToFront()
            Else
                ' Hiding the tab control lets the Layout handler position the containers again.
                _tabCtrl.Visible = False
                Dim ctl As Control
                Dim tp As System.Windows.Forms.TabPage
                For Each tp In _tabCtrl.TabPages
                    For Each ctl In tp.Controls
                        If ctl.GetType Is GetType(DimensionMemberContainer) Then
                            Me.Controls.Add(ctl)
                            ctl.Dock = DockStyle.None
                            Exit For
                        End If
                    Next
                Next


                PositionDimensions()
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            Me.Visible = True
        End Try
    End Sub

#End Region


#Region " Layout "
    ''' <summary>
    ''' Containers are arranged only in row mode. While the tab control is visible they are docked
    ''' inside pages and need no positioning. The Nothing check covers layout events raised before
    ''' Initialize has created the tab control.
    ''' </summary>
    Private Sub DimensionManager_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        Try
            If _tabCtrl Is Nothing Then Exit Sub
            If Not _tabCtrl.Visible Then
                PositionDimensions()
            End If
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region


    Public Property OLAPData() As OLAP.Data.OLAPData
        Get
            Return _od
        End Get
        Set(ByVal Value As OLAP.Data.OLAPData)
            ' Setting this rebinds the OLAPDataChanged handler to the new object. Connect and
            ' ResetDimensions read its connection, so it must be set before either is called.
            _od = Value
        End Set
    End Property

    Public Property KeepMembersWithData() As Boolean
        Get
            Return _bKeep
        End Get
        Set(ByVal Value As Boolean)
            ' Read by IntelliSelect. When True, each filtered result also replaces the container's
            ' own query, so only members with data stay listed.
            _bKeep = Value
        End Set
    End Property

    Public Property MarkMembersWithData() As Boolean
        Get
            Return _bMark
        End Get
        Set(ByVal Value As Boolean)
            ' Refresh makes the containers repaint with or without the data colouring.
            _bMark = Value
            Me.Refresh()
        End Set
    End Property

    Public Property ActiveExplorer() As DimensionMemberContainer
        Get
            Return _activeExplorer
        End Get
        Set(ByVal Value As DimensionMemberContainer)
            ' The title bars of both the new and the previous container are invalidated, so the
            ' highlight moves from one to the other. The previous one is skipped when there was
            ' none.
            Dim prevActive As DimensionMemberContainer = _activeExplorer
            _activeExplorer = Value
            _activeExplorer.pnlTitleBar.Invalidate(False)
            If Not prevActive Is Nothing Then
                prevActive.pnlTitleBar.Invalidate(False)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Creates one container for a single dimension and hierarchy and appends it to the end of the
    ''' ordered list. DimensionChanged is wired explicitly because the WithEvents handlers cover
    ''' only the active container. On failure the container is taken out of the list again and the
    ''' row is re-laid out; the exception is not passed on to the caller.
    ''' </summary>
    Public Sub AddDimension(ByVal dimension As String, ByVal hierarchy As String)
        Dim dmc As DimensionMemberContainer
        Try
            dmc = New DimensionMemberContainer(Me, dimension, hierarchy)
            dmc.Width = DEFAULTWIDTH
            Me.Controls.Add(dmc)
            _dimensions.Add(dmc)

            AddHandler dmc.DimensionChanged, AddressOf _activeExplorer_DimensionChanged
        Catch ex As Exception
            If Not dmc Is Nothing AndAlso _dimensions.IndexOf(dmc) >= 0 Then
                _dimensions.Remove(dmc)
                PositionDimensions()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Stores the cube coordinates, shares the OLAPData connection with OLAPMetaData, creates one
    ''' container per dimension returned for the cube, and then makes the first container active.
    ''' Only the first hierarchy record of each dimension is used. A dimension with no hierarchy
    ''' records, or with a null hierarchy name, gets an empty hierarchy. If the list is still empty
    ''' after the loop, reading _dimensions(0) fails and the error is rethrown.
    ''' </summary>
    Public Sub Connect(ByVal server As String, ByVal database As String, ByVal cube As String)
        Try
            _sServer = server
            _sDatabase = database
            _sCube = cube
            _connObject = _od.Conn
            ' The metadata queries below run through this connection, so it must be assigned
            ' before GetDimensions is called.
            OLAPMetaData.ConnectionObj = _od.Conn
            Dim dimensionsrs As ADODB.Recordset
            Dim dimension As String
            Dim hierarchy As String
            Dim hierarchyrs As ADODB.Recordset
            Dim dmc As DimensionMemberContainer

            dimensionsrs = OLAPMetaData.GetDimensions(Me.Server, Me.Database, Me.Cube, Nothing)

            While Not dimensionsrs.EOF
                dimension = System.Convert.ToString(dimensionsrs.Fields("DIMENSION_NAME").Value)
                hierarchyrs = OLAPMetaData.GetHierarchies(Me.Server, Me.Database, Me.Cube, dimension)
                If hierarchyrs.RecordCount <> 0 Then
                    ' Both branches leave the loop, so only the first hierarchy record is ever
                    ' read.
                    While Not hierarchyrs.EOF
                        If Not IsDBNull(hierarchyrs.Fields("HIERARCHY_NAME").Value) Then
                            hierarchy = CType(hierarchyrs.Fields("HIERARCHY_NAME").Value, String)
                            Exit While
                        Else
                            hierarchy = String.Empty
                            Exit While
                        End If
                    End While
                    hierarchyrs.Close()
                Else
                    hierarchy = String.Empty
                End If

                dmc = New DimensionMemberContainer(Me, dimension, hierarchy)
                dmc.Width = DEFAULTWIDTH
                Me.Controls.Add(dmc)
                _dimensions.Add(dmc)
                AddHandler dmc.DimensionChanged, AddressOf _activeExplorer_DimensionChanged
                dimensionsrs.MoveNext()
            End While

            dimensionsrs.Close()
            ' Assigned through the property, so the title bar highlight is drawn.
            Me.ActiveExplorer = CType(_dimensions(0), DimensionMemberContainer)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads the cube's dimensions and hierarchies and restores default visibility of the
    ''' existing containers. For each dimension, the container for its first hierarchy is shown and
    ''' the containers for any further hierarchies are hidden. For example, hierarchies A, B and C
    ''' of one dimension leave A visible and B and C hidden. No containers are created or removed
    ''' here.
    ''' </summary>
    Public Sub ResetDimensions(ByVal server As String, ByVal database As String, ByVal cube As String)
        Try
            Dim dmc As DimensionMemberContainer
            Dim dimcounter As Integer = 0

            _sServer = server
            _sDatabase = database
            _sCube = cube
            _connObject = _od.Conn
            OLAPMetaData.ConnectionObj = _od.Conn
            Dim dimensionsrs As ADODB.Recordset
            Dim dimension As String
            Dim hierarchy As String
            Dim hierarchyrs As ADODB.Recordset

            dimensionsrs = OLAPMetaData.GetDimensions(Me.Server, Me.Database, Me.Cube, Nothing)

            While Not dimensionsrs.EOF
                dimension = System.Convert.ToString(dimensionsrs.Fields("DIMENSION_NAME").Value)
                hierarchyrs = OLAPMetaData.GetHierarchies(Me.Server, Me.Database, Me.Cube, dimension)
                If hierarchyrs.RecordCount <> 0 Then
                    While Not hierarchyrs.EOF
                        ' dimcounter counts hierarchies within the current dimension and is reset
                        ' to zero after each dimension, so a value of 1 marks the first hierarchy.
                        dimcounter += 1
                        If Not IsDBNull(hierarchyrs.Fields("HIERARCHY_NAME").Value) Then
                            hierarchy = CType(hierarchyrs.Fields("HIERARCHY_NAME").Value, String)
                        Else
                            hierarchy = String.Empty
                        End If
                        dmc = GetDimension(dimension, hierarchy)
                        If Not dmc Is Nothing Then
                            If dimcounter = 1 Then
                                dmc.Visible = True
                            Else
                                dmc.Visible = False
                            End If
                        End If
                        hierarchyrs.MoveNext()
                    End While

                    hierarchyrs.Close()
                Else
                    ' A dimension without hierarchy records is matched by an empty hierarchy name,
                    ' as Connect created it.
                    hierarchy = String.Empty
                    dmc = GetDimension(dimension, hierarchy)
                    If Not dmc Is Nothing Then
                        dmc.Visible = True
                    Else
                        dmc.Visible = False
                    End If
                End If
                dimcounter = 0
                dimensionsrs.MoveNext()
            End While

            dimensionsrs.Close()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks every container dirty or clean. Cleaning also discards each container's selected
    ''' members and named sets, so pass False only when those selections are no longer needed.
    ''' </summary>
    Public Sub SetDirtyFlag(ByVal dirty As Boolean)
        Dim dmc As DimensionMemberContainer
        Try
            For Each dmc In GetDimensions()
                dmc.IsDirty = dirty
                If Not dirty Then
                    dmc.GetSelectedMembers.Clear()
                    dmc.NamedSetList.Clear()
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Counts visible containers across the whole list, including those currently hosted in tab
    ''' pages.
    ''' </summary>
    Public Function GetVisibleCount() As Integer
        Dim dmc As DimensionMemberContainer
        Dim i As Integer = 0
        Try
            For Each dmc In _dimensions
                If dmc.Visible Then i += 1
            Next
            Return i
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first visible container in list order, or Nothing when every container is hidden
    ''' or the list is empty. Reset uses it to choose the new active container.
    ''' </summary>
    Public Function GetFirstVisibleDimension() As DimensionMemberContainer
        Dim ret As DimensionMemberContainer
        Dim dmc As DimensionMemberContainer
        Dim bTest As Boolean = False
        Try
            For Each dmc In _dimensions
                If dmc.Visible Then
                    bTest = True
                    Exit For
                End If
            Next
            If bTest Then ret = dmc Else ret = Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Lays the containers out in a row in the order of _dimensions, so a MoveDimension reorder
    ''' shows on screen once this runs again. The value 250 is passed to ContainerArranger
    ''' unchanged.
    ''' </summary>
    Public Sub PositionDimensions()
        Try
            GUI.Helper.ContainerArranger.SetLayoutMode(Me, _dimensions, 250, GUI.Helper.ContainerArranger.LayoutMode.Row)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the position of the matching container in the ordered list, or -1 when no container
    ''' matches both names.
    ''' </summary>
    Public Function GetExplorerIndex(ByVal dimension As String, ByVal hierarchy As String) As Integer
        Try
            Dim dmc As DimensionMemberContainer = GetDimension(dimension, hierarchy)
            If dmc Is Nothing Then Return -1
            Return _dimensions.IndexOf(dmc)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function


    Public Function ExistsDimension(ByVal dimension As String, ByVal hierarchy As String) As Boolean
        Try
            Dim dmc As DimensionMemberContainer
            Dim bTest As Boolean = False
            For Each dmc In GetDimensions()
                If dmc.Dimension = dimension And dmc.Hierarchy = hierarchy Then
                    bTest = True
                    Exit For
                End If
            Next
            Return bTest
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Finds the first container whose dimension and hierarchy both match exactly, visible or not.
    ''' Returns Nothing when none matches.
    ''' </summary>
    Public Function GetDimension(ByVal dimension As String, ByVal hierarchy As String) As DimensionMemberContainer
        Try
            Dim dmc As DimensionMemberContainer

            Dim bTest As Boolean = False
            For Each dmc In GetDimensions()
                If dmc.Dimension = dimension And dmc.Hierarchy = hierarchy Then
                    bTest = True
                    Exit For
                End If
            Next
            If bTest Then Return dmc Else Return Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the live list itself, not a copy. Changes made by callers alter the layout order and
    ''' the set of containers this class works with.
    ''' </summary>
    Public Function GetDimensions() As ArrayList
        Try
            Return _dimensions
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds a new list of DimensionGroup pairs for the visible containers only, in list order.
    ''' </summary>
    Public Function GetDimensionGroups() As ArrayList
        Dim al As New ArrayList
        Dim dmc As DimensionMemberContainer
        Try
            For Each dmc In _dimensions
                If dmc.Visible Then
                    al.Add(New DimensionGroup(dmc.Dimension, dmc.Hierarchy))
                End If
            Next
            Return al
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Property AddSearchResultWhenSearching() As Boolean
        Get
            Return _bAddSearchResultWhenSearching
        End Get
        Set(ByVal Value As Boolean)
            _bAddSearchResultWhenSearching = Value
        End Set
    End Property

    ''' <summary>
    ''' Clears each container's cached cellsets, counts, named sets, selections and search results,
    ''' and switches marking and keeping off. It then restores default visibility from the stored
    ''' server, database and cube, maximizes all containers, empties the query's dimension list,
    ''' picks the first visible container as active and rebuilds each grid. Visibility must be
    ''' restored before GetFirstVisibleDimension chooses the active container. A failure raises
    ''' ResetFailedEvent and is then rethrown.
    ''' </summary>
    Public Sub Reset()
        Dim dmc As DimensionMemberContainer
        Try
            For Each dmc In GetDimensions()
                dmc._csMemberCount = Nothing
                dmc._csMembers = Nothing
                dmc._csMembersFiltered = Nothing
                dmc._csSlicerMembers = Nothing
                dmc._iMemberCount = 0
                dmc.NamedSetList.Clear()
                dmc.NamedSetsSelected.Clear()
                dmc.GetSelectedMembers.Clear()
                dmc.SearchResultList.Clear()
            Next
            Me.MarkMembersWithData = False
            Me.KeepMembersWithData = False
            RemoveIntelliSenseSelection()
            ResetDimensions(Me.Server, Me.Database, Me.Cube)
            MaximizeDimensions()
            _od.DimensionList.Clear()
            ' Assigned to the field rather than the property, so no title bar is invalidated here.
            ' The value is Nothing when no container is visible.
            _activeExplorer = Me.GetFirstVisibleDimension

            RefreshDimensions()
        Catch ex As Exception
            RaiseEvent ResetFailedEvent(Me, New EventArgs)
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-initializes the active container's member grid against this manager and rebuilds its
    ''' rows. Does nothing when no container is active.
    ''' </summary>
    Public Sub RefreshSelectedDimension()
        Try
            If _activeExplorer Is Nothing Then Exit Sub
            _activeExplorer._ExplorerMemberGrid.Visible = True
            _activeExplorer.MemberGrid.Init(_activeExplorer, Me)
            _activeExplorer.SetRows()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Visits only controls that sit directly in this panel. In tab mode the containers live inside
    ''' tab pages, so no grid is rebuilt here.
    ''' </summary>
    Public Sub RefreshDimensions()
        Try
            Dim ctl As Control
            For Each ctl In Me.Controls
                If ctl.GetType Is GetType(DimensionMemberContainer) Then
                    CType(ctl, DimensionMemberContainer)._ExplorerMemberGrid.Visible = True
                    CType(ctl, DimensionMemberContainer)._ExplorerMemberGrid.Init(CType(ctl, DimensionMemberContainer), Me)
                    CType(ctl, DimensionMemberContainer).SetRows()
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Property ColorMemberWithData() As System.Drawing.Color
        Get
            Return _colorMember
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _colorMember = Value
        End Set
    End Property

    ''' <summary>
    ''' A dimension and hierarchy pair with no container is ignored without error. Layout is not
    ''' redone here.
    ''' </summary>
    Public Sub SetDimensionVisibility(ByVal dimension As String, ByVal hierarchy As String, ByVal visible As Boolean)
        Try
            Dim dmc As DimensionMemberContainer = GetDimension(dimension, hierarchy)
            If Not dmc Is Nothing Then dmc.Visible = visible
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Property IntelliSelectMeasure() As String
        Get
            Return _sIntelliSelectMeasure
        End Get
        Set(ByVal Value As String)
            _sIntelliSelectMeasure = Value
        End Set
    End Property


    ''' <summary>
    ''' Sets the panel height and the width of every container hosted directly in the panel, then
    ''' lets ContainerArranger place them again.
    ''' </summary>
    Public Sub SetSize(ByVal height As Integer, ByVal width As Integer)
        Try
            Me.Height = height
            Dim ctl As Control

            For Each ctl In Me.Controls
                If ctl.GetType Is GetType(DimensionMemberContainer) Then
                    ctl.Width = width
                End If
            Next
            GUI.Helper.ContainerArranger.ArrangeItems(Me, GetType(DimensionMemberContainer), False, True, True)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    Public Property ColorMemberSelected() As System.Drawing.Color
        Get
            Return _memberSelColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _memberSelColor = Value
        End Set
    End Property


    Public Function GetSearchMode() As SearchMode
        Return _enmSearchMode
    End Function

    Public Sub SetSearchMode(ByVal searchMode As SearchMode)
        _enmSearchMode = searchMode
    End Sub

    ''' <summary>
    ''' Server, Database and Cube hold the values passed to the last Connect or ResetDimensions
    ''' call, and Reset reuses them.
    ''' </summary>
    Public ReadOnly Property Server() As String
        Get
            Return _sServer
        End Get
    End Property

    Public ReadOnly Property Database() As String
        Get
            Return _sDatabase
        End Get
    End Property

    Public ReadOnly Property Cube() As String
        Get
            Return _sCube
        End Get
    End Property

#Region " Intellisense handler "
    ''' <summary>
    ''' Decides which containers need fresh member data after the shared query changes. If the
    ''' changed dimension has a container and is in the query while empty rows or columns are being
    ''' removed, the other non-slicer query dimensions are recomputed first and then the changed
    ''' one, because a dimension's members with data depend on the other axes. If it has a container
    ''' but is not in the query, only it is recomputed. If it has no container, every dimension in
    ''' the query is recomputed.
    ''' </summary>
    Private Sub _od_OLAPDataChanged(ByVal sender As Object, ByVal e As OLAP.Data.OLAPDataChangedEventArgs) Handles _od.OLAPDataChanged
        If Not _bExecOLAPDataChangedImpl Then Exit Sub

        Dim dimCont As OLAP.Data.DimensionContainer
        Dim dmc As DimensionMemberContainer = GetDimension(e.Dimension, e.Hierarchy)
        If Not dmc Is Nothing Then
            dimCont = _od.DimensionList.GetDimension(e.Dimension, e.Hierarchy)
            If Not dimCont Is Nothing Then
                If _od.RemoveEmptyRows Or _od.RemoveEmptyCols Then
                    For Each dimCont In _od.DimensionList
                        If Not dimCont.DimType = OLAP.Data.DimensionContainer.DimensionType.Slicer Then
                            dmc = GetDimension(dimCont.Dimension, dimCont.Hierarchy)
                            ' Compared by dimension name only, so other hierarchies of the changed
                            ' dimension are skipped in this loop.
                            If dimCont.Dimension <> e.Dimension Then
                                OLAPDataChangedImpl(dimCont.Dimension, dimCont.Hierarchy)
                            End If
                        End If
                    Next
                End If
                OLAPDataChangedImpl(e.Dimension, e.Hierarchy)
            Else
                OLAPDataChangedImpl(e.Dimension, e.Hierarchy)
            End If
        Else
            For Each dimCont In _od.DimensionList
                OLAPDataChangedImpl(dimCont.Dimension, dimCont.Hierarchy)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Recomputes member cellsets and counts for every container, whatever the value of
    ''' ExecOLAPDataChangedImpl. Exceptions are handled here rather than thrown.
    ''' </summary>
    Public Sub SetDimensions()
        Try
            Dim dmc As DimensionMemberContainer
            For Each dmc In Me.GetDimensions()
                OLAPDataChangedImpl(dmc.Dimension, dmc.Hierarchy)
            Next
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the cached data of one container. When its dimension is not in the query, the
    ''' cached slicer cellset and the count are cleared. Otherwise two queries run on a copy of the
    ''' shared OLAPData, leaving the live query untouched. One is restricted to the container's
    ''' display member set and is kept as _csSlicerMembers. The other covers the whole query, and
    ''' its axis 0 position count becomes _iMemberCount. Any error is swallowed, and the container
    ''' is repainted in every case.
    ''' </summary>
    Public Sub OLAPDataChangedImpl(ByVal dimension As String, ByVal hierarchy As String)
        Dim cs As ADOMD.Cellset
        Dim csCount As ADOMD.Cellset
        Dim oldDmc As DimensionMemberContainer
        Dim dc As OLAP.Data.DimensionContainer
        Try
            oldDmc = GetDimension(dimension, hierarchy)
            If oldDmc Is Nothing Then Exit Sub
            dc = _od.DimensionList.GetDimension(dimension, hierarchy)
            If dc Is Nothing Then
                oldDmc._csSlicerMembers = Nothing
                oldDmc._iMemberCount = 0
            Else
                Dim od As OLAP.Data.OLAPData = _od.GetOLAPDataCopy
                Dim sDisplayMembers As String = oldDmc.GetDisplayMemberSet
                ' For a row dimension, the copy's empty-column setting follows its row setting.
                ' Removing empty rows also removes empty columns, and removing only empty columns
                ' turns that off. Rows on with columns off becomes both on; rows off with columns
                ' on becomes both off.
                If od.RemoveEmptyRows And dc.DimType = OLAP.Data.DimensionContainer.DimensionType.Row Then
                    od.RemoveEmptyCols = True
                ElseIf od.RemoveEmptyCols And Not od.RemoveEmptyRows And dc.GetDimensionType = OLAP.Data.DimensionContainer.DimensionType.Row Then
                    od.RemoveEmptyCols = False
                End If
                cs = OLAP.Data.MDXBuilder.GETOLAPData(od, False, sDisplayMembers, dimension, hierarchy)
                csCount = OLAP.Data.MDXBuilder.GETOLAPData(od, False)
                oldDmc._iMemberCount = csCount.Axes(0).Positions.Count
                oldDmc._csSlicerMembers = cs
            End If
        Catch
        Finally
            If Not oldDmc Is Nothing Then oldDmc.Refresh()
            ' The count cellset is needed only for its position count, so it is closed here. The
            ' member cellset stays open because the container keeps it.
            If Not csCount Is Nothing Then
                csCount.Close()
                csCount = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' GetDimensionList and GetHierarchyList return parallel lists in _dimensions order, so the
    ''' same index refers to the same container in both.
    ''' </summary>
    Private Function GetDimensionList() As ArrayList
        Try
            Dim al As New ArrayList
            Dim dmc As DimensionMemberContainer
            For Each dmc In Me.GetDimensions()
                al.Add(dmc.Dimension)
            Next
            Return al
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Function

    Private Function GetHierarchyList() As ArrayList
        Try
            Dim al As New ArrayList
            Dim dmc As DimensionMemberContainer
            For Each dmc In Me.GetDimensions()
                al.Add(dmc.Hierarchy)
            Next
            Return al
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Function


    ''' <summary>
    ''' Turns the members that intelliselect found to have data in a chosen dimension into that
    ''' dimension's selected members. It requires MarkMembersWithData, and the user picks from the
    ''' visible dimensions. The chosen dimension is added to the query as a slicer if absent, or has
    ''' its sets cleared if present. Then one drill-down set per filtered member is added to its
    ''' container.
    ''' </summary>
    Public Sub ConvertMarkedMembersToSelectedMembers()
        Dim alSets As New ArrayList
        Try
            If Not Me.MarkMembersWithData Then
                Dim dr As DialogResult = MessageBox.Show("The option 'Color members with data' must be activated to perform this action." & vbNewLine & vbNewLine & _
                                    "Click the menuitem 'IntelliSelect' that is in the 'Dimension Manager'-menuitem to activate this option.", _
                                    "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim dgs As ArrayList = GetDimensionGroups()
            Dim dg As DimensionGroup
            ' Scans from the end and removes one entry, the last one that is either Measures or
            ' the active container, then stops. If no entry matches, the list is left unchanged.
            Dim i As Integer = dgs.Count - 1
            While i >= 0
                dg = CType(dgs(i), DimensionGroup)
                If CType(dg, DimensionGroup).Dimension = "Measures" Or (CType(dg, DimensionGroup).Dimension = _activeExplorer.Dimension And CType(dg, DimensionGroup).Hierarchy = _activeExplorer.Hierarchy) Then
                    dgs.Remove(CType(dg, DimensionGroup))
                    Exit While
                End If
                i -= 1
            End While
            ' With nothing left to choose from, the user is told and nothing changes.
            If dgs.Count = 0 Then
                MessageBox.Show("More than two dimensions must exist before you perform this action.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            dg = CType(GUI.Controls.ControlHelper.GetItem("Claudia 2005", "Select Dimension", "Dimensions:", dgs), DimensionGroup)
            ' Nothing here means no dimension was chosen.
            If dg Is Nothing Then Exit Sub
            Dim sDimension As String = dg.Dimension
            Dim sHierarchy As String = dg.Hierarchy


            If Not dg Is Nothing Then

                i = dgs.IndexOf(dg)

                ' _csMembersFiltered is filled by IntelliSelect, so there are members to convert
                ' only after an intelliselect run has reached this container.
                Dim dmc As DimensionMemberContainer = GetDimension(sDimension, sHierarchy)
                ' Exit if no selectable members
                If dmc._csMembersFiltered Is Nothing Then Exit Sub
                If Not dmc Is Nothing Then
                    Dim ser As OLAP.Data.DimensionContainer = _od.DimensionList.GetDimension(sDimension, sHierarchy)
                    If ser Is Nothing Then
                        _od.DimensionList.Add(dmc.Dimension, dmc.Hierarchy, OLAP.Data.DimensionContainer.DimensionType.Slicer)
                    Else
                        _od.ClearDimension(dmc.Dimension, dmc.Hierarchy)
                    End If
                    If Me.MarkMembersWithData And Not Me.KeepMembersWithData Then
                        ' Each position on axis 0 becomes an MDXSet whose name and MDX are both
                        ' the member's unique name, with a drill-down action and the member's
                        ' level depth.
                        For Each pos As ADOMD.Position In dmc._csMembersFiltered.Axes(0).Positions
                            Dim mem As ADOMD.Member = pos.Members.Item(0)
                            alSets.Add(New OLAP.Data.MDXSet(mem.UniqueName, mem.UniqueName, OLAP.Constants.OLAPConstants.DrillAction.DrillDown, mem.LevelDepth))
                        Next
                    Else
                        For Each pos As ADOMD.Position In dmc._csMembersFiltered.Axes(0).Positions
                            Dim mem As ADOMD.Member = pos.Members.Item(0)
                            alSets.Add(New OLAP.Data.MDXSet(mem.UniqueName, mem.UniqueName, OLAP.Constants.OLAPConstants.DrillAction.DrillDown, mem.LevelDepth))
                        Next
                    End If
                    dmc.AddMembers(alSets)
                    dmc.Refresh()
                End If
            End If
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Collapses every container. The Finally block repositions the row and resumes layout, even if
    ''' one collapse fails.
    ''' </summary>
    <GUI.Controls.CustomMenuItem("Minimize Dimensions", 2, True)> _
    Public Sub MinimizeDimensions()
        Try
            Me.SuspendLayout()
            Dim dmc As DimensionMemberContainer
            Dim al As ArrayList = GetDimensions()
            For i As Integer = al.Count - 1 To 0 Step -1
                dmc = CType(al(i), DimensionMemberContainer)
                dmc.Maximized = False
            Next
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        Finally
            Me.PositionDimensions()
            Me.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Empties the active container's search results and rebuilds its rows. Nothing happens when no
    ''' container is active.
    ''' </summary>
    Public Sub ClearSearchResultList()
        Try
            If ActiveExplorer Is Nothing Then Exit Sub
            ActiveExplorer.SearchResultList.Clear()
            ActiveExplorer.SetRows()
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Expands every container. Layout is suspended during the loop and resumed with a forced
    ''' layout before the row is positioned again.
    ''' </summary>
    <GUI.Controls.CustomMenuItem("Maximize Dimensions", 1)> _
    Public Sub MaximizeDimensions()
        Dim dmc As DimensionMemberContainer
        Dim al As ArrayList
        Dim i As Integer
        Try
            Me.SuspendLayout()
            al = GetDimensions()
            For i = 0 To al.Count - 1
                dmc = CType(al(i), DimensionMemberContainer)
                dmc.Maximized = True
            Next
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        Finally
            Me.ResumeLayout(True)
            PositionDimensions()
        End Try
    End Sub


    ''' <summary>
    ''' Dropping each filtered cellset and repainting removes the data colouring left by the last
    ''' intelliselect run.
    ''' </summary>
    Public Sub RemoveIntelliSenseSelection()
        Try
            Dim dmc As DimensionMemberContainer
            For Each dmc In Me.GetDimensions()
                dmc._csMembersFiltered = Nothing
                dmc.Refresh()
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' For every container other than the active one and Measures, runs a query that keeps only its
    ''' members with data for the active container's current selection. The container's own query is
    ''' copied and its slicers removed. The active dimension is added, as a slicer when absent, with
    ''' the active selected members as its only sets, and Measures is cut down to the intelliselect
    ''' measure. With empty rows and columns removed, the result lists only matching members. For
    ''' example, with 2004 selected in a Time container, a Product container keeps only the products
    ''' with data in 2004 for that measure.
    ''' </summary>
    Public Sub IntelliSelect()
        Try
            ' Does nothing unless members are being marked or kept.
            If Not KeepMembersWithData And Not MarkMembersWithData Then Exit Sub

            _activeExplorer._olapData.RemoveEmptyCols = True
            _activeExplorer._olapData.RemoveEmptyRows = True

            Dim dim_temp As OLAP.Data.DimensionContainer
            Dim dmc As DimensionMemberContainer
            Dim i As Integer
            Dim od As OLAP.Data.OLAPData
            Dim [set] As OLAP.Data.MDXSet

            For Each dmc In _dimensions
                If Not dmc Is _activeExplorer And Not dmc.Dimension = "Measures" Then
                    od = dmc.OLAPData.GetOLAPDataCopy
                    od.RemoveEmptyCols = True
                    od.RemoveEmptyRows = True
                    ' Walks backward so that RemoveAt does not shift the indices still to be
                    ' visited.
                    For i = od.DimensionList.Count - 1 To 0 Step -1
                        dim_temp = CType(od.DimensionList.Item(i), OLAP.Data.DimensionContainer)
                        If dim_temp.GetDimensionType = OLAP.Data.DimensionContainer.DimensionType.Slicer Then
                            od.DimensionList.RemoveAt(i)
                        End If
                    Next

                    dim_temp = od.DimensionList.GetDimension(_activeExplorer.Dimension, _activeExplorer.Hierarchy)
                    If dim_temp Is Nothing Then
                        dim_temp = od.DimensionList.Add(_activeExplorer.Dimension, _activeExplorer.Hierarchy, OLAP.Data.DimensionContainer.DimensionType.Slicer)
                    End If

                    od.ClearDimension(_activeExplorer.Dimension, _activeExplorer.Hierarchy)
                    For Each [set] In CType(_activeExplorer.GetSelectedMembers, ArrayList)
                        od.AddSet(_activeExplorer.Dimension, _activeExplorer.Hierarchy, [set].uniqueName, [set].MDX, [set].DrillAction, [set].LevelDepth)
                    Next

                    dim_temp = od.DimensionList.GetDimension("Measures", String.Empty)
                    If dim_temp Is Nothing Then
                        od.AddSet("Measures", String.Empty, _sIntelliSelectMeasure, _sIntelliSelectMeasure, OLAP.Data.OLAPData.DrillAction.DrillDown, 0)
                    Else
                        ' Any existing measures are dropped, so only the intelliselect measure
                        ' decides which members have data.
                        CType(dim_temp.MDXList, ArrayList).Clear()
                        od.AddSet("Measures", String.Empty, _sIntelliSelectMeasure, _sIntelliSelectMeasure, OLAP.Data.OLAPData.DrillAction.DrillDown, 0)
                    End If

                    Dim cs As ADOMD.Cellset = OLAP.Data.MDXBuilder.GETOLAPData(od, True)
                    dmc._csMembersFiltered = cs
                    ' When keeping members, the container's own query is replaced by a copy of the
                    ' filter query and its rows are rebuilt. Non-matching members then disappear
                    ' instead of just losing the colour.
                    If KeepMembersWithData Then
                        dmc._olapData = od.GetOLAPDataCopy
                        dmc.SetRows()
                    End If
                    od.RemoveEmptyCols = False
                    od.RemoveEmptyRows = False
                    dmc.Refresh()
                End If
            Next

            _activeExplorer._olapData.RemoveEmptyCols = False
            _activeExplorer._olapData.RemoveEmptyRows = False

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#End Region

#Region " DimensionMemberContainer handlers "

    ''' <summary>
    ''' Wired with AddHandler for every container, not only the active one, and re-raised with the
    ''' original container as sender.
    ''' </summary>
    Private Sub _activeExplorer_DimensionChanged(ByVal sender As Object, ByVal e As DimensionChangedEventArgs)
        Try
            RaiseEvent DimensionChanged(sender, e)
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves a container within the ordered list so that it ends at indexTo. The screen is not
    ''' re-laid out until PositionDimensions runs. For [A,B,C,D], moving A to 3 removes it and
    ''' leaves three items; because 3 - 1 equals the new last index, A is appended, giving
    ''' [B,C,D,A]. Moving A to 2 inserts it at 2, giving [B,C,A,D]. An unknown pair is ignored, and
    ''' a target equal to the current index leaves the list as it is.
    ''' </summary>
    Public Sub MoveDimension(ByVal dimension As String, ByVal hierarchy As String, ByVal indexTo As Integer)
        Try
            ' Both range checks use the count before removal, so valid targets run from 0 to Count
            ' - 1.
            If indexTo < 0 Then Throw New ArgumentOutOfRangeException("indexTo", "Index cannot be less than zero.")
            If indexTo > _dimensions.Count - 1 Then Throw New ArgumentOutOfRangeException("indexTo", "Index cannot be higher than the number of items in collection.")

            Dim dmc As DimensionMemberContainer = GetDimension(dimension, hierarchy)
            If Not dmc Is Nothing Then
                Dim indexFrom As Integer = _dimensions.IndexOf(dmc)

                If indexTo < indexFrom Then
                    _dimensions.Remove(dmc)
                    _dimensions.Insert(indexTo, dmc)
                ElseIf indexTo > indexFrom Then
                    _dimensions.Remove(dmc)
                    If indexTo - 1 = _dimensions.Count - 1 Then
                        _dimensions.Add(dmc)
                    Else
                        _dimensions.Insert(indexTo, dmc)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The moving events are re-raised with the manager as sender, unlike the other bubbled events,
    ''' which keep the container.
    ''' </summary>
    Private Sub _activeExplorer_DimensionMoved(ByVal sender As Object, ByVal e As DimensionMovingEventArgs) Handles _activeExplorer.DimensionMoved
        RaiseEvent DimensionMoved(Me, e)
    End Sub

    Private Sub _activeExplorer_DimensionMoving(ByVal sender As Object, ByVal e As DimensionMovingEventArgs) Handles _activeExplorer.DimensionMoving
        RaiseEvent DimensionMoving(Me, e)
    End Sub

    Private Sub _activeExplorer_MemberClicked(ByVal sender As Object, ByVal e As MemberClickedEventArgs) Handles _activeExplorer.MemberClicked
        Try
            RaiseEvent MemberClicked(sender, e)
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _activeExplorer_MouseUpEvent(ByVal sender As Object, ByVal e As EventArgs) Handles _activeExplorer.MouseUpEvent
        RaiseEvent MouseUpEvent(sender, e)
    End Sub

    Private Sub _activeExplorer_NamedSetClicked(ByVal sender As Object, ByVal e As NamedSetEventArgs) Handles _activeExplorer.NamedSetClicked
        RaiseEvent NamedSetClicked(sender, e)
    End Sub

    Private Sub _activeExplorer_BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As GUI.Controls.CustomMenuItemEventArgs) Handles _activeExplorer.BeforeContextMenuIsShown
        RaiseEvent BeforeContextMenuIsShown(sender, e)
    End Sub

    ''' <summary>
    ''' A single right click shows the panel's context menu at the cursor. The menu is built once,
    ''' on the first such click, and BeforeContextMenuIsShown is raised only then so listeners can
    ''' adjust it. Later clicks reuse the same menu.
    ''' </summary>
    Private Sub DimensionManager_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim ex As Exception
        Try
            If CType(e.Button, MouseButtons) = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then
                If _ctxMenu Is Nothing Then
                    _ctxMenu = GUI.Controls.ControlHelper.GetContextMenu(Me)
                    RaiseEvent BeforeContextMenuIsShown(Me, New GUI.Controls.CustomMenuItemEventArgs(_ctxMenu))
                End If
                _ctxMenu.Show(Me, New Point(e.X, e.Y))
            End If
        Catch ex
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _activeExplorer_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _activeExplorer.Changed
        RaiseEvent Changed(sender, e)
    End Sub

    Private Sub InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs IntelliSelect when the active container asks for it, but only while marking or keeping
    ''' is on and dimension interaction is enabled. The constructor enables interaction, and nothing
    ''' in this class turns it off.
    ''' </summary>
    Private Sub _activeExplorer_IntelliSelect(ByVal sender As Object, ByVal e As EventArgs) Handles _activeExplorer.IntelliSelect
        Try
            If (KeepMembersWithData Or MarkMembersWithData) AndAlso Me._bDimensionInteraction Then
                Me.IntelliSelect()
            End If
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _activeExplorer_ActionContextMenuBeforeDisplayed(ByVal sender As Object, ByVal e As ActionEventArgs) Handles _activeExplorer.ActionContextMenuBeforeDisplayed
        Try
            RaiseEvent ActionContextMenuBeforeDisplayed(sender, e)
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region

End Class

End Namespace
