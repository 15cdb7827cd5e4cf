Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Data
Imports Brinolin.General.Attributes
Namespace GUI.OLAPControls
    Partial Public Class frmChartOptions
        Inherits System.Windows.Forms.Form

        <System.Diagnostics.DebuggerStepThrough()> _
             Private Sub InitializeComponentPart2()
            '
            'cmbChartAreaAppearanceColor2
            '
            Me.cmbChartAreaAppearanceColor2.Location = New System.Drawing.Point(176, 48)
            Me.cmbChartAreaAppearanceColor2.Name = "cmbChartAreaAppearanceColor2"
            Me.cmbChartAreaAppearanceColor2.Size = New System.Drawing.Size(144, 21)
            Me.cmbChartAreaAppearanceColor2.TabIndex = 1
            '
            'cmbChartAreaAppearanceColor1
            '
            Me.cmbChartAreaAppearanceColor1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            Me.cmbChartAreaAppearanceColor1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        End Sub

    End Class
End Namespace
