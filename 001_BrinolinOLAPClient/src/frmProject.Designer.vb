Imports Brinolin.Gui.Helper
Imports Brinolin.Gui.Helper.Taskpane
Imports System.Windows.Forms.Control

Partial Public Class frmProject
    Inherits System.Windows.Forms.Form

    Private _bIsDirty As Boolean
    Private _bHasBeenSaved As Boolean
    Private _sFilePath As String
    Private _sFile As String
    Friend _relations As Relations
    Friend _relationCached As Relations
    Friend _bDimensionsVisible As Boolean
    Friend _bLayoutManagerVisible As Boolean
    Friend _bDimensionsEnabled As Boolean
    Friend _bLayoutManagerEnabled As Boolean
    Private _bUserClickedRemove As Boolean
    Friend _dragPanel As DragPanel
    Private _bFilterExpanded As Boolean

    Friend _bToolsVisible As Boolean
    Friend _bLockIntelliChart As Boolean

    Friend userformReleased As UserForm
    Friend _bIntelliChartVisible As Boolean
    Friend _presentationImage As ArrayList
    Private _relCacheCurrent As RelationCollection

    Friend WithEvents pnlLeftViewer As System.Windows.Forms.Panel
    Private _propGrid As PropertyListGrid
    ''' <remarks>Keeping track of what is cached in the DM.</remarks>
    Private _sServerCache As String
    Private _sDBCache As String
    Private _sCubeCache As String
    Private _bDimensionManagerAsyncCompleted As Boolean
    Friend WithEvents usrfrmIntelliChart As UserForm
    Friend WithEvents usrfrmSearchPanel As UserForm
    Friend WithEvents usrfrmReportContainer As UserForm
    Friend WithEvents _olapPrintingDocument As Brinolin.Gui.OLAPControls.OLAPPrintingDocument
    Friend WithEvents vwCubeBrowser As ViewerPanel
    Friend WithEvents MyMemberNameTree As Brinolin.Gui.OLAPControls.MemberNameTree
    Friend WithEvents usrfrmDatabaseExplorer As UserForm
    Friend WithEvents pnlBrowser As System.Windows.Forms.Panel
    Friend WithEvents usrfrmLayoutManager As UserForm
    Friend WithEvents usrfrmDimensionManager As UserForm
    Friend WithEvents olapdataConsumer As Brinolin.OLAP.Helper.IOLAPDataConsumer
    Friend WithEvents _od As Brinolin.OLAP.Data.OLAPData
    Friend WithEvents vwLayoutManager As ViewerPanel
    Friend WithEvents tfProperties As VbPowerPack.TaskFrame
    Friend WithEvents vwOLAPBrowser As ViewerPanel
    Friend WithEvents tmrDimensionManagerRefresh As System.Windows.Forms.Timer
    Friend WithEvents vwFilterSlider As ViewerPanel
    Friend WithEvents tabSheets As Brinolin.Gui.OLAPControls.TabContainer
    Friend WithEvents olapFilterSlider As Brinolin.Gui.OLAPControls.OLAPFilterSlider
    Friend WithEvents _tabPage As Brinolin.Gui.OLAPControls.Tabpage
    Friend WithEvents tfMathEvaluator As VbPowerPack.TaskFrame
    Friend WithEvents olapBrowser As Brinolin.Gui.OLAPControls.OLAPBrowser
    Friend WithEvents _olapGrid As Brinolin.Gui.OLAPControls.OLAPGrid
    Friend WithEvents ClaudiaWinHelper As Brinolin.Gui.OLAPControls.ClaudiaWinHelper
    Friend WithEvents _DimensionManager As Brinolin.Gui.OLAPControls.DimensionManager
    Friend WithEvents _layoutManager As Brinolin.Gui.OLAPControls.LayoutManager
    Friend WithEvents pnlHelper As System.Windows.Forms.Panel
    Friend WithEvents pnlToolbar As System.Windows.Forms.Panel
    Friend WithEvents cmbZoom As System.Windows.Forms.ComboBox
    Friend WithEvents tmrAutoSave As System.Windows.Forms.Timer
    Friend WithEvents pnlDimensions As System.Windows.Forms.Panel
    Friend WithEvents pnlReports As System.Windows.Forms.Panel
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents reportContainer As Brinolin.Gui.OLAPControls.ReportContainer
    Friend WithEvents pnlSearchPanel As System.Windows.Forms.Panel
    Friend WithEvents TabContainer2 As Brinolin.Gui.OLAPControls.TabContainer
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents TabContainer1 As Brinolin.Gui.OLAPControls.TabContainer
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents pnlSheets As System.Windows.Forms.Panel
    Friend WithEvents _frmIntelliMath As frmIntelliMath
    Friend WithEvents pnlOLAP As System.Windows.Forms.Panel
    Friend WithEvents pnlIntelliChart As System.Windows.Forms.Panel
    Friend WithEvents pnlRightViewer As System.Windows.Forms.Panel
    Friend WithEvents _intelliChart As Brinolin.Gui.OLAPControls.OLAPChart
    Friend WithEvents searchPanel As Brinolin.Gui.OLAPControls.SearchPanel
    Friend WithEvents layoutManagerContainer As LayoutManagerContainer
    Friend WithEvents tmrDragPanel As System.Windows.Forms.Timer

    Friend WithEvents pnlReport As System.Windows.Forms.Panel
    Friend WithEvents _mathEvaluator As QuickMath
    Friend WithEvents MyFunctionsTree As Brinolin.Gui.OLAPControls.MyFunctionsTree
    Friend WithEvents tfFilter As VbPowerPack.TaskFrame
    Friend WithEvents tmrDmCache As System.Windows.Forms.Timer

    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents TaskPane As VbPowerPack.TaskPane
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents tfFunctions As VbPowerPack.TaskFrame
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents tfMemberNames As VbPowerPack.TaskFrame
    <System.Xml.Serialization.XmlElement(GetType(Brinolin.OLAP.Office2.OfficeExportList))> _
    Friend _officeExportFactory As Brinolin.OLAP.Office2.OfficeExportFactory
    Friend _chartSumStyleList As ChartSumStyleList
    Private components As System.ComponentModel.IContainer
    Friend _frmPrintPage As frmPrintPage
    Friend WithEvents _olapGauge As Brinolin.Gui.OLAPControls.OLAPGauge
End Class
