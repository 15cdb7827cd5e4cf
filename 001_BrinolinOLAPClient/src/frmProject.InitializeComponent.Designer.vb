#Region "Imports"
Imports System.Web
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Drawing.Printing


Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.General.Attributes
Imports Brinolin.OLAP.Controls
Imports Brinolin.OLAP.Office
Imports Brinolin.OLAP.Helper
Imports Brinolin.GUI.Helper
Imports Brinolin.OLAP.Constants.OLAPCowConstants
Imports Brinolin.GUI.Controls
Imports C1.Win.C1FlexGrid
Imports VbPowerPack
Imports Brinolin.OLAP.Constants.StringConstants
Imports Brinolin.OLAP.SearchEngine
Imports Brinolin.OLAP.Data.Memory
#End Region

Partial Public Class frmProject
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmProject))
        Me.pnlLeftViewer = New System.Windows.Forms.Panel
        Me.vwCubeBrowser = New ViewerPanel
        Me.vwLayoutManager = New ViewerPanel
        Me.vwOLAPBrowser = New ViewerPanel
        Me.pnlBrowser = New System.Windows.Forms.Panel
        Me.pnlReport = New System.Windows.Forms.Panel
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlSearchPanel = New System.Windows.Forms.Panel
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlRightViewer = New System.Windows.Forms.Panel
        Me.vwFilterSlider = New ViewerPanel
        Me.pnlOLAP = New System.Windows.Forms.Panel
        Me.pnlReports = New System.Windows.Forms.Panel
        Me.ClaudiaWinHelper = New Brinolin.GUI.OLAPControls.ClaudiaWinHelper
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.pnlIntelliChart = New System.Windows.Forms.Panel
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.pnlDimensions = New System.Windows.Forms.Panel
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlHelper = New System.Windows.Forms.Panel
        Me.TaskPane = New VbPowerPack.TaskPane
        Me.tfFilter = New VbPowerPack.TaskFrame
        Me.tfFunctions = New VbPowerPack.TaskFrame
        Me.tfMemberNames = New VbPowerPack.TaskFrame
        Me.tfMathEvaluator = New VbPowerPack.TaskFrame
        Me.pnlToolbar = New System.Windows.Forms.Panel
        Me.cmbZoom = New System.Windows.Forms.ComboBox
        Me.pnlSheets = New System.Windows.Forms.Panel
        Me.tabSheets = New Brinolin.GUI.OLAPControls.TabContainer
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.tmrAutoSave = New System.Windows.Forms.Timer(Me.components)
        Me.tmrDmCache = New System.Windows.Forms.Timer(Me.components)
        Me.tmrDimensionManagerRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.tfProperties = New VbPowerPack.TaskFrame
        Me.pnlLeftViewer.SuspendLayout()
        Me.pnlBrowser.SuspendLayout()
        Me.pnlRightViewer.SuspendLayout()
        Me.pnlOLAP.SuspendLayout()
        Me.pnlReports.SuspendLayout()
        Me.pnlHelper.SuspendLayout()
        Me.TaskPane.SuspendLayout()
        Me.pnlToolbar.SuspendLayout()
        Me.pnlSheets.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlLeftViewer
        '
        Me.pnlLeftViewer.Controls.Add(Me.vwCubeBrowser)
        Me.pnlLeftViewer.Controls.Add(Me.vwLayoutManager)
        Me.pnlLeftViewer.Controls.Add(Me.vwOLAPBrowser)
        Me.pnlLeftViewer.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeftViewer.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeftViewer.Name = "pnlLeftViewer"
        Me.pnlLeftViewer.Size = New System.Drawing.Size(28, 645)
        Me.pnlLeftViewer.TabIndex = 0
        '
        'vwCubeBrowser
        '
        Me.vwCubeBrowser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.vwCubeBrowser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.vwCubeBrowser.Image = CType(resources.GetObject("vwCubeBrowser.Image"), System.Drawing.Image)
        Me.vwCubeBrowser.Location = New System.Drawing.Point(2, 368)
        Me.vwCubeBrowser.Name = "vwCubeBrowser"
        Me.vwCubeBrowser.Size = New System.Drawing.Size(24, 136)
        Me.vwCubeBrowser.TabIndex = 2
        Me.vwCubeBrowser.Text = "Database Explorer"
        '
        'vwLayoutManager
        '
        Me.vwLayoutManager.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.vwLayoutManager.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.vwLayoutManager.Image = CType(resources.GetObject("vwLayoutManager.Image"), System.Drawing.Image)
        Me.vwLayoutManager.Location = New System.Drawing.Point(2, 506)
        Me.vwLayoutManager.Name = "vwLayoutManager"
        Me.vwLayoutManager.Size = New System.Drawing.Size(24, 136)
        Me.vwLayoutManager.TabIndex = 1
        Me.vwLayoutManager.Text = "Layout Manager"
        '
        'vwOLAPBrowser
        '
        Me.vwOLAPBrowser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.vwOLAPBrowser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.vwOLAPBrowser.Image = CType(resources.GetObject("vwOLAPBrowser.Image"), System.Drawing.Image)
        Me.vwOLAPBrowser.Location = New System.Drawing.Point(2, 2)
        Me.vwOLAPBrowser.Name = "vwOLAPBrowser"
        Me.vwOLAPBrowser.Size = New System.Drawing.Size(24, 136)
        Me.vwOLAPBrowser.TabIndex = 0
        Me.vwOLAPBrowser.Text = "Explorer"
        '
        'pnlBrowser
        '
        Me.pnlBrowser.Controls.Add(Me.pnlReport)
        Me.pnlBrowser.Controls.Add(Me.Splitter3)
        Me.pnlBrowser.Controls.Add(Me.pnlTop)
        Me.pnlBrowser.Controls.Add(Me.pnlSearchPanel)
        Me.pnlBrowser.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBrowser.Location = New System.Drawing.Point(28, 0)
        Me.pnlBrowser.Name = "pnlBrowser"
        Me.pnlBrowser.Size = New System.Drawing.Size(348, 645)
        Me.pnlBrowser.TabIndex = 1
        '
        'pnlReport
        '
        Me.pnlReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReport.Location = New System.Drawing.Point(0, 451)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(348, 194)
        Me.pnlReport.TabIndex = 15
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Location = New System.Drawing.Point(0, 448)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(348, 3)
        Me.Splitter3.TabIndex = 14
        Me.Splitter3.TabStop = False
        '
        'pnlTop
        '
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.DockPadding.All = 4
        Me.pnlTop.Location = New System.Drawing.Point(0, 88)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(348, 360)
        Me.pnlTop.TabIndex = 13
        '
        'pnlSearchPanel
        '
        Me.pnlSearchPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSearchPanel.Location = New System.Drawing.Point(0, 0)
        Me.pnlSearchPanel.Name = "pnlSearchPanel"
        Me.pnlSearchPanel.Size = New System.Drawing.Size(348, 88)
        Me.pnlSearchPanel.TabIndex = 2
        '
        'imgList
        '
        Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'pnlRightViewer
        '
        Me.pnlRightViewer.Controls.Add(Me.vwFilterSlider)
        Me.pnlRightViewer.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRightViewer.Location = New System.Drawing.Point(700, 0)
        Me.pnlRightViewer.Name = "pnlRightViewer"
        Me.pnlRightViewer.Size = New System.Drawing.Size(28, 645)
        Me.pnlRightViewer.TabIndex = 2
        '
        'vwFilterSlider
        '
        Me.vwFilterSlider.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.vwFilterSlider.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.vwFilterSlider.Image = CType(resources.GetObject("vwFilterSlider.Image"), System.Drawing.Image)
        Me.vwFilterSlider.Location = New System.Drawing.Point(2, 2)
        Me.vwFilterSlider.Name = "vwFilterSlider"
        Me.vwFilterSlider.Size = New System.Drawing.Size(24, 136)
        Me.vwFilterSlider.TabIndex = 0
        Me.vwFilterSlider.Text = "Tools"
        '
        'pnlOLAP
        '
        Me.pnlOLAP.Controls.Add(Me.pnlReports)
        Me.pnlOLAP.Controls.Add(Me.Splitter4)
        Me.pnlOLAP.Controls.Add(Me.pnlIntelliChart)
        Me.pnlOLAP.Controls.Add(Me.Splitter5)
        Me.pnlOLAP.Controls.Add(Me.pnlDimensions)
        Me.pnlOLAP.Controls.Add(Me.Splitter2)
        Me.pnlOLAP.Controls.Add(Me.pnlHelper)
        Me.pnlOLAP.Controls.Add(Me.pnlSheets)
        Me.pnlOLAP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOLAP.Location = New System.Drawing.Point(376, 0)
        Me.pnlOLAP.Name = "pnlOLAP"
        Me.pnlOLAP.Size = New System.Drawing.Size(324, 645)
        Me.pnlOLAP.TabIndex = 3
        '
        'pnlReports
        '
        Me.pnlReports.Controls.Add(Me.ClaudiaWinHelper)
        Me.pnlReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReports.Location = New System.Drawing.Point(0, 251)
        Me.pnlReports.Name = "pnlReports"
        Me.pnlReports.Size = New System.Drawing.Size(41, 183)
        Me.pnlReports.TabIndex = 19
        '
        'ClaudiaWinHelper
        '
        Me.ClaudiaWinHelper.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClaudiaWinHelper.DockPadding.All = 4
        Me.ClaudiaWinHelper.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClaudiaWinHelper.Location = New System.Drawing.Point(0, 0)
        Me.ClaudiaWinHelper.Name = "ClaudiaWinHelper"
        Me.ClaudiaWinHelper.Size = New System.Drawing.Size(41, 183)
        Me.ClaudiaWinHelper.TabIndex = 1
        '
        'Splitter4
        '
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(0, 434)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(41, 3)
        Me.Splitter4.TabIndex = 17
        Me.Splitter4.TabStop = False
        '
        'pnlIntelliChart
        '
        Me.pnlIntelliChart.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlIntelliChart.Location = New System.Drawing.Point(0, 437)
        Me.pnlIntelliChart.Name = "pnlIntelliChart"
        Me.pnlIntelliChart.Size = New System.Drawing.Size(41, 184)
        Me.pnlIntelliChart.TabIndex = 16
        Me.pnlIntelliChart.Visible = False
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter5.Location = New System.Drawing.Point(0, 248)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(41, 3)
        Me.Splitter5.TabIndex = 11
        Me.Splitter5.TabStop = False
        '
        'pnlDimensions
        '
        Me.pnlDimensions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDimensions.DockPadding.All = 2
        Me.pnlDimensions.Location = New System.Drawing.Point(0, 0)
        Me.pnlDimensions.Name = "pnlDimensions"
        Me.pnlDimensions.Size = New System.Drawing.Size(41, 248)
        Me.pnlDimensions.TabIndex = 10
        Me.pnlDimensions.Visible = False
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter2.Location = New System.Drawing.Point(41, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(3, 621)
        Me.Splitter2.TabIndex = 8
        Me.Splitter2.TabStop = False
        '
        'pnlHelper
        '
        Me.pnlHelper.Controls.Add(Me.TaskPane)
        Me.pnlHelper.Controls.Add(Me.pnlToolbar)
        Me.pnlHelper.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlHelper.DockPadding.All = 4
        Me.pnlHelper.Location = New System.Drawing.Point(44, 0)
        Me.pnlHelper.Name = "pnlHelper"
        Me.pnlHelper.Size = New System.Drawing.Size(280, 621)
        Me.pnlHelper.TabIndex = 3
        Me.pnlHelper.Visible = False
        '
        'TaskPane
        '
        Me.TaskPane.AutoScroll = True
        Me.TaskPane.AutoScrollMinSize = New System.Drawing.Size(0, 1628)
        Me.TaskPane.BackColor = System.Drawing.Color.SteelBlue
        Me.TaskPane.Controls.Add(Me.tfFilter)
        Me.TaskPane.Controls.Add(Me.tfFunctions)
        Me.TaskPane.Controls.Add(Me.tfMemberNames)
        Me.TaskPane.Controls.Add(Me.tfMathEvaluator)
        Me.TaskPane.Controls.Add(Me.tfProperties)
        Me.TaskPane.CornerStyle = VbPowerPack.TaskFrameCornerStyle.MaxRound
        Me.TaskPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskPane.Location = New System.Drawing.Point(4, 4)
        Me.TaskPane.Name = "TaskPane"
        Me.TaskPane.Size = New System.Drawing.Size(272, 573)
        Me.TaskPane.TabIndex = 2
        '
        'tfFilter
        '
        Me.tfFilter.AllowDrop = True
        Me.tfFilter.BackColor = System.Drawing.Color.LightGray
        Me.tfFilter.CaptionBlend = New VbPowerPack.BlendFill(VbPowerPack.BlendStyle.Vertical, System.Drawing.Color.White, System.Drawing.Color.DarkGray)
        Me.tfFilter.CaptionHighlightColor = System.Drawing.Color.Black
        Me.tfFilter.Location = New System.Drawing.Point(12, -1022)
        Me.tfFilter.Name = "tfFilter"
        Me.tfFilter.Size = New System.Drawing.Size(231, 401)
        Me.tfFilter.TabIndex = 1
        Me.tfFilter.Text = "Filter"
        '
        'tfFunctions
        '
        Me.tfFunctions.AllowDrop = True
        Me.tfFunctions.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.tfFunctions.CaptionBlend = New VbPowerPack.BlendFill(VbPowerPack.BlendStyle.Vertical, System.Drawing.SystemColors.Window, System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer)))
        Me.tfFunctions.CaptionHighlightColor = System.Drawing.SystemColors.ActiveCaption
        Me.tfFunctions.Location = New System.Drawing.Point(12, -588)
        Me.tfFunctions.Name = "tfFunctions"
        Me.tfFunctions.Size = New System.Drawing.Size(231, 250)
        Me.tfFunctions.TabIndex = 3
        Me.tfFunctions.Text = "Functions"
        '
        'tfMemberNames
        '
        Me.tfMemberNames.AllowDrop = True
        Me.tfMemberNames.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.tfMemberNames.CaptionBlend = New VbPowerPack.BlendFill(VbPowerPack.BlendStyle.Vertical, System.Drawing.SystemColors.Window, System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer)))
        Me.tfMemberNames.CaptionHighlightColor = System.Drawing.SystemColors.ActiveCaption
        Me.tfMemberNames.Location = New System.Drawing.Point(12, -305)
        Me.tfMemberNames.Name = "tfMemberNames"
        Me.tfMemberNames.Size = New System.Drawing.Size(231, 250)
        Me.tfMemberNames.TabIndex = 5
        Me.tfMemberNames.Text = "Member Names"
        '
        'tfMathEvaluator
        '
        Me.tfMathEvaluator.AllowDrop = True
        Me.tfMathEvaluator.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.tfMathEvaluator.CaptionBlend = New VbPowerPack.BlendFill(VbPowerPack.BlendStyle.Vertical, System.Drawing.SystemColors.Window, System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer)))
        Me.tfMathEvaluator.CaptionHighlightColor = System.Drawing.SystemColors.ActiveCaption
        Me.tfMathEvaluator.Location = New System.Drawing.Point(12, -22)
        Me.tfMathEvaluator.Name = "tfMathEvaluator"
        Me.tfMathEvaluator.Size = New System.Drawing.Size(231, 200)
        Me.tfMathEvaluator.TabIndex = 7
        Me.tfMathEvaluator.Text = "Math Evaluator"
        '
        'pnlToolbar
        '
        Me.pnlToolbar.Controls.Add(Me.cmbZoom)
        Me.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlToolbar.Location = New System.Drawing.Point(4, 577)
        Me.pnlToolbar.Name = "pnlToolbar"
        Me.pnlToolbar.Size = New System.Drawing.Size(272, 40)
        Me.pnlToolbar.TabIndex = 1
        Me.pnlToolbar.Visible = False
        '
        'cmbZoom
        '
        Me.cmbZoom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbZoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZoom.Items.AddRange(New Object() {"100%", "90%", "80%", "70%", "60%", "50%", "40%", "30%", "20%", "10%"})
        Me.cmbZoom.Location = New System.Drawing.Point(8, 8)
        Me.cmbZoom.Name = "cmbZoom"
        Me.cmbZoom.Size = New System.Drawing.Size(256, 21)
        Me.cmbZoom.TabIndex = 0
        '
        'pnlSheets
        '
        Me.pnlSheets.Controls.Add(Me.tabSheets)
        Me.pnlSheets.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSheets.Location = New System.Drawing.Point(0, 621)
        Me.pnlSheets.Name = "pnlSheets"
        Me.pnlSheets.Size = New System.Drawing.Size(324, 24)
        Me.pnlSheets.TabIndex = 1
        '
        'tabSheets
        '
        Me.tabSheets.AllowContextMenu = False
        Me.tabSheets.AllowDragging = False
        Me.tabSheets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabSheets.AutoScroll = True
        Me.tabSheets.IsEditable = False
        Me.tabSheets.Location = New System.Drawing.Point(4, 0)
        Me.tabSheets.Name = "tabSheets"
        Me.tabSheets.Size = New System.Drawing.Size(324, 24)
        Me.tabSheets.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(376, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 645)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        'tmrDmCache
        '
        Me.tmrDmCache.Interval = 20000
        '
        'tmrDimensionManagerRefresh
        '
        Me.tmrDimensionManagerRefresh.Interval = 200
        '
        'tfProperties
        '
        Me.tfProperties.AllowDrop = True
        Me.tfProperties.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.tfProperties.CaptionBlend = New VbPowerPack.BlendFill(VbPowerPack.BlendStyle.Vertical, System.Drawing.SystemColors.Window, System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer)))
        Me.tfProperties.CaptionHighlightColor = System.Drawing.SystemColors.ActiveCaption
        Me.tfProperties.Location = New System.Drawing.Point(12, 211)
        Me.tfProperties.Name = "tfProperties"
        Me.tfProperties.Size = New System.Drawing.Size(231, 350)
        Me.tfProperties.TabIndex = 9
        Me.tfProperties.Text = "Properties"
        Me.tfProperties.Visible = False
        '
        'frmProject
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(728, 645)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlOLAP)
        Me.Controls.Add(Me.pnlRightViewer)
        Me.Controls.Add(Me.pnlBrowser)
        Me.Controls.Add(Me.pnlLeftViewer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmProject"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "New Project"
        ' Fills the MDI area without being maximized: Mono shows a copy of the main menu while an MDI child
        ' is maximized, and the copy follows neither the items' drawing nor their enabled state.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeftViewer.ResumeLayout(False)
        Me.pnlBrowser.ResumeLayout(False)
        Me.pnlRightViewer.ResumeLayout(False)
        Me.pnlOLAP.ResumeLayout(False)
        Me.pnlReports.ResumeLayout(False)
        Me.pnlHelper.ResumeLayout(False)
        Me.TaskPane.ResumeLayout(False)
        Me.pnlToolbar.ResumeLayout(False)
        Me.pnlSheets.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
