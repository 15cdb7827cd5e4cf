Namespace GUI.OLAPControls
Partial Class frmChartOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents lblForeColor As System.Windows.Forms.Label
    Friend WithEvents lblAppearance As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Public WithEvents txtBackgroundImage As System.Windows.Forms.TextBox
    Public WithEvents cmdImageBrowse As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents chkShowSum As System.Windows.Forms.CheckBox
    Public WithEvents lblChartImage As System.Windows.Forms.Label
    Friend WithEvents cmdReset As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdApply As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmbChartAppearance As System.Windows.Forms.ComboBox
    Friend WithEvents cmbChartAppearanceGradient As System.Windows.Forms.ComboBox
    Friend WithEvents cmbChartAppearanceColor2 As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents cmbChartAppearanceColor1 As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents chkEnableCursorOnYAxis As System.Windows.Forms.CheckBox
    Friend WithEvents cmbChartAreaAppearanceGradient As System.Windows.Forms.ComboBox
    Friend WithEvents cmbChartAreaAppearanceColor1 As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents cmbChartAreaAppearanceColor2 As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents grpSeriesAppearance As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowData As System.Windows.Forms.CheckBox
    Friend WithEvents chkCursorOnXAxis As System.Windows.Forms.CheckBox
End Class
End Namespace
