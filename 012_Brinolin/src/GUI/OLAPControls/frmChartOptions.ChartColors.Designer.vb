Imports System.Resources
Namespace GUI.OLAPControls
Partial Public Class frmChartOptions
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        '
        'cmbChartAppearanceColor2
        '
        Me.cmbChartAppearanceColor2.Location = New System.Drawing.Point(176, 104)
        Me.cmbChartAppearanceColor2.Name = "cmbChartAppearanceColor2"
        Me.cmbChartAppearanceColor2.Size = New System.Drawing.Size(144, 21)
        Me.cmbChartAppearanceColor2.TabIndex = 2
        '
        'cmbChartAppearanceColor1
        '
        Me.cmbChartAppearanceColor1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbChartAppearanceColor1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    End Sub

End Class
End Namespace
