' Connects the report area of the project form to its OLAP helper panes: a dimension manager, a
' layout manager and a filter slider for each report, plus menus, the information panel and panel
' sizes. When a report's data consumer is created, the form either builds a new trio of panes and
' records it in _relations, or takes a trio parked in _relationCached for that report and resets
' it. When a report is selected, the form looks up its relation and makes those panes current
' through the shared fields _DimensionManager, _layoutManager and olapFilterSlider. Dimension
' managers for a server, database and cube can be connected ahead of time into
' _cacheDimensionManager, so a later consumer for the same cube takes a connected one instead of
' connecting again.
Option Explicit On 

#Region "Imports"

Imports Brinolin.GUI.OLAPControls.Constants
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Clientserver.DTO
Imports Brinolin.OLAP.Interfaces
Imports Brinolin.OLAP.Xml
Imports System.Windows.Forms.DragEventArgs
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports Microsoft.VisualBasic
Imports Brinolin.Admin.Registration.Interfaces

#End Region

Partial Public Class frmProject
    Inherits System.Windows.Forms.Form


#Region " Properties "

    ''' <summary>
    ''' Read as whether the report panel is shown; setting it switches the docking between the top
    ''' panel and the report panel, then asks the main form to update its splitters.
    ''' </summary>
    Public Property LayoutManager() As Boolean
        Get
            Return pnlReport.Visible
        End Get
        Set(ByVal Value As Boolean)
            pnlReport.Visible = Value
            ' When shown, the top panel docks to the top and the report panel fills the rest; when
            ' hidden, the cube browser is turned on and the top panel fills the whole area.
            If Value = True Then
                pnlTop.Dock = DockStyle.Top
                pnlReport.Dock = DockStyle.Fill
            Else
                CubeBrowser = True
                pnlTop.Dock = DockStyle.Fill

            End If
            Main._frmMain.SetSplitterVisibility()
        End Set
    End Property


#End Region

#Region " DimensionManager caching functions "

    ''' <summary>
    ''' A cached manager matches only when its server, database and cube all equal the arguments;
    ''' the cache is left unchanged.
    ''' </summary>
    Private Function ExistsDimensionManagerInCache(ByVal server As String, ByVal database As String, ByVal cube As String)
        Try
            Dim bResult As Boolean = False
            Dim dm As GUI.OLAPControls.DimensionManager
            For Each dm In _cacheDimensionManager
                If dm.Server = server And dm.Database = database And dm.Cube = cube Then
                    bResult = True
                    Exit For
                End If
            Next
            Return bResult
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Takes a matching manager out of the cache and hands it to the caller, so one connected
    ''' manager is never given to two reports; returns Nothing when none matches.
    ''' </summary>
    Private Function GetDimensionManagerFromCache(ByVal server As String, ByVal database As String, ByVal cube As String)
        Try
            Dim bResult As Boolean = False
            Dim dm As GUI.OLAPControls.DimensionManager
            For Each dm In _cacheDimensionManager
                If dm.Server = server And dm.Database = database And dm.Cube = cube Then
                    bResult = True
                    Exit For
                End If
            Next
            ' bResult tells whether the loop stopped on a match, since dm alone cannot show this
            ' after the loop.
            If bResult Then
                _cacheDimensionManager.Remove(dm)
                Return dm
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds a dimension manager with its own OLAPData and a cloned connection for the server,
    ''' connects it to the cube and adds it to the cache.
    ''' </summary>
    Private Sub AddDimensionManagerToCache(ByVal server As String, ByVal database As String, ByVal cube As String)
        Try
            Dim dm As New GUI.OLAPControls.DimensionManager(olapBrowser)
            Try
                Dim olapData As New OLAP.Data.OLAPData
                olapData.Server = server
                olapData.Database = database
                olapData.Cube = cube
                Dim conn As Brinolin.OLAP.Data.Connection = olapBrowser.GetConnectionObject(server)
                olapData.Conn = DirectCast(conn.Clone, OLAP.Data.Connection)
                dm.OLAPData = olapData
                dm.Connect(server, database, cube)
                _cacheDimensionManager.Add(dm)
            Catch ex As Exception
                Dim myex As Exception = ex
            End Try
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Stores the cube in the _s*Cache fields and starts tmrDmCache only when the timer is idle; a
    ''' call made while the timer runs is dropped, so the first pending request is kept.
    ''' </summary>
    Private Sub ActiveDimensionManagerCaching(ByVal server As String, ByVal database As String, ByVal cube As String)
        Try
            If tmrDmCache.Enabled = False Then
                _sServerCache = server
                _sDBCache = database
                _sCubeCache = cube
                tmrDmCache.Enabled = True
                tmrDmCache.Start()
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Runs when a report gets its data consumer and binds that report to a dimension manager,
    ''' layout manager and filter slider. bNewTab is True when a relation for this report is parked
    ''' in _relationCached; that relation moves back into _relations and its existing panes are
    ''' reset and shown. Otherwise new panes are built and a new relation is recorded near the end.
    ''' The method then points the shared current-pane fields at the trio, updates the GUI and
    ''' queues caching for the cube.
    ''' </summary>
    Private Sub ReportingContainer_OLAPDataConsumerCreated(ByVal sender As System.Object, ByVal e As Brinolin.GUI.OLAPControls.ReportEventArgs) Handles reportContainer.OLAPDataConsumerCreated

        Dim bNewTab As Boolean = False
        Dim relations As RelationCollection

        Try

            #Region "Relation"

            If Not _relationCached.FindRelationCollection(e.Report) Is Nothing Then
                relations = _relationCached.FindRelationCollection(e.Report)
                _relationCached.Remove(relations)
                _relations.Add(relations)
                bNewTab = True
            End If

            #End Region

            Dim od As OLAP.Data.OLAPData

            ' A reused relation gets a fresh OLAPData holding only server, database and cube, so
            ' none of the old query state comes along; a new consumer keeps its own OLAPData.
            If bNewTab Then
                od = New OLAP.Data.OLAPData
                od.Server = e.OLAPDataConsumer.olapdata.Server
                od.Database = e.OLAPDataConsumer.olapdata.Database
                od.Cube = e.OLAPDataConsumer.olapdata.Cube
            Else
                od = e.OLAPDataConsumer.OLAPData
            End If

            Dim conn As Brinolin.OLAP.Data.Connection = olapBrowser.GetConnectionObject(od.Server)
            od.Conn = DirectCast(conn.Clone, OLAP.Data.Connection)

            #Region "Dimensionmanager"

            Dim server As String = od.Server
            Dim database As String = od.Database
            Dim cube As String = od.Cube
            ' The connection is first cloned from the browser's connection for the server, then
            ' replaced by a clone of the server node's connection when that node is already
            ' connected. Each OLAPData gets its own clone rather than a shared object.
            Dim serverNode As GUI.OLAPControls.OLAPNode = olapBrowser.GetServer(server)

            'look on server level whether the server is already connected

            If Not serverNode.Conn Is Nothing Then
                od.Conn = DirectCast(serverNode.Conn.Clone, OLAP.Data.Connection)
            End If

            Dim dm As GUI.OLAPControls.DimensionManager
            ' For a new report, a cached manager for the same cube is taken if one exists, which
            ' skips Connect; otherwise a new manager is built and connected here. Either way it is
            ' docked into the dimension manager form.
            If Not bNewTab Then
                If ExistsDimensionManagerInCache(server, database, cube) Then
                    dm = DirectCast(GetDimensionManagerFromCache(server, database, cube), GUI.OLAPControls.DimensionManager)
                    dm.OLAPData = od
                Else
                    dm = New GUI.OLAPControls.DimensionManager(olapBrowser)
                    dm.OLAPData = od
                    dm.Connect(server, database, cube)
                End If
                ' New search results are appended only when the clear-result box is unchecked.
                dm.AddSearchResultWhenSearching = Not searchPanel.chkClearResult.Checked
                dm.Dock = DockStyle.Fill
                usrfrmDimensionManager.AddContent(dm)
            Else
                'Bind dimensionmanager to userform
                dm = _relations.FindDimensionManager(e.Report)
                dm.Visible = True
            End If

            dm.BringToFront()

            Main._frmMain.InformationPanel.SetInfo(server, database, cube)
            Main._frmMain.InformationPanel.Visible = Main._frmMain.StatusBar


            'put focus on current cube
            Dim cubenode As GUI.OLAPControls.OLAPNode = olapBrowser.GetCube(server, database, cube)
            ' Scrolls the cube node into view and expands it inside one BeginUpdate/EndUpdate
            ' pair, so the tree redraws only once.
            If Not cubenode Is Nothing Then
                cubenode.TreeView.BeginUpdate()
                cubenode.EnsureVisible()
                cubenode.Expand()
                cubenode.TreeView.EndUpdate()
            End If

            #End Region

            #Region "LayoutManager"

            Dim layoutMgr As GUI.OLAPControls.LayoutManager
            If Not bNewTab Then
                layoutMgr = New GUI.OLAPControls.LayoutManager(olapBrowser, server, database, cube)
                layoutMgr.Dock = DockStyle.Fill
                layoutManagerContainer.AddLayoutManager(layoutMgr)
            Else
                'Bind layoutmanager to userform
                layoutMgr = _relations.FindRelationCollection(e.Report).LayoutManager
                layoutMgr.Reset()
                layoutMgr.Visible = True
            End If

            layoutMgr.BringToFront()

            #End Region

            #Region "ColorSlider"

            Dim cs As GUI.OLAPControls.OLAPFilterSlider
            ' A new slider gets its Changed handler here; a reused slider gets only Reset and is
            ' shown again.
            If Not bNewTab Then
                cs = New GUI.OLAPControls.OLAPFilterSlider
                cs.Dock = DockStyle.Fill
                tfFilter.Controls.Add(cs)

                AddHandler cs.Changed, AddressOf OlapFilterSlider_Changed

            Else
                'Bind colorslider to userform
                cs = _relations.FindRelationCollection(e.Report).ColorSlider
                cs.Reset()
                cs.Visible = True
            End If
            cs.BringToFront()

            #End Region

            ' These shared fields are what the rest of the form treats as the current panes, so
            ' they must be set before SetGUI and the colorer assignment below.
            _DimensionManager = dm
            _DimensionManager.ShowDimensionsInTabpage(usrfrmDimensionManager.GetReleased)
            _layoutManager = layoutMgr
            olapFilterSlider = cs

            'attach global events to selected layout manager
            If Not bNewTab Then
                AddHandler _layoutManager.DimensionBeforeAdded, AddressOf _layoutManager_DimensionBeforeAdded
            End If


            Dim tabpage As GUI.OLAPControls.Tabpage = tabSheets.GetSelectedTabpage

            'relations
            If Not bNewTab Then

                relations = New RelationCollection(e.Report, layoutMgr, dm, tabpage, e.OLAPDataConsumer, cs)
                _relations.Add(relations)
            Else
                e.Report.Reset()
                e.Report.OlapDataContainer.Content.Visible = False
                e.Report.Visible = True
                e.Report.OlapDataContainer.Content.olapdata = od
                e.Report.OlapDataContainer.Content.Reset()
                If e.Report.OlapDataContainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.Chart Then
                    e.Report.OlapDataContainer.RecreateContent()
                End If

                _od = od
                dm.OLAPData = od
                ' The reused dimension manager is reset only while the asynchronous
                ' dimension-manager work is still incomplete.
                If Not _bDimensionManagerAsyncCompleted Then
                    dm.Reset()
                End If
                e.Report.OlapDataContainer.Content.GetOLAPData()

            End If

            SetColorSelectorEnabled(e.Report)

            SetGUI(True)

            'set the conditional colorer of the colorslider as colorer for effected chart or grid
            If e.OLAPDatacontainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.Chart Then
                DirectCast(e.OLAPDatacontainer.Content.SelectedItem, GUI.OLAPControls.OLAPChart).ConditionalColorer = relations.ColorSlider
            End If
            If e.OLAPDatacontainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.Spreadsheet Then
                DirectCast(e.OLAPDatacontainer.Content.SelectedItem, GUI.OLAPControls.OLAPGrid).ConditionalColorer = relations.ColorSlider
            End If
            ' In a perspective chart the dimensions stay fixed in the layout manager.
            If e.OLAPDatacontainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.PerspectiveChart Then
                layoutMgr.DimensionsCanBeMoved = False
            End If

            ' Only spreadsheet, chart, treemap and gauge content copy the main form's AutoExecute
            ' setting; other kinds keep their own.
            Select Case e.Report.OlapDataContainer.OLAPContent
                Case OLAP.Constants.OLAPConstants.OLAPContent.Spreadsheet, OLAP.Constants.OLAPConstants.OLAPContent.Chart, OLAP.Constants.OLAPConstants.OLAPContent.Treemap, OLAP.Constants.OLAPConstants.OLAPContent.Gauge
                    e.Report.OlapDataContainer.Content.AutoExecute = Main._frmMain.AutoExecute
            End Select

            _bIsDirty = True

            Me.ResumeLayout()

            ' Queues pre-connecting a spare dimension manager for this cube, so the next report on
            ' it can take a connected one from the cache.
            ActiveDimensionManagerCaching(od.Server, od.Database, od.Cube)

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Puts the manager's dimensions in the browser's order. Only dimensions the manager holds take
    ''' a slot. Example: browser order A, B, C and the manager holds C and A, so A moves to 0 and C
    ''' to 1, and B uses no index.
    ''' </summary>
    Private Sub ResetOrderInDimensionsManager(ByVal dm As GUI.OLAPControls.DimensionManager)
        Try
            Dim al As ArrayList = olapBrowser.GetDimensions(dm.Server, dm.Database, dm.Cube)
            Dim i As Integer = 0
            If Not al Is Nothing Then
                Dim n As GUI.OLAPControls.OLAPNode
                For Each n In al
                    If dm.ExistsDimension(n.Dimension, n.Hierarchy) Then
                        dm.MoveDimension(n.Dimension, n.Hierarchy, i)
                        i = i + 1
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Enables or disables the helper panes together and loads the remove-empty toggles from the
    ''' selected report.
    ''' </summary>
    Private Sub SetGUI(ByVal enabled As Boolean)
        Try
            Dim bremoveEmptyColls As Boolean
            Dim bremoveEmptyRows As Boolean
            ' The flag stays False while this method sets the remove-empty toggles, and Finally
            ' sets it back to True even when an exception is thrown.
            _bUserClickedRemove = False

            layoutManagerContainer.RemoveEmptyColsEnabled = enabled
            layoutManagerContainer.RemoveEmptyRowsEnabled = enabled

            ' Any failure while reading the selected report's settings is ignored; when no report
            ' is selected, both locals keep their default False.
            Try
                If Not Main._frmMain Is Nothing Then
                    If Main._frmMain.IsReportSelected Then
                        bremoveEmptyRows = reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData.RemoveEmptyRows
                        bremoveEmptyColls = reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData.RemoveEmptyCols
                    End If
                End If
                layoutManagerContainer.RemoveEmptyCols = bremoveEmptyRows
                layoutManagerContainer.RemoveEmptyRows = bremoveEmptyColls

            Catch
            End Try

            ' The undocked helper forms are shown or hidden only when they are released.
            If usrfrmLayoutManager.GetReleased Then
                usrfrmLayoutManager.Visible = enabled
            End If
            If usrfrmDimensionManager.GetReleased Then
                usrfrmDimensionManager.Visible = enabled
            End If

            searchPanel.Enabled = enabled
            vwLayoutManager.Enabled = enabled
            vwCubeBrowser.Enabled = enabled
            DimensionsEnabled = enabled
            tfFilter.Enabled = enabled

            ' On disable, the filter frame's expanded state is saved in _bFilterExpanded before
            ' the frame is collapsed.
            If enabled = False Then
                _bFilterExpanded = tfFilter.IsExpanded
                tfFilter.IsExpanded = False

            End If

            ' LayoutManagerEnabled is assigned only when its value changes.
            If Not LayoutManagerEnabled = enabled Then
                LayoutManagerEnabled = enabled
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            _bUserClickedRemove = True
        End Try
    End Sub

    ''' <summary>
    ''' When the perspective chart's Measures dimension has no sets yet, queries the members at
    ''' level 0 and adds at most the first two as sets without drill. Example: five measures add
    ''' positions 0 and 1; one measure adds only that one.
    ''' </summary>
    Private Sub AddMeasuresToPerspectiveChart()
        Try
            Dim od As Brinolin.OLAP.Data.OLAPData
            od = reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
            Dim dimension As Brinolin.OLAP.Data.DimensionContainer = od.DimensionList.GetDimension("Measures", "")
            Dim cellset As ADOMD.Cellset
            If Not dimension Is Nothing Then
                If dimension.MDXList.Count = 0 Then
                    cellset = Brinolin.OLAP.Data.MDXBuilder.GetMembersInLevel(od, "Measures", "", 0)


                    Dim i As Integer
                    Dim s As String

                    For i = 0 To cellset.Axes(0).Positions.Count - 1
                        s = cellset.Axes(0).Positions(i).Members(0).UniqueName
                        od.AddSet("Measures", "", s, s, OLAP.Data.OLAPData.DrillAction.NoDrill, 0)
                        ' The loop stops after index 1, which caps the added measures at two.
                        If i = 1 Then
                            Exit For
                        End If
                    Next

                End If
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Colour selection on the slider is on only for spreadsheet content; a Nothing report leaves
    ''' the slider as it is.
    ''' </summary>
    Friend Sub SetColorSelectorEnabled(ByVal rpt As GUI.OLAPControls.Report)
        Try
            If Not rpt Is Nothing Then
                If rpt.OlapDataContainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.Spreadsheet Then
                    olapFilterSlider.Slider.ColorSelectionEnabled = True
                Else
                    olapFilterSlider.Slider.ColorSelectionEnabled = False
                End If
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the selected report current: stores its OLAPData and consumer, sets the typed content
    ''' field, switches the panes to its relation, refreshes the info panel and cube node, and
    ''' updates menus and task frames.
    ''' </summary>
    Private Sub ReportContainer_ReportSelected(ByVal sender As System.Object, ByVal e As Brinolin.GUI.OLAPControls.ReportEventArgs) Handles reportContainer.ReportSelected
        Try

            _od = e.Report.OlapDataContainer.Content.olapdata

            olapdataConsumer = e.Report.OlapDataContainer.Content
            Main._frmMain.RefreshToolbar()
            ' All four typed content fields are cleared first, so only the one matching the new
            ' content type holds a value afterwards.
            Me._olapGrid = Nothing
            Me._olapChart = Nothing
            Me._perspectiveChart = Nothing
            Me._olapGauge = Nothing

            _relations.SetSelectedReport(tabSheets.GetSelectedTabpage, e.Report)

            If e.OLAPDatacontainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.Chart Then
                _olapChart = e.OLAPDatacontainer.Content


            ElseIf e.OLAPDatacontainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.Spreadsheet Then
                _olapGrid = e.OLAPDatacontainer.Content
                ' For a spreadsheet, the grid's current selection is also passed to
                ' SetIntelliMathData.
                SetIntelliMathData(_olapGrid.Selection)
            ElseIf e.OLAPDatacontainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.PerspectiveChart Then
                _perspectiveChart = e.OLAPDatacontainer.Content
            ElseIf e.OLAPDatacontainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.Gauge Then
                _olapGauge = e.OLAPDatacontainer.Content
            End If

            ' The relation is looked up by data consumer; when none is found, the panes of the
            ' previously selected report stay current.
            Dim relations As RelationCollection = _relations.FindRelationCollection(e.OLAPDataConsumer)
            If Not relations Is Nothing Then

                relations.LayoutManager.BringToFront()
                relations.DimensionManager.BringToFront()
                relations.ColorSlider.BringToFront()

                _DimensionManager = relations.DimensionManager
                olapFilterSlider = relations.ColorSlider
                _layoutManager = relations.LayoutManager

                _DimensionManager.ShowDimensionsInTabpage(usrfrmDimensionManager.GetReleased)

            End If


            'set information in info panel
            Dim od As OLAP.Data.OLAPData = e.OLAPDatacontainer.Content.olapdata
            If Not od Is Nothing Then
                Dim cubenode As GUI.OLAPControls.OLAPNode = olapBrowser.GetCube(od.Server, od.Database, od.Cube)
                Main._frmMain.InformationPanel.Visible = Main._frmMain.StatusBar
                Main._frmMain.InformationPanel.SetInfo(od.Server, od.Database, od.Cube)
                If Not cubenode Is Nothing Then
                    ' Unlike the consumer-created handler, this expands the cube node only when it
                    ' is not already visible.
                    If Not cubenode.IsVisible Then
                        cubenode.TreeView.BeginUpdate()
                        cubenode.EnsureVisible()
                        cubenode.Expand()
                        cubenode.TreeView.EndUpdate()

                    End If

                End If

            End If

            SetGUI(True)

            'set menus
            ShowMenus(e.OLAPDatacontainer.OLAPContent)
            SetTaskFrames(e.OLAPDatacontainer.OLAPContent)

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Turns off the chart, gauge, spreadsheet, treemap and perspective chart menus, and does
    ''' nothing when the main form is not set; exceptions are ignored.
    ''' </summary>
    Public Sub DisableMenus()
        Try
            If Not Main._frmMain Is Nothing Then
                Main._frmMain._mnuChart.Enabled = False
                Main._frmMain._mnuGauge.Enabled = False
                Main._frmMain._mnuSpreadsheet.Enabled = False
                Main._frmMain._mnuTreemap.Enabled = False
                Main._frmMain._mnuPerspectiveChart.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Calls DisableMenus first, then enables the menu for the given content type, so among the
    ''' menus DisableMenus turns off, only the current one is left on.
    ''' </summary>
    Private Sub ShowMenus(ByVal content As OLAP.Constants.OLAPConstants.OLAPContent)
        Try

            DisableMenus()

            Select Case content

                Case OLAP.Constants.OLAPConstants.OLAPContent.Chart
                    Main._frmMain._mnuChart.Enabled = True

                Case OLAP.Constants.OLAPConstants.OLAPContent.Gauge
                    Main._frmMain._mnuGauge.Enabled = True

                Case OLAP.Constants.OLAPConstants.OLAPContent.ReportDesigner
                    Main._frmMain._mnuReportDesigner.Enabled = True

                Case OLAP.Constants.OLAPConstants.OLAPContent.Spreadsheet
                    Main._frmMain._mnuSpreadsheet.Enabled = True

                Case OLAP.Constants.OLAPConstants.OLAPContent.Treemap
                    Main._frmMain._mnuTreemap.Enabled = True

                Case OLAP.Constants.OLAPConstants.OLAPContent.PerspectiveChart
                    Main._frmMain._mnuPerspectiveChart.Enabled = True

            End Select


        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' On report creation, hides the helper window, fills the area with the report container,
    ''' rebuilds the window menu and adds the report to it.
    ''' </summary>
    Private Sub ReportContainer_ReportCreated(ByVal sender As System.Object, ByVal e As Brinolin.GUI.OLAPControls.ReportEventArgs) Handles reportContainer.ReportCreated
        Try


            Main._frmMain.RefreshToolbar()

            ClaudiaWinHelper.Visible = False
            ClaudiaWinHelper.Dock = DockStyle.None

            reportContainer.Visible = True
            reportContainer.Dock = DockStyle.Fill
            CreateWindowMenu()
            AddReportToMenuItem()
            ShowMenus(e.OLAPDatacontainer.OLAPContent)
            SetTaskFrames(e.OLAPDatacontainer.OLAPContent)

            ' Panel sizes are set only for the first report, as fractions of the form height.
            ' Example: LayoutManagerHeight 0.3 and a form 1000 high give pnlTop 700;
            ' DimensionManagerHeight 0.25 gives pnlDimensions 250.
            If reportContainer.GetReportCount = 1 Then
                pnlTop.Dock = DockStyle.Top
                pnlTop.Height = (1 - AppSettings.LayoutManagerHeight) * Me.Height
                pnlDimensions.Height = AppSettings.DimensionManagerHeight * Me.Height
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the filter frame back on with black text, which SetGUI(False) may have turned off,
    ''' hides the toolbar panel and repaints the task pane.
    ''' </summary>
    Public Sub SetTaskFrames(ByVal content As OLAP.Constants.OLAPConstants.OLAPContent)
        Try
            tfFilter.Enabled = True
            tfFilter.ForeColor = Color.Black
            pnlToolbar.Visible = False
            TaskPane.Refresh()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub frmProject_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Assigns the selected report back to itself, so whatever the SelectedReport setter
            ' does runs once more on load.
            If Not reportContainer Is Nothing Then
                If Not reportContainer.SelectedReport Is Nothing Then
                    reportContainer.SelectedReport = reportContainer.SelectedReport
                End If
            End If

            ' Splitter3 is enabled only when both the layout manager and the database explorer are
            ' shown on the main form.
            If Main._frmMain.LayoutManager = True And Main._frmMain.DatabaseExplorer = True Then
                Main._frmMain._frmProject.Splitter3.Enabled = True
            End If


            ' When reports already exist, the panels get the same height fractions that
            ' ReportContainer_ReportCreated uses for the first report.
            If reportContainer.GetReportCount > 0 Then
                pnlTop.Height = (1 - AppSettings.LayoutManagerHeight) * Me.Height
                pnlDimensions.Height = AppSettings.DimensionManagerHeight * Me.Height
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

End Class
