Imports System.Web.HttpUtility
Imports Brinolin.GUI.OLAPControls.UI
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Constants
Imports Brinolin.GUI.Helper
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Controls
Imports Brinolin.OLAP.Attributes
Imports Brinolin.OLAP.Extended
Imports System.Threading
Imports Brinolin.XML
Imports Brinolin.General.Attributes
Imports Brinolin.OLAP.Helper
Imports Brinolin.GUI.OLAPControls.Helper

Partial Public Class frmProject

#Region "General Declarations"
#Region "Form Variables"
    Inherits System.Windows.Forms.Form

    Private _cacheDimensionManager As ArrayList = New ArrayList

#End Region

#End Region

#Region "Events"

#End Region

#Region "Constants"

#End Region

#Region "Constructors"
    Protected _fntDrop As Font = New Font("Arial", 10)

    ''' <summary>
    ''' Designer setup runs first, so the controls it creates exist before the drag timer setup
    ''' and Initialize below touch the form.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Wird vom Windows Form-Designer benötigt.
        InitializeComponent()
        'Windows Form-Designer erfordert diesen Aufruf.
        'Initialisierungscode wird nach dem Aufruf der Initialisierung hinzugefügt

        ' The drag timer is built here instead of by the designer, so it is not added to
        ' components. It must exist before Initialize, whose demo-cube connect expands browser
        ' nodes and so stops the timer in OLAPBrowser_dragPanelDraggedEnd.
        tmrDragPanel = New System.Windows.Forms.Timer
        ' The timer stays idle until something starts it; at 100 ms it ticks ten times per
        ' second while running.
        tmrDragPanel.Enabled = False
        tmrDragPanel.Interval = 100

        Initialize()

        ' Starts True, so before any dimension manager load has begun, none counts as still
        ' running.
        _bDimensionManagerAsyncCompleted = True
        AddHandler tmrDragPanel.Tick, AddressOf tmrDragPanel_Tick


    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose; on the finalizer path
        ' they may already be finalized.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is always disposed, whatever the disposing flag, and only after the
        ' components.
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Controls"
#End Region

#Region "Properties"
    Private WithEvents _olapChart As Brinolin.GUI.OLAPControls.OLAPChart
    Private WithEvents _perspectiveChart As Brinolin.GUI.OLAPControls.PerspectiveChart
#End Region

#Region "Methods"

#End Region

#Region "Events"

#End Region

#Region "Forms"
#End Region


End Class
