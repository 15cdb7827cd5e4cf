' Main window of the OLAP client. It is an MDI container that builds its own toolbar and menu,
' opens a project, and turns the project form's panes, toolbar and status bar on or off, saving
' the toolbar and status bar choices to AppSettings. Clipboard and undo/redo actions always act on
' the project's selected report. Undo and Redo take an OLAPData snapshot from that report.
' HandleUndoRedo then pushes the snapshot into the grid, the layout manager, the named sets, the
' relations and the dimension manager, and fetches the data again.
Imports System.Drawing.Printing
Imports System.Runtime.Remoting
Imports Brinolin.OLAP.Data
Imports System.Data.OleDb
Imports Brinolin.OLAP.Constants
Imports System.Environment
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.XML.Helper
Imports Brinolin.General.Attributes
Imports Brinolin.OLAP.Helper
Imports Brinolin.OLAP.Controls
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.Helper
Imports System.Web.HttpUtility
Imports C1.Win.C1FlexGrid
Imports C1.C1Excel
Imports ADODB
Imports ADOMD
Imports C1.Win.C1PrintPreview
Imports Brinolin.OLAP.Office
Imports VB = Microsoft.VisualBasic

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents tmrPerf As System.Windows.Forms.Timer
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents InformationPanel As Brinolin.GUI.OLAPControls.InformationPanel

    ''' <summary>
    ''' The order matters. The designer controls come first because Init uses mnuMain and stBar. The
    ''' browser menu caption is copied from the project form's cube browser only after NewProject
    ''' has run.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        InitializeIsolatedStorage()
        Text = "Claudia 2005"

        Init()

        NewProject()
        _mnuItemBrowser.Text = _frmProject.vwCubeBrowser.Text
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents stBar As System.Windows.Forms.StatusBar
    Friend WithEvents prgBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblSaving As System.Windows.Forms.Label
    Friend WithEvents picRetrievingData As System.Windows.Forms.PictureBox
    Friend WithEvents _frmProject As frmProject
    Friend WithEvents _tbMain As GUI.Controls.CustomToolBar
    Private _bFullScreen As Boolean
#End Region

    Friend _mnuItemAddSelectionToReport As OLAPMenuitem
    Friend _mnuItemBrowser As OLAPMenuitem

    Friend _bLearningMode As Boolean
    Private frmUndoredo As frmUndoRedo
    Private _bAutoexecute As Boolean
    Friend _mnuSpreadsheet As System.Windows.Forms.MenuItem
    Friend _mnuChart As System.Windows.Forms.MenuItem
    Friend _mnuTreemap As System.Windows.Forms.MenuItem
    Friend _mnuReportDesigner As System.Windows.Forms.MenuItem
    Friend _mnuGauge As System.Windows.Forms.MenuItem
    Friend WithEvents _frmList As frmList
    Friend _mnuRecentProjects As OLAPMenuitem
    Private _frmExcel As frmExcel
    Friend _mnuPerspectiveChart As System.Windows.Forms.MenuItem
    Friend frmMenu As System.Windows.Forms.Form

    ''' <summary>
    ''' The prompt appears only while AppSettings.HasBeenStarted is False. The flag is set to True
    ''' whatever the answer, so the user is asked once. If showing the box or the movie throws, the
    ''' Catch skips setting the flag, and the question comes back on the next start.
    ''' </summary>
    Private Sub StartEducationMovie()
        Try
            If Not AppSettings.HasBeenStarted Then
                Dim result As Windows.Forms.DialogResult
                result = MessageBox.Show("This is the first time you are using this software." & vbCrLf & vbCrLf & "Do you want to watch an education movie to learn more about Claudia Win 2005?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = Windows.Forms.DialogResult.Yes Then
                    EducationMovie()
                End If
            End If
            AppSettings.HasBeenStarted = True
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.stBar = New System.Windows.Forms.StatusBar
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.prgBar = New System.Windows.Forms.ProgressBar
        Me.lblSaving = New System.Windows.Forms.Label
        Me.picRetrievingData = New System.Windows.Forms.PictureBox
        Me.InformationPanel = New Brinolin.GUI.OLAPControls.InformationPanel
        Me.lblTime = New System.Windows.Forms.Label
        Me.tmrPerf = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'stBar
        '
        Me.stBar.Location = New System.Drawing.Point(0, 271)
        Me.stBar.Name = "stBar"
        Me.stBar.Size = New System.Drawing.Size(480, 22)
        Me.stBar.TabIndex = 1
        '
        'imgList
        '
        Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'prgBar
        '
        Me.prgBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.prgBar.Location = New System.Drawing.Point(4, 276)
        Me.prgBar.Name = "prgBar"
        Me.prgBar.Size = New System.Drawing.Size(158, 14)
        Me.prgBar.Step = 1
        Me.prgBar.TabIndex = 3
        Me.prgBar.Visible = False
        '
        'lblSaving
        '
        Me.lblSaving.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaving.Location = New System.Drawing.Point(168, 276)
        Me.lblSaving.Name = "lblSaving"
        Me.lblSaving.Size = New System.Drawing.Size(136, 16)
        Me.lblSaving.TabIndex = 4
        Me.lblSaving.Text = "Saving..."
        Me.lblSaving.Visible = False
        '
        'picRetrievingData
        '
        Me.picRetrievingData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picRetrievingData.Image = CType(resources.GetObject("picRetrievingData.Image"), System.Drawing.Image)
        Me.picRetrievingData.Location = New System.Drawing.Point(445, 274)
        Me.picRetrievingData.Name = "picRetrievingData"
        Me.picRetrievingData.Size = New System.Drawing.Size(16, 16)
        Me.picRetrievingData.TabIndex = 6
        Me.picRetrievingData.TabStop = False
        Me.picRetrievingData.Visible = False
        '
        'InformationPanel
        '
        Me.InformationPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.InformationPanel.BackColor = System.Drawing.SystemColors.Control
        Me.InformationPanel.Location = New System.Drawing.Point(4, 272)
        Me.InformationPanel.Name = "InformationPanel"
        Me.InformationPanel.Size = New System.Drawing.Size(600, 20)
        Me.InformationPanel.TabIndex = 7
        Me.InformationPanel.Visible = False
        '
        'lblTime
        '
        Me.lblTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTime.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblTime.Location = New System.Drawing.Point(248, 276)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(184, 16)
        Me.lblTime.TabIndex = 9
        Me.lblTime.Text = "Data retrieved in 2.6 s"
        Me.lblTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTime.Visible = False
        '
        'tmrPerf
        '
        Me.tmrPerf.Interval = 3000
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(480, 293)
        Me.Controls.Add(Me.picRetrievingData)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.InformationPanel)
        Me.Controls.Add(Me.lblSaving)
        Me.Controls.Add(Me.prgBar)
        Me.Controls.Add(Me.stBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Menu = Me.mnuMain
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Private Sub SetReportInfo(ByVal server As String, ByVal database As String, ByVal cube As String)
        Try
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the custom toolbar and adds it to the form before the menu exists. CreateToolbar then
    ''' reads mnuMain.MenuItems, so CreateMenu and SetMetadataForMenuitems must run first.
    ''' </summary>
    Private Sub Init()
        Try
            _bAutoexecute = True
            _bFullScreen = False
            _tbMain = New GUI.Controls.CustomToolBar(System.Drawing.SystemColors.Control, Color.Snow, Color.White)
            _tbMain.Highlight = True
            _tbMain.InnerColorHighlight = Color.LightSteelBlue
            _tbMain.OuterColorHighlight = Color.SteelBlue
            _tbMain.ShowText = False
            _tbMain.TextColor = Color.Black
            _tbMain.ShowHelpCombobox = False
            Me.Controls.Add(_tbMain)

            CreateMenu()
            SetMetadataForMenuitems(mnuMain.MenuItems)
            CreateToolbar(mnuMain.MenuItems)

            ' The height is set before ContainerArranger lays out the toolbar items.
            _tbMain.Height = 400
            ContainerArranger.ArrangeItems(_tbMain, GetType(CustomToolBarItem), True, True, True)
            ' The saved visibility is written straight to the controls rather than through the
            ' Toolbar and StatusBar properties, so startup does not write the settings back.
            _tbMain.Visible = AppSettings.ShowToolbar
            stBar.Visible = AppSettings.ShowStatusBar
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    Public Sub AboutClaudiaWin2005()
        Try
            Dim frm As New frmAbout
            frm.ShowDialog()
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads as False whenever no project is open or the explorer is off. The setter does not check
    ''' for an open project, so it needs _frmProject to exist. Showing the layout manager turns the
    ''' explorer on first.
    ''' </summary>
    Public Property LayoutManager() As Boolean
        Get
            Return IsProjectOpen() AndAlso Explorer AndAlso _frmProject.LayoutManagerVisible
        End Get
        Set(ByVal Value As Boolean)
            If Value AndAlso Not Explorer Then
                Explorer = True
            End If
            _frmProject.LayoutManagerVisible = Value
            SetSplitterVisibility()
        End Set
    End Property

    ''' <summary>
    ''' Hiding the database explorer forces the layout manager on. For example, setting False hides
    ''' pnlTop, then LayoutManager = True turns on Explorer if needed and shows the layout pane, so
    ''' this setter never leaves both panes hidden.
    ''' </summary>
    Public Property DatabaseExplorer() As Boolean
        Get
            Return IsProjectOpen() AndAlso Explorer AndAlso _frmProject.pnlTop.Visible
        End Get
        Set(ByVal Value As Boolean)
            If Value AndAlso Not Explorer Then
                Explorer = True
            End If
            _frmProject.pnlTop.Visible = Value
            If Not Value Then LayoutManager = True
            SetSplitterVisibility()
        End Set
    End Property

    ''' <summary>
    ''' Splitter3 is disabled when exactly one of the two panes shows (explorer only, or layout
    ''' manager only). It is enabled when both show or neither does.
    ''' </summary>
    Friend Sub SetSplitterVisibility()
        Try
            If Not _frmProject Is Nothing Then
                If DatabaseExplorer And Not LayoutManager Then
                    _frmProject.Splitter3.Enabled = False
                ElseIf Not DatabaseExplorer And LayoutManager Then
                    _frmProject.Splitter3.Enabled = False
                Else
                    _frmProject.Splitter3.Enabled = True
                End If
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the copy dialog only when the selected report is a spreadsheet; otherwise it does
    ''' nothing.
    ''' </summary>
    Public Sub CopyReport()
        Try
            If IsSelectedReportSpreadsheet() Then
                _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.ShowCopyDialog()
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike CopyReport, this does not check the report type. A missing report or grid surfaces as
    ''' an exception passed to HandleException.
    ''' </summary>
    Public Sub Copy()
        Try
            Dim g As OLAPGrid
            g = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content
            g.Copy()
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    Public Sub Paste()
        Try
            Dim g As OLAPGrid
            g = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content
            g.Paste()
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The grid's UpdateLinkedReports value is saved and held False while the snapshot is applied.
    ''' The Finally block restores it on every path, including the early Exit Sub when nothing can
    ''' be undone or Undo returns Nothing.
    ''' </summary>
    Public Sub Undo()
        Dim od As OLAPData
        Dim selectedReport As Report
        Dim _oldvalue As Boolean
        Try
            selectedReport = _frmProject.reportContainer.SelectedReport
            _oldvalue = selectedReport.OlapDataContainer.Content.UpdateLinkedReports
            If Not selectedReport.CanUndo Then Exit Sub
            selectedReport.OlapDataContainer.Content.UpdateLinkedReports = False

            od = selectedReport.Undo()
            If od Is Nothing Then Exit Sub
            HandleUndoRedo(od)
        Catch ex As Exception
            HandleException(ex)
        Finally
            selectedReport.OlapDataContainer.Content.UpdateLinkedReports = _oldvalue
        End Try
    End Sub

    ''' <summary>
    ''' Installs od as the selected grid's data, then rebuilds the layout manager and prunes named
    ''' sets against it. The relation collection's DimensionManager and _frmProject._od are pointed
    ''' at that same object before the filter refresh. AddToUndoRedoList is False during
    ''' RetrieveData, so the fetch is not recorded as a new undo step. The Finally block sets it
    ''' back to True.
    ''' </summary>
    Private Sub HandleUndoRedo(ByVal od As OLAPData)
        Dim relations As RelationCollection

        Dim selectedReport As Report
        Try
            selectedReport = _frmProject.reportContainer.SelectedReport
            selectedReport.OlapDataContainer.Content.olapdata = od

            DoLayoutManager(selectedReport.OlapDataContainer.Content.olapdata)
            SynchronizeNamedSets(selectedReport.OlapDataContainer.Content.olapdata)

            relations = _frmProject._relations.FindRelationCollection(selectedReport)
            relations.DimensionManager.OLAPData = selectedReport.OlapDataContainer.Content.olapdata
            _frmProject._od = selectedReport.OlapDataContainer.Content.olapdata
            frmFilter_Changed(Nothing, Nothing)
            selectedReport.AddToUndoRedoList = False
            RetrieveData()
            _frmProject._DimensionManager.SetDimensions()
        Catch ex As Exception
            HandleException(ex)
        Finally
            selectedReport.AddToUndoRedoList = True
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the selected report's layout manager from od: the column dimensions first, then
    ''' the row dimensions, each in list order.
    ''' </summary>
    Friend Sub DoLayoutManager(ByVal od As OLAPData)
        Dim lm As LayoutManager = _frmProject._layoutManager
        Dim dc As DimensionContainer
        Try
            ' Events stay off while dimensions are removed and re-added, and are switched on again
            ' even if a step throws. There is no Catch here, so errors reach the caller;
            ' HandleUndoRedo handles them.
            lm.SuppressEvents = True
            lm.RemoveDimensions()
            For i As Integer = 0 To od.DimensionList.CountDimensions(DimensionContainer.DimensionType.Col) - 1
                dc = od.DimensionList.GetDimension(i, DimensionContainer.DimensionType.Col)
                lm.AddDimension(OLAPConstants.Axis.Column, dc.Dimension, dc.Hierarchy)
            Next
            For i As Integer = 0 To od.DimensionList.CountDimensions(DimensionContainer.DimensionType.Row) - 1
                dc = od.DimensionList.GetDimension(i, DimensionContainer.DimensionType.Row)
                lm.AddDimension(OLAPConstants.Axis.Row, dc.Dimension, dc.Hierarchy)
            Next
        Finally
            lm.SuppressEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' A named set is dropped when the dimension manager knows its dimension and hierarchy but does
    ''' not hold a set with both the same MDX and the same name. For example, a set whose name
    ''' matches but whose MDX differs is removed. Sets whose dimension is not found are kept.
    ''' </summary>
    Friend Sub SynchronizeNamedSets(ByVal od As OLAPData)
        Dim ns As OLAP.Data.NamedSet
        Dim i As Int32
        Dim dim1 As String
        Dim hier As String
        Dim dimc As DimensionMemberContainer
        Try
            ' The loop runs from the last index down to 0, so Remove does not shift the positions
            ' of sets not yet visited.
            For i = od.NamedSetList.Count - 1 To 0 Step -1
                ns = od.NamedSetList.Item(i)
                dim1 = ns.Dimension
                hier = ns.Hierarchy
                dimc = _frmProject._DimensionManager.GetDimension(dim1, hier)

                If Not dimc Is Nothing Then
                    If Not (dimc.NamedSetList.ExistsNamedSetByMDX(ns.MDX) And dimc.NamedSetList.ExistsNamedSet(ns.Name)) Then
                        od.NamedSetList.Remove(ns.Name)
                    End If

                End If
            Next i
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors Undo. It uses CanRedo and Redo, with the same saving, disabling and restoring of
    ''' UpdateLinkedReports.
    ''' </summary>
    Public Sub Redo()
        Dim od As OLAPData
        Dim selectedReport As Report
        Dim _oldvalue As Boolean
        Try

            selectedReport = _frmProject.reportContainer.SelectedReport
            _oldvalue = selectedReport.OlapDataContainer.Content.UpdateLinkedReports
            If Not selectedReport.CanRedo Then Exit Sub
            selectedReport.OlapDataContainer.Content.UpdateLinkedReports = False

            od = selectedReport.Redo
            If od Is Nothing Then Exit Sub
            HandleUndoRedo(od)
        Catch ex As Exception
            HandleException(ex)
        Finally
            selectedReport.OlapDataContainer.Content.UpdateLinkedReports = _oldvalue
        End Try
    End Sub

    ''' <summary>
    ''' The setter saves the choice to AppSettings before applying it.
    ''' </summary>
    Public Property Toolbar() As Boolean
        Get
            Return _tbMain.Visible
        End Get
        Set(ByVal Value As Boolean)
            AppSettings.ShowToolbar = Value

            ToolbarImpl(Value)
        End Set
    End Property

    ''' <summary>
    ''' The Object parameter is converted to Boolean by the assignment. Items are refreshed only
    ''' when the toolbar is being shown.
    ''' </summary>
    Private Sub ToolbarImpl(ByVal value As Object)
        _tbMain.Visible = value
        If value Then _tbMain.RefreshItems()
    End Sub

    Public Property StatusBar() As Boolean
        Get
            Return stBar.Visible
        End Get
        Set(ByVal Value As Boolean)
            AppSettings.ShowStatusBar = Value

            StatusBarImpl(Value)
        End Set
    End Property

    ''' <summary>
    ''' The progress bar is always hidden. InformationPanel shows only when the status bar is on, a
    ''' project is open and a report is selected; every other case hides it.
    ''' </summary>
    Private Sub StatusBarImpl(ByVal value As Boolean)
        Try
            prgBar.Visible = False
            stBar.Visible = value
            If value Then
                If IsProjectOpen() Then
                    If _frmProject.reportContainer.SelectedReport Is Nothing Then
                        InformationPanel.Visible = False
                    Else
                        InformationPanel.Visible = True
                    End If
                Else
                    InformationPanel.Visible = False
                End If
            Else
                InformationPanel.Visible = False
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when all of these hold: the selected report is an OLAP data consumer,
    ''' _intelliChart exists, the IntelliChart option is on, and the chart has fetched its data. If
    ''' a check throws, HandleException runs and the function ends with its default value, False.
    ''' </summary>
    Public Function IsDataRetrievedInIntelliChart() As Boolean
        Try
            Dim flag As Boolean
            flag = IsSelectedReportOlapDataConsumer()
            If flag Then
                If Not _frmProject._intelliChart Is Nothing Then
                    If IntelliChart Then
                        If _frmProject._intelliChart.DataFetched Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Function

End Class
