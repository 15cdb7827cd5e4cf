' Dialog form for editing the display options of an OLAPChart, with controls for title, legend,
' axis range, interval, formats, fonts, grid lines and chart appearance spread over tab pages. The
' constructor builds the controls, binds the chart, calls SaveFormat and then opens the requested
' tab. The chart reference, autoscale flag and saved settings fields are state shared across the
' partial class.
Option Explicit On

Imports Microsoft.Office.Interop.Owc11
Imports C1.Utility
Imports Brinolin.GUI.Controls
Namespace GUI.OLAPControls
Partial Public Class frmChartOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The chart this dialog edits; assigned once in the constructor, before SaveFormat runs.
    ''' </summary>
    Dim _OLAPChart As OLAPChart
    ''' <summary>
    ''' Reset to True on every construction, before SaveFormat is called.
    ''' </summary>
    Dim _bAutoscale As Boolean

    'these two variables are needed to retain original settings so they can be restored.
    Private _chartSettingsGrid As OLAPChartSeriesSettings
    Private _docChart As System.Xml.XmlDocument

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Its SelectedIndex is set from the constructor's tabPage argument, a zero-based page index.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
Friend WithEvents txtTitle As System.Windows.Forms.TextBox
Friend WithEvents lblTitle As System.Windows.Forms.Label
Friend WithEvents chkTitleEnabled As System.Windows.Forms.CheckBox
Friend WithEvents lblLegendPlacement As System.Windows.Forms.Label
Friend WithEvents cmbLegendPlacement As System.Windows.Forms.ComboBox
Friend WithEvents chkLegendVisible As System.Windows.Forms.CheckBox
Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
Friend WithEvents cmdXAxisFont As Brinolin.GUI.Controls.CustomButton
Friend WithEvents cmdYAxisFont As Brinolin.GUI.Controls.CustomButton
Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
Friend WithEvents txtXAxisInterval As System.Windows.Forms.TextBox
Friend WithEvents lblXAxisInterval As System.Windows.Forms.Label
Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
Friend WithEvents chkAutoscale As System.Windows.Forms.CheckBox
Friend WithEvents txtYAxisMin As System.Windows.Forms.TextBox
Friend WithEvents lblYAxisMin As System.Windows.Forms.Label
Friend WithEvents lblYAxisMax As System.Windows.Forms.Label
Friend WithEvents txtYAxisMax As System.Windows.Forms.TextBox
Friend WithEvents cmdTitleFont As Brinolin.GUI.Controls.CustomButton
Friend WithEvents lblInterval As System.Windows.Forms.Label
Friend WithEvents txtInterval As System.Windows.Forms.TextBox
Friend WithEvents cmbLegendFont As Brinolin.GUI.Controls.CustomButton
Friend WithEvents cmbXAxisFormat As System.Windows.Forms.ComboBox
Friend WithEvents lblXAxisFormat As System.Windows.Forms.Label
Friend WithEvents cmbYAxisFormat As System.Windows.Forms.ComboBox
Friend WithEvents Label4 As System.Windows.Forms.Label
Friend WithEvents chkXAxisGridLines As System.Windows.Forms.CheckBox
Friend WithEvents chkYAxisGridLines As System.Windows.Forms.CheckBox
Friend WithEvents lblXAxisFontAngle As System.Windows.Forms.Label
Friend WithEvents txtXAxisFontangle As System.Windows.Forms.TextBox
Friend WithEvents txtYAxisFontangle As System.Windows.Forms.TextBox
Friend WithEvents lblYAxisFontAngle As System.Windows.Forms.Label
Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
Friend WithEvents grpboxChartAppearance As System.Windows.Forms.GroupBox
Friend WithEvents chk3D As System.Windows.Forms.CheckBox
Friend WithEvents lblChartObjectGradient As System.Windows.Forms.Label
Friend WithEvents lblBackColor As System.Windows.Forms.Label

    ''' <summary>
    ''' Because tabPage is a Byte it can never be negative; 0 opens the first page and 2 opens the
    ''' third.
    ''' </summary>
    Public Sub New(ByVal olapChart As OLAPChart, ByVal tabPage As Byte)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Assigned after InitializeComponent but before SaveFormat, so SaveFormat runs with the
        ' chart already bound.
        _OLAPChart = olapChart
        _bAutoscale = True
        SaveFormat()
        ' This must follow InitializeComponent, because TabControl1 does not exist until that call
        ' creates it; it runs after SaveFormat, so the saved settings are in place before the page
        ' is shown.
        Me.TabControl1.SelectedIndex = tabPage
        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False, the managed component container is left untouched, while the
        ' base Dispose still runs in both cases.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region


End Class
End Namespace
