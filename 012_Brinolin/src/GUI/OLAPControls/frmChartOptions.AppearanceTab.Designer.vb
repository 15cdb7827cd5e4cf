Namespace GUI.OLAPControls
Partial Public Class frmChartOptions
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart3()
        '
        'cmbChartAreaAppearanceColor1
        '
        Me.cmbChartAreaAppearanceColor1.Location = New System.Drawing.Point(16, 48)
        Me.cmbChartAreaAppearanceColor1.Name = "cmbChartAreaAppearanceColor1"
        Me.cmbChartAreaAppearanceColor1.Size = New System.Drawing.Size(144, 21)
        Me.cmbChartAreaAppearanceColor1.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 16)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Color 1:"
        '
        'cmbChartAreaAppearanceGradient
        '
        Me.cmbChartAreaAppearanceGradient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChartAreaAppearanceGradient.Location = New System.Drawing.Point(336, 48)
        Me.cmbChartAreaAppearanceGradient.Name = "cmbChartAreaAppearanceGradient"
        Me.cmbChartAreaAppearanceGradient.Size = New System.Drawing.Size(144, 21)
        Me.cmbChartAreaAppearanceGradient.TabIndex = 2
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(176, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 16)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Color 2:"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(336, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 16)
        Me.Label10.TabIndex = 26
        Me.Label10.Text = "Gradient:"
        '
        'chk3D
        '
        Me.chk3D.Location = New System.Drawing.Point(16, 88)
        Me.chk3D.Name = "chk3D"
        Me.chk3D.Size = New System.Drawing.Size(144, 24)
        Me.chk3D.TabIndex = 3
        Me.chk3D.Text = "3D"
        '
        'grpboxChartAppearance
        '
        Me.grpboxChartAppearance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpboxChartAppearance.Controls.Add(Me.cmdImageBrowse)
        Me.grpboxChartAppearance.Controls.Add(Me.txtBackgroundImage)
        Me.grpboxChartAppearance.Controls.Add(Me.lblChartImage)
        Me.grpboxChartAppearance.Controls.Add(Me.cmbChartAppearanceColor2)
        Me.grpboxChartAppearance.Controls.Add(Me.cmbChartAppearanceColor1)
        Me.grpboxChartAppearance.Controls.Add(Me.lblChartObjectGradient)
        Me.grpboxChartAppearance.Controls.Add(Me.cmbChartAppearanceGradient)
        Me.grpboxChartAppearance.Controls.Add(Me.lblBackColor)
        Me.grpboxChartAppearance.Controls.Add(Me.lblForeColor)
        Me.grpboxChartAppearance.Controls.Add(Me.lblAppearance)
        Me.grpboxChartAppearance.Controls.Add(Me.cmbChartAppearance)
        Me.grpboxChartAppearance.Location = New System.Drawing.Point(8, 16)
        Me.grpboxChartAppearance.Name = "grpboxChartAppearance"
        Me.grpboxChartAppearance.Size = New System.Drawing.Size(624, 200)
        Me.grpboxChartAppearance.TabIndex = 41
        Me.grpboxChartAppearance.TabStop = False
        Me.grpboxChartAppearance.Text = "Chart"
        '
        'cmdImageBrowse
        '
        Me.cmdImageBrowse.Location = New System.Drawing.Point(488, 158)
        Me.cmdImageBrowse.Name = "cmdImageBrowse"
        Me.cmdImageBrowse.Size = New System.Drawing.Size(80, 23)
        Me.cmdImageBrowse.TabIndex = 5
        Me.cmdImageBrowse.Text = "Browse..."
        '
        'txtBackgroundImage
        '
        Me.txtBackgroundImage.Location = New System.Drawing.Point(16, 160)
        Me.txtBackgroundImage.Name = "txtBackgroundImage"
        Me.txtBackgroundImage.Size = New System.Drawing.Size(464, 20)
        Me.txtBackgroundImage.TabIndex = 4
        Me.txtBackgroundImage.Text = ""
        '
        'lblChartImage
        '
        Me.lblChartImage.Location = New System.Drawing.Point(16, 136)
        Me.lblChartImage.Name = "lblChartImage"
        Me.lblChartImage.Size = New System.Drawing.Size(144, 16)
        Me.lblChartImage.TabIndex = 27
        Me.lblChartImage.Text = "Background image:"
    End Sub

End Class
End Namespace
