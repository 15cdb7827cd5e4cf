' Declares the gauge options dialog, a Windows Forms form holding a tab control and combo boxes,
' check boxes and numeric fields for pointer, needle cap, frame and background settings of an
' OLAPGauge. The constructor builds the controls, keeps the gauge, runs Initialize and then
' LoadProperties, and finally opens the tab whose index the caller passes. Dispose releases the
' component container before the base form.
Imports Brinolin.DATA
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.Constants
Imports Brinolin.Helper
Imports Brinolin.GUI.Helper
Imports System.Windows.Forms

Partial Public Class frmGaugeOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls are declared WithEvents so handlers in other parts of this partial class can attach
    ''' to them with Handles clauses.
    ''' </summary>
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbGaugeType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPointerType As System.Windows.Forms.ComboBox
    Friend WithEvents lblPointerType As System.Windows.Forms.Label
    Friend WithEvents cmbPointerStyle As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowNeedleCap As System.Windows.Forms.CheckBox
    Friend WithEvents lblPointerStyle As System.Windows.Forms.Label
    Friend WithEvents lblPointerWidth As System.Windows.Forms.Label
    Friend WithEvents numPointerWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkCapOnTopOfNeedle As System.Windows.Forms.CheckBox
    Friend WithEvents numCapSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblCapSize As System.Windows.Forms.Label
    Friend WithEvents lblFrameStyle As System.Windows.Forms.Label
    Friend WithEvents cmbFrameStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFrameShape As System.Windows.Forms.ComboBox
    Friend WithEvents lblFrameShape As System.Windows.Forms.Label
    Friend WithEvents lblBackColor As System.Windows.Forms.Label
    Friend WithEvents cmbBackColor As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents cmbBackColorGradient As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents lblBackColorGradient As System.Windows.Forms.Label
    Friend WithEvents lblBackColorGradientType As System.Windows.Forms.Label
    Friend WithEvents cmbBackColorGradientType As System.Windows.Forms.ComboBox
    Friend WithEvents lblFrameBackColor As System.Windows.Forms.Label
    Friend WithEvents cmbFrameBackColorGradientType As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' The gauge is assigned before Initialize and LoadProperties run, so both can reach it.
    ''' </summary>
    Private _og As OLAPGauge
    Private components As System.ComponentModel.IContainer

    Public Sub New(ByVal og As OLAPGauge, ByVal gaugeOptionsTabpage As Byte)
        InitializeComponent()
        _og = og
        Initialize()
        LoadProperties()
        ' The tab is chosen only after the properties are loaded, and a Byte argument can never be
        ' negative, so the index is 0 to 255.
        TabControl1.SelectedIndex = gaugeOptionsTabpage
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components can be Nothing when no container-owned components exist, so it is checked
        ' first, and managed objects are released only when disposing is True.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
