Imports Brinolin.OLAP.Helper
Imports Brinolin.OLAP.Constants
Imports Brinolin.GUI.Controls
Imports Brinolin.XMLHelper
Imports Brinolin.GUI.Helper
Imports Brinolin.GUI
Imports Brinolin.OLAP.Data

Partial Public Class frmGaugeOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblFrameBackColorGradientType As Label
    Friend WithEvents cmbFrameBackColorGradient As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents lblFrameBackColorGradient As Label
    Friend WithEvents cmbFrameBackColor As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents numScaleBarSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblScaleBarSize As System.Windows.Forms.Label
    Friend WithEvents cmbScaleGradientType As System.Windows.Forms.ComboBox
    Friend WithEvents lblScaleGradientType As System.Windows.Forms.Label
    Friend WithEvents cmbScaleFillColorGradient As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents lblFillColorGradient As System.Windows.Forms.Label
    Friend WithEvents cmbScaleFillColor As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents lblScaleFillColor As System.Windows.Forms.Label
    Friend WithEvents lblScaleShadowOffset As System.Windows.Forms.Label
    Friend WithEvents numStartAngle As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStartAngle As System.Windows.Forms.Label
    Friend WithEvents numSweepAngle As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSweepAngle As System.Windows.Forms.Label
    Friend WithEvents numRadius As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblRadius As System.Windows.Forms.Label
    Friend WithEvents cmbLinearScaleOrientation As System.Windows.Forms.ComboBox
    Friend WithEvents lblLinearScaleOrientation As System.Windows.Forms.Label
    Friend WithEvents numLinearScalePosition As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblLinearScalePosition As System.Windows.Forms.Label
    Friend WithEvents numLinearScaleEndMargin As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblLinearScaleEndMargin As System.Windows.Forms.Label
    Friend WithEvents numLinearScaleStartMargin As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblLinearScaleStartMargin As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents numScaleMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblScaleMin As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkScaleCustomInterval As System.Windows.Forms.CheckBox
    Friend WithEvents numIntervalOffset As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblIntervalOffset As System.Windows.Forms.Label
    Friend WithEvents numInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblInterval As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents numScaleLabelTextAngle As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblScaleLabelTextAngle As System.Windows.Forms.Label
    Friend WithEvents chkShowEndLabels As System.Windows.Forms.CheckBox
    Friend WithEvents cmbScaleLabelPlacement As System.Windows.Forms.ComboBox
    Friend WithEvents lblScaleLabelPlacement As System.Windows.Forms.Label
    Friend WithEvents numScaleLabelOffset As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblScaleLabelOffset As System.Windows.Forms.Label
    Friend WithEvents numScaleLabelInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblScaleLabelInterval As System.Windows.Forms.Label
    Friend WithEvents chkScaleLabelCustomInterval As System.Windows.Forms.CheckBox
    Friend WithEvents grpMinorTickMarks As System.Windows.Forms.GroupBox
    Friend WithEvents grpMajorTickmarks As System.Windows.Forms.GroupBox
    Friend WithEvents lblMinorTickmarkPlacement As System.Windows.Forms.Label
    Friend WithEvents cmbMinorTickmarkPlacement As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMinorTickmarkShape As System.Windows.Forms.ComboBox
    Friend WithEvents lblMinorTickMarkShape As System.Windows.Forms.Label
    Friend WithEvents lblMinorTickmarksFillColor As System.Windows.Forms.Label
    Friend WithEvents cmbMinorTickmarksFillColor As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents chkScaleReversed As System.Windows.Forms.CheckBox
    Friend WithEvents lblMajorTickmarkFillColor As System.Windows.Forms.Label
    Friend WithEvents cmbMajorTickmarkShape As System.Windows.Forms.ComboBox
    Friend WithEvents lblMajorTickmarkShape As System.Windows.Forms.Label
    Friend WithEvents cmbMajorTickmarkPlacement As System.Windows.Forms.ComboBox
    Friend WithEvents lblMajorTickmarkPlacement As System.Windows.Forms.Label
    Friend WithEvents cmbMajorTickmarkFillColor As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents numScaleShadowOffset As System.Windows.Forms.NumericUpDown
    Friend WithEvents numScaleMax As System.Windows.Forms.NumericUpDown
    Friend WithEvents grpScaleCircularGauge As System.Windows.Forms.GroupBox
    Friend WithEvents grpScaleLinearGauge As System.Windows.Forms.GroupBox
    Friend WithEvents cmbBackColorContainer As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents lblBackColorContainer As System.Windows.Forms.Label
    Friend WithEvents chkScaleCustomMinMax As System.Windows.Forms.CheckBox
End Class
