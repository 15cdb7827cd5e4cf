' Builds and runs the main project window's workspace. Initialize creates the docked tool panes
' and framed user forms and fills them with their content. It then connects a local demo cube and
' any configured servers and leaves the project clean and unsaved. SaveProject wraps
' SaveProjectImpl, which either saves to File again or asks for a path first. Layout-manager
' events add or move row and column dimensions in the selected report's OLAP data, and mark that
' data and the project dirty. All of these paths share _relations, _bIsDirty and reportContainer,
' so Initialize must run before any of them.
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Controls
Imports System.Xml.Serialization
Imports Brinolin.XML.Helper
Imports Brinolin.OLAP.Helper
Imports Brinolin.OLAP.Constants
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Office2
Imports Brinolin.General.Attributes
Imports System.Security.Permissions
Imports System.Windows.Forms.Design
Imports C1.Common
Imports System.Threading
Imports Brinolin.Proxy.Cube

Partial Public Class frmProject
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entry point for callers that don't need the dialog outcome: it discards SaveProjectImpl's
    ''' DialogResult and reports any failure through HandleException instead of letting it
    ''' propagate.
    ''' </summary>
    Sub SaveProject()
        Try
            SaveProjectImpl()
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the whole workspace in one pass. Controls are created first, then parented and shown,
    ''' then filled with content, and finally connections are made. Any failure is rethrown as a
    ''' plain Exception carrying the original message and the original as inner exception.
    ''' </summary>
    Private Sub Initialize()
        Try
            ' Read once up front: the demo cube further down is connected only when this is False.
            Dim bConnectToOlapDb As Boolean = AppSettings.HasBeenStarted

            _presentationImage = New ArrayList

            MyFunctionsTree = New MyFunctionsTree()
            MyMemberNameTree = New MemberNameTree()
            Me.tfFunctions.Controls.Add(MyFunctionsTree)
            Me.tfMemberNames.Controls.Add(MyMemberNameTree)

            'add math evaluator
            _mathEvaluator = New QuickMath
            Me.tfMathEvaluator.Controls.Add(_mathEvaluator)
            _mathEvaluator.Dock = DockStyle.Fill
            Me.tfMathEvaluator.IsExpanded = False

            _propGrid = New PropertyListGrid
            _propGrid.Dock = DockStyle.Fill
            Me.tfProperties.Controls.Add(_propGrid)

            MyFunctionsTree.Dock = DockStyle.Fill
            MyMemberNameTree.Dock = DockStyle.Fill
            _bIntelliChartVisible = False

            ' Each framed user form is placed at (2,2) and sized 4 pixels smaller than its host
            ' panel, leaving a 2-pixel margin on every side. For a 300x200 panel that gives
            ' 296x196. Anchoring to all four edges keeps that margin as the panel resizes.
            usrfrmLayoutManager = New UserForm
            usrfrmLayoutManager.Name = "usrfrmLayoutManager"
            usrfrmLayoutManager.Text = "usrfrmLayoutManager"
            usrfrmLayoutManager.Title = "Layout Manager"
            usrfrmLayoutManager.CanResize = False
            usrfrmLayoutManager.Location = New Point(2, 2)
            usrfrmLayoutManager.Size = New Size(pnlReport.Width - 4, pnlReport.Height - 4)
            usrfrmLayoutManager.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom

            usrfrmIntelliChart = New UserForm
            usrfrmIntelliChart.Name = "usrfrmIntelliChart"
            usrfrmIntelliChart.Text = "usrfrmIntelliChart"
            usrfrmIntelliChart.Title = "IntelliChart"
            usrfrmIntelliChart.CanResize = False
            usrfrmIntelliChart.Location = New Point(2, 2)
            usrfrmIntelliChart.Size = New Size(pnlIntelliChart.Width - 4, pnlIntelliChart.Height - 4)
            usrfrmIntelliChart.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
            usrfrmIntelliChart.ReleaseEnabled = True

            usrfrmReportContainer = New UserForm
            usrfrmReportContainer.Name = "usrfrmReportContainer"
            usrfrmReportContainer.Text = "Report Area"
            usrfrmReportContainer.CanResize = False
            usrfrmReportContainer.Title = "Report Area"
            usrfrmReportContainer.Location = New Point(2, 2)
            usrfrmReportContainer.Size = New Size(pnlReports.Width - 4, pnlReports.Height - 4)
            usrfrmReportContainer.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
            usrfrmReportContainer.ReleaseEnabled = False
            usrfrmReportContainer.HasCloseButton = False
            usrfrmReportContainer.KeyPreview = True

            '**** Dimension ****
            usrfrmDimensionManager = New UserForm
            usrfrmDimensionManager.Name = "usrfrmDimensionManager"
            usrfrmDimensionManager.Text = "usrfrmDimensionManager"
            usrfrmDimensionManager.Title = "Dimension Manager"
            usrfrmDimensionManager.CanResize = False
            usrfrmDimensionManager.Location = New Point(2, 2)
            usrfrmDimensionManager.Size = New Size(pnlDimensions.Width - 4, pnlDimensions.Height - 4)
            usrfrmDimensionManager.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom

            usrfrmDatabaseExplorer = New UserForm
            usrfrmDatabaseExplorer.Name = "usrfrmDatabaseExplorer"
            usrfrmDatabaseExplorer.Text = "usrfrmDatabaseExplorer"
            usrfrmDatabaseExplorer.Title = "Database Explorer"
            usrfrmDatabaseExplorer.CanResize = False
            usrfrmDatabaseExplorer.Location = New Point(2, 2)
            usrfrmDatabaseExplorer.Size = New Size(pnlTop.Width - 4, pnlTop.Height - 4)
            usrfrmDatabaseExplorer.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom


            usrfrmSearchPanel = New UserForm
            usrfrmSearchPanel.Name = "usrfrmSearchPanel"
            usrfrmSearchPanel.Text = "usrfrmSearchPanel"
            usrfrmSearchPanel.Title = "Search for members"
            usrfrmSearchPanel.CanResize = False
            usrfrmSearchPanel.Location = New Point(2, 2)
            usrfrmSearchPanel.Size = New Size(pnlSearchPanel.Width - 4, pnlSearchPanel.Height - 4)
            usrfrmSearchPanel.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
            ' ReleaseEnabled is on for the search panel and IntelliChart but off for the report
            ' container, and the report container and search panel also get no close button.
            usrfrmSearchPanel.ReleaseEnabled = True
            usrfrmSearchPanel.CanResize = False
            usrfrmSearchPanel.HasCloseButton = False


            ' The IntelliChart form is not shown here; it is only made visible further down, after
            ' its chart content is added.
            usrfrmLayoutManager.Show()
            usrfrmDatabaseExplorer.Show()
            usrfrmReportContainer.Show()
            usrfrmDimensionManager.Show()
            usrfrmSearchPanel.Show()


            pnlReport.Controls.Add(usrfrmLayoutManager)
            pnlTop.Controls.Add(usrfrmDatabaseExplorer)
            pnlSearchPanel.Controls.Add(usrfrmSearchPanel)

            pnlIntelliChart.Controls.Add(usrfrmIntelliChart)
            pnlReports.Visible = True
            pnlReports.Controls.Add(usrfrmReportContainer)

            ' The dimensions panel is made visible only while its user form is added and is hidden
            ' again straight after, so the dimension manager starts out hidden.
            pnlDimensions.Visible = True
            pnlDimensions.Controls.Add(usrfrmDimensionManager)
            pnlDimensions.Visible = False

            ' Report-area and dimension-manager geometry is set again now that both forms sit
            ' inside their host panels, using the same 2-pixel-margin rule.
            usrfrmReportContainer.Location = New Point(2, 2)
            usrfrmReportContainer.Size = New Size(pnlReports.Width - 4, pnlReports.Height - 4)
            usrfrmReportContainer.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
            usrfrmDimensionManager.Location = New Point(2, 2)
            usrfrmDimensionManager.Size = New Size(pnlDimensions.Width - 4, pnlDimensions.Height - 4)
            usrfrmDimensionManager.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom

            ' The chart gets its own empty OLAPData and is wrapped in an OLAPDataContainer before
            ' going into the IntelliChart form.
            Dim test As OLAPDataContainer = New OLAPDataContainer

            _intelliChart = New OLAPChart
            _intelliChart.DrawFormulaText = False
            _intelliChart.OLAPData = New OLAPData

            test.Controls.Add(_intelliChart)
            _intelliChart.Dock = DockStyle.Fill

            test.Dock = DockStyle.Fill
            ' Fixed release size for the IntelliChart form: 240 high by 424 wide.
            Me.usrfrmIntelliChart.HeightRelease = 240
            Me.usrfrmIntelliChart.WidthRelease = 424
            Me.usrfrmIntelliChart.AddContent(test)
            usrfrmIntelliChart.Visible = True

            usrfrmLayoutManager.Visible = True
            usrfrmDatabaseExplorer.Visible = True
            usrfrmDimensionManager.Visible = True
            usrfrmReportContainer.Visible = True

            olapBrowser = New OLAPBrowser
            olapBrowser.BorderStyle = BorderStyle.None
            usrfrmDatabaseExplorer.AddContent(olapBrowser)
            olapBrowser.Dock = DockStyle.Fill


            '**** new Report Area ****
            reportContainer = New ReportContainer
            usrfrmReportContainer.AddContent(reportContainer)
            reportContainer.Dock = DockStyle.Fill


            '*** setup search panel
            'search userform tonen op voorhand
            searchPanel = New SearchPanel
            usrfrmSearchPanel.AddContent(searchPanel)
            searchPanel.Dock = DockStyle.Fill
            usrfrmSearchPanel.CanResize = False
            ' The search panel's release size is taken from its current size after content is
            ' added, so releasing it keeps the size it opens with.
            usrfrmSearchPanel.HeightRelease = usrfrmSearchPanel.Height
            usrfrmSearchPanel.WidthRelease = usrfrmSearchPanel.Width

            '**** max heightsettings for downsizing usercontrols ****
            usrfrmLayoutManager.MaxHeight = 350
            usrfrmDatabaseExplorer.MaxHeight = 424
            usrfrmSearchPanel.MaxHeight = 88
            usrfrmDimensionManager.MaxHeight = 252
            usrfrmIntelliChart.MaxHeight = 1000

            _bUserClickedRemove = True
            _bLockIntelliChart = False

            layoutManagerContainer = New LayoutManagerContainer
            usrfrmLayoutManager.AddContent(layoutManagerContainer)
            layoutManagerContainer.Dock = DockStyle.Fill

            ' Init on the functions tree is called here and again further down.
            MyFunctionsTree.Init()
            'timer
            tmrAutoSave.Enabled = AppSettings.Autosave

            _chartSumStyleList = New ChartSumStyleList
            _olapPrintingDocument = New OLAPPrintingDocument

            _officeExportFactory = New OfficeExportFactory


            '**** creates the dragpanel ****
            _dragPanel = New DragPanel(DragPanel.DragObject.Dimension)
            _dragPanel.Dimension = "Customers"
            Me.Controls.Add(_dragPanel)
            _dragPanel.Visible = False

            ' AutosaveMin is in minutes and the timer wants milliseconds: 5 minutes gives 5 * 1000
            ' * 60 = 300000.
            If tmrAutoSave.Enabled = True Then
                tmrAutoSave.Interval = AppSettings.AutosaveMin * 1000 * 60
            End If

            ' _relations is the instance exposed by the Relations property and searched by the
            ' layout-manager handlers; _relationCached is a separate instance.
            _relations = New Relations
            _relationCached = New Relations()
            _bHasBeenSaved = False

            MyFunctionsTree.Init()


            DisableTaskPanes()

            AddTabpages()


            ' Hooked after the browser exists but before any connection is made, so disconnects
            ' caused by the connections below also reach the handler.
            AddHandler olapBrowser.BeforeDisconnectingServer, AddressOf OLAPBrowser_BeforeDisconnectingServer

            'dynamischer ReportTree uitgeschakeld: we starten met een rootnode: "My Report Servers"
            olapBrowser.Nodes.Clear()
            ' The browser tree is reset to a single folder node, and later connections are added
            ' beneath it.
            olapBrowser.Nodes.Add(New OLAPNode("My Report Servers", OLAPNode.OLAPNodeType.Folder))

            Dim formServer As frmAddServer = New frmAddServer(olapBrowser)
            Dim sPathToCube As String = String.Empty

            ' The cube is looked for in a Demo folder beside the startup folder's parent. The last
            ' path segment is dropped. For example, "C:\App\bin" splits into {"C:","App","bin"},
            ' builds "C:\App\", and becomes "C:\App\Demo\FoodMart2000.cub" ("/" on Unix).
            Dim sep As Char = System.IO.Path.DirectorySeparatorChar
            Dim _filepath() As String = System.Windows.Forms.Application.StartupPath.Split("\"c, "/"c)
            For i As Integer = 0 To _filepath.GetLength(0) - 2
                sPathToCube = sPathToCube & _filepath(i) & sep
            Next
            sPathToCube += "Demo" & sep & "FoodMart2000.cub"

            ' The demo connection reuses the add-server form without showing it. It sets the
            ' local-cube fields and calls the OK handler directly with Nothing for sender and
            ' arguments, so that handler must not rely on either.
            If System.IO.File.Exists(sPathToCube) AndAlso bConnectToOlapDb = False Then
                formServer.SilentConnection = True
                formServer.optLocalCube.Checked = True
                formServer.txtLocalCube.Text = sPathToCube
                formServer.cmdOK_Click(Nothing, Nothing)

            End If

            'Load other connections contained in configfile
            Dim sServerName As String
            Dim oConnection As Data.Connection

            Dim olapServers As ArrayList = AppSettings.GetOlapServers


            ' Each configured server is connected unless the browser already holds one with the
            ' same server name, which also skips the demo cube if it appears in the list. A
            ' failure on one server is swallowed so the remaining servers are still tried.
            For Each sServerName In olapServers
                oConnection = AppSettings.GetConnectionObject(sServerName)
                Try
                    If olapBrowser.ExistsServer(oConnection.Server) = False Then
                        olapBrowser.Connect(oConnection)
                    End If
                Catch ex As Exception

                End Try
            Next

            Me.ClaudiaWinHelper.BringToFront()

            ' The report container is given the populated browser only after all connections are
            ' attempted.
            reportContainer.OLAPBrowser = olapBrowser

            olapBrowser.Dock = DockStyle.Fill
            MyFunctionsTree.Dock = DockStyle.Fill
            ' The dimension and layout-manager areas are visible but start disabled.
            DimensionsVisible = True
            LayoutManagerVisible = True

            DimensionsEnabled = False
            LayoutManagerEnabled = False

            tfMemberNames.IsExpanded = False
            tfFunctions.IsExpanded = False
            _bToolsVisible = False
            pnlBrowser.Visible = AppSettings.OLAPBrowser
            ToolsVisible = AppSettings.Tools

            Me.Text = "New Project"
            SetReportAreaImage()
            ' Cleared last so the fresh project counts as unchanged, whatever the setup steps
            ' above did.
            _bIsDirty = False
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the configured background image to the report area; an empty path clears it. If the
    ''' file can't be loaded (missing or not an image), the setting itself is blanked so later calls
    ''' don't retry the bad path.
    ''' </summary>
    Friend Sub SetReportAreaImage()
        Dim _backImagePath As String = AppSettings.ReportAreaBackgroundImage
        If _backImagePath.Length <> 0 Then
            Try
                Dim img As Image
                img = Image.FromFile(_backImagePath)
                reportContainer.BackgroundImage = img
            Catch ex As Exception
                AppSettings.ReportAreaBackgroundImage = String.Empty
                reportContainer.BackgroundImage = Nothing
            End Try
        Else
            reportContainer.BackgroundImage = Nothing
        End If
    End Sub

    Function GetChartSumStyleList() As ChartSumStyleList
        Return _chartSumStyleList
    End Function

    Sub SetChartSumStyleList(ByVal list As ChartSumStyleList)
        _chartSumStyleList = list
    End Sub

    ''' <summary>
    ''' Greys out and collapses the filter pane and hides the toolbar at startup; failures go to
    ''' HandleException rather than aborting Initialize.
    ''' </summary>
    Private Sub DisableTaskPanes()
        Try
            Me.tfFilter.Enabled = False
            Me.tfFilter.ForeColor = Color.Gray
            Me.tfFilter.IsExpanded = False
            Me.pnlToolbar.Visible = False
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates three sheet tabs and selects the first (index 0). Errors are rethrown wrapped, so
    ''' Initialize fails along with it.
    ''' </summary>
    Private Sub AddTabpages()
        Try
            Me.tabSheets.AddTabExt("Sheet 1")
            Me.tabSheets.AddTabExt("Sheet 2")
            Me.tabSheets.AddTabExt("Sheet 3")
            Me.tabSheets.AllowContextMenu = True
            Me.tabSheets.SelectTabpage(0)
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Yes when the project has been saved before and is written straight to File.
    ''' Otherwise it returns whatever the save dialog returns: on OK the chosen name becomes File
    ''' before saving; on Cancel nothing is written. HasBeenSaved is not changed here.
    ''' </summary>
    Friend Function SaveProjectImpl() As DialogResult
        Try
            Dim dgrResult As DialogResult = Windows.Forms.DialogResult.Yes


            If Me._bHasBeenSaved = True Then
                Brinolin.OLAP.Client.Project.Save(Me.File)

            Else
                Dim _filedialog As SaveFileDialog = New SaveFileDialog
                _filedialog.Filter = "Claudia files (*.cla)|*.cla"

                dgrResult = _filedialog.ShowDialog()

                If dgrResult = Windows.Forms.DialogResult.OK Then

                    _filedialog.Filter = "Claudia files (*.cla)|*.cla"
                    Dim sFile As String = _filedialog.FileName
                    _sFile = sFile
                    Brinolin.OLAP.Client.Project.Save(Me.File)

                End If
            End If
            Return dgrResult
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Function

    Public Property IsDirty() As Boolean
        Get
            Return _bIsDirty
        End Get
        Set(ByVal Value As Boolean)
            _bIsDirty = Value
        End Set
    End Property

    Public Property HasBeenSaved() As Boolean
        Get
            Return _bHasBeenSaved
        End Get
        Set(ByVal Value As Boolean)
            _bHasBeenSaved = Value
        End Set
    End Property

    ''' <summary>
    ''' Tells XmlSerializer that this element is written and read as OfficeExportList.
    ''' </summary>
    <XmlElement(GetType(OfficeExportList))> _
    Public Property OfficeExportFactory() As OfficeExportFactory
        Get
            Return _officeExportFactory
        End Get
        Set(ByVal Value As OfficeExportFactory)
            _officeExportFactory = Value
        End Set
    End Property

    Property FilePath() As String
        Get
            Return _sFilePath
        End Get
        Set(ByVal Value As String)
            _sFilePath = Value
        End Set
    End Property

    Property File() As String
        Get
            Return _sFile
        End Get
        Set(ByVal Value As String)
            _sFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the Relations instance created in Initialize, which maps reports to their relation
    ''' collections and dimension managers.
    ''' </summary>
    ReadOnly Property Relations() As Relations
        Get
            Return _relations
        End Get
    End Property

    ''' <summary>
    ''' One-shot tick: the timer disables itself first, so each start yields exactly one positioning
    ''' of the drag panel. The cursor sits 10 pixels in from the panel's left edge and at its
    ''' vertical middle. With client Y 200 and panel height 31, Top = CInt(200 - 15.5) = CInt(184.5)
    ''' = 184, since CInt rounds halves to even.
    ''' </summary>
    Private Sub tmrDragPanel_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            'remove timer
            Me.tmrDragPanel.Enabled = False

            'waar zijn we bezig aan het slepen
            Dim mousePoint As Point = Control.MousePosition

            _dragPanel.Refresh()
            _dragPanel.BringToFront()
            _dragPanel.Left = Me.PointToClient(mousePoint).X - 10
            _dragPanel.Top = CInt(Me.PointToClient(mousePoint).Y - (_dragPanel.Height / 2))
            _dragPanel.Visible = True
            ' Capture routes mouse input to the drag panel while it follows the cursor. It is
            ' taken once the panel is shown: Mono's X11 backend can't grab a hidden window. This
            ' form gives back the capture its drag handler took, as Windows does when another
            ' control takes it.
            Me.Capture = False
            _dragPanel.Capture = True

        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the dropped dimension to the selected report's data on the column or row axis. UserMDX
    ''' is switched off first, and both dirty flags are set even when the axis is neither. Then the
    ''' matching dimension in that report's relation collection is refreshed, if the report has one
    ''' and it holds that dimension and hierarchy.
    ''' </summary>
    Private Sub _layoutManager_DimensionAdded(ByVal sender As Object, ByVal e As LayoutManagerEventArgs) Handles _layoutManager.DimensionAdded
        Try
            'add a new DimensionContainer to the OLAPDataObject (similar to what happened in frmAddDimension, but then on olapdata

            Dim repOlapData As Data.OLAPData = reportContainer.SelectedReport.OlapDataContainer.Content.selectedItem.OLAPData

            repOlapData.UserMDX = False
            If e.Axis = OLAPConstants.Axis.Column Then
                repOlapData.DimensionList.Add(e.Dimension, e.Hierarchy, DimensionContainer.DimensionType.Col)
            ElseIf e.Axis = OLAPConstants.Axis.Row Then
                repOlapData.DimensionList.Add(e.Dimension, e.Hierarchy, DimensionContainer.DimensionType.Row)
            End If
            reportContainer.SelectedReport.OlapDataContainer.Content.olapdata.Dirtyflag = True


            _bIsDirty = True

            Dim list As RelationCollection
            list = _relations.FindRelationCollection(reportContainer.SelectedReport)
            Dim dimension As DimensionMemberContainer
            If list IsNot Nothing Then
                dimension = list.DimensionManager.GetDimension(e.Dimension, e.Hierarchy)

                If dimension IsNot Nothing Then
                    dimension.Refresh()
                End If
            End If

        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the dimension manager linked to a report through _relations. A failure is rethrown
    ''' with its message only; the original exception is not kept as inner exception.
    ''' </summary>
    Function GetDimensionManager(ByVal rpt As Brinolin.GUI.OLAPControls.Report) As Object
        Try
            Dim obj As Brinolin.GUI.OLAPControls.DimensionManager = _relations.FindDimensionManager(rpt)
            Return obj
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Starts from the dimension manager's groups and adds a new group for every row or column
    ''' dimension in the current OLAP data that the manager doesn't show. The combined list is then
    ''' sorted by DimensionGroup's own comparison. Dimensions of any other type are never added.
    ''' </summary>
    Friend Function GetDimensionGroupsIncludingLayoutManager() As ArrayList
        Try
            Dim objolapData As Brinolin.OLAP.Data.OLAPData
            Dim objDimensionContainer As Brinolin.OLAP.Data.DimensionContainer
            Dim objDimensionGroup As Brinolin.GUI.OLAPControls.DimensionGroup
            Dim list As ArrayList = _DimensionManager.GetDimensionGroups


            objolapData = GetOlapData()
            For Each objDimensionContainer In objolapData.DimensionList
                If (objDimensionContainer.DimType = Brinolin.OLAP.Data.DimensionContainer.DimensionType.Row) Or _
                       (objDimensionContainer.DimType = Brinolin.OLAP.Data.DimensionContainer.DimensionType.Col) Then
                    If _DimensionManager.IsDimensionVisible(objDimensionContainer.Dimension, objDimensionContainer.Hierarchy) = False Then
                        objDimensionGroup = New Brinolin.GUI.OLAPControls.DimensionGroup(objDimensionContainer.Dimension, objDimensionContainer.Hierarchy)
                        list.Add(objDimensionGroup)
                    End If
                End If
            Next

            list.Sort()

            Return list

        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Moves a dimension between positions and axes in the selected report's data. Every axis other
    ''' than Column maps to Row here, unlike the add handler, which ignores other axes. The
    ''' dimension manager's OLAPData-changed handling is switched off for the move. The inner Catch
    ''' reports errors, so the outer Finally always switches it back on, even after a failure.
    ''' </summary>
    Private Sub _layoutManager_dragPanelMoved(ByVal sender As Object, ByVal e As LayoutManagerEventArgs) Handles _layoutManager.DimensionMoved
        Try
            'change the ordinalposition of the DimensionContainer
            Dim typeFrom As DimensionContainer.DimensionType
            Dim typeTo As DimensionContainer.DimensionType
            Try
                _DimensionManager.ExecOLAPDataChangedImpl = False

                If e.AxisFrom = OLAPConstants.Axis.Column Then
                    typeFrom = DimensionContainer.DimensionType.Col
                Else
                    typeFrom = DimensionContainer.DimensionType.Row
                End If
                If e.AxisTo = OLAPConstants.Axis.Column Then
                    typeTo = DimensionContainer.DimensionType.Col
                Else
                    typeTo = DimensionContainer.DimensionType.Row
                End If

                reportContainer.SelectedReport.OlapDataContainer.Content.selectedItem.OLAPData.UserMDX = False


                reportContainer.SelectedReport.OlapDataContainer.Content.selectedItem.OLAPData.DimensionList.Move(e.IndexFrom, e.IndexTo, typeFrom, typeTo)

                reportContainer.SelectedReport.OlapDataContainer.Content.olapdata.Dirtyflag = True
                _bIsDirty = True
            Catch ex As Exception
                HandleException(ex)
            End Try
        Finally
            _DimensionManager.ExecOLAPDataChangedImpl = True
        End Try
    End Sub

End Class
