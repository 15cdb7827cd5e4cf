Namespace GUI.OLAPControls
Partial Public Class frmChartOptions
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart5()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmChartOptions))
        '
        'cmbChartAppearanceColor1
        '
        Me.cmbChartAppearanceColor1.Location = New System.Drawing.Point(16, 104)
        Me.cmbChartAppearanceColor1.Name = "cmbChartAppearanceColor1"
        Me.cmbChartAppearanceColor1.Size = New System.Drawing.Size(144, 21)
        Me.cmbChartAppearanceColor1.TabIndex = 1
        '
        'lblChartObjectGradient
        '
        Me.lblChartObjectGradient.Location = New System.Drawing.Point(336, 80)
        Me.lblChartObjectGradient.Name = "lblChartObjectGradient"
        Me.lblChartObjectGradient.Size = New System.Drawing.Size(100, 16)
        Me.lblChartObjectGradient.TabIndex = 26
        Me.lblChartObjectGradient.Text = "Gradient:"
        '
        'cmbChartAppearanceGradient
        '
        Me.cmbChartAppearanceGradient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChartAppearanceGradient.Location = New System.Drawing.Point(336, 104)
        Me.cmbChartAppearanceGradient.Name = "cmbChartAppearanceGradient"
        Me.cmbChartAppearanceGradient.Size = New System.Drawing.Size(144, 21)
        Me.cmbChartAppearanceGradient.TabIndex = 3
        '
        'lblBackColor
        '
        Me.lblBackColor.Location = New System.Drawing.Point(176, 80)
        Me.lblBackColor.Name = "lblBackColor"
        Me.lblBackColor.Size = New System.Drawing.Size(100, 16)
        Me.lblBackColor.TabIndex = 25
        Me.lblBackColor.Text = "Color 2:"
        '
        'lblForeColor
        '
        Me.lblForeColor.Location = New System.Drawing.Point(16, 80)
        Me.lblForeColor.Name = "lblForeColor"
        Me.lblForeColor.Size = New System.Drawing.Size(100, 16)
        Me.lblForeColor.TabIndex = 24
        Me.lblForeColor.Text = "Color 1:"
        '
        'lblAppearance
        '
        Me.lblAppearance.Location = New System.Drawing.Point(16, 24)
        Me.lblAppearance.Name = "lblAppearance"
        Me.lblAppearance.Size = New System.Drawing.Size(100, 16)
        Me.lblAppearance.TabIndex = 22
        Me.lblAppearance.Text = "Appearance:"
        '
        'cmbChartAppearance
        '
        Me.cmbChartAppearance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChartAppearance.Location = New System.Drawing.Point(16, 48)
        Me.cmbChartAppearance.Name = "cmbChartAppearance"
        Me.cmbChartAppearance.Size = New System.Drawing.Size(144, 21)
        Me.cmbChartAppearance.TabIndex = 0

        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(646, 390)
        Me.TabPage2.TabIndex = 3
        Me.TabPage2.Text = "Title and Legend"
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.cmbLegendFont)
        Me.GroupBox4.Controls.Add(Me.cmdTitleFont)
        Me.GroupBox4.Controls.Add(Me.chkLegendVisible)
        Me.GroupBox4.Controls.Add(Me.cmbLegendPlacement)
        Me.GroupBox4.Controls.Add(Me.lblLegendPlacement)
        Me.GroupBox4.Controls.Add(Me.chkTitleEnabled)
        Me.GroupBox4.Controls.Add(Me.txtTitle)
        Me.GroupBox4.Controls.Add(Me.lblTitle)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(624, 368)
        Me.GroupBox4.TabIndex = 39
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Title and Legend"
        '
        'cmbLegendFont
        '
        Me.cmbLegendFont.Location = New System.Drawing.Point(256, 104)
        Me.cmbLegendFont.Name = "cmbLegendFont"
        Me.cmbLegendFont.Size = New System.Drawing.Size(80, 23)
        Me.cmbLegendFont.TabIndex = 5
        Me.cmbLegendFont.Text = "Font..."
        '
        'cmdTitleFont
        '
        Me.cmdTitleFont.Location = New System.Drawing.Point(256, 48)
        Me.cmdTitleFont.Name = "cmdTitleFont"
        Me.cmdTitleFont.Size = New System.Drawing.Size(80, 23)
        Me.cmdTitleFont.TabIndex = 2
        Me.cmdTitleFont.Text = "Font..."
        '
        'chkLegendVisible
        '
        Me.chkLegendVisible.Location = New System.Drawing.Point(184, 104)
        Me.chkLegendVisible.Name = "chkLegendVisible"
        Me.chkLegendVisible.Size = New System.Drawing.Size(64, 24)
        Me.chkLegendVisible.TabIndex = 4
        Me.chkLegendVisible.Text = "Visible"
        '
        'cmbLegendPlacement
        '
        Me.cmbLegendPlacement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLegendPlacement.Location = New System.Drawing.Point(16, 104)
        Me.cmbLegendPlacement.Name = "cmbLegendPlacement"
        Me.cmbLegendPlacement.Size = New System.Drawing.Size(160, 21)
        Me.cmbLegendPlacement.TabIndex = 3
        '
        'lblLegendPlacement
        '
        Me.lblLegendPlacement.Location = New System.Drawing.Point(16, 80)
        Me.lblLegendPlacement.Name = "lblLegendPlacement"
        Me.lblLegendPlacement.Size = New System.Drawing.Size(104, 16)
        Me.lblLegendPlacement.TabIndex = 31
        Me.lblLegendPlacement.Text = "Legend Placement:"
        '
        'chkTitleEnabled
        '
        Me.chkTitleEnabled.Location = New System.Drawing.Point(184, 48)
        Me.chkTitleEnabled.Name = "chkTitleEnabled"
        Me.chkTitleEnabled.Size = New System.Drawing.Size(64, 24)
        Me.chkTitleEnabled.TabIndex = 1
        Me.chkTitleEnabled.Text = "Visible"
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(16, 48)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(160, 20)
        Me.txtTitle.TabIndex = 0
        Me.txtTitle.Text = ""
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(16, 24)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(100, 16)
        Me.lblTitle.TabIndex = 28
        Me.lblTitle.Text = "Title:"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        Me.TabPage4.Controls.Add(Me.GroupBox1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(646, 390)
        Me.TabPage4.TabIndex = 4
        Me.TabPage4.Text = "Axes"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtYAxisFontangle)
        Me.GroupBox2.Controls.Add(Me.lblYAxisFontAngle)
        Me.GroupBox2.Controls.Add(Me.chkYAxisGridLines)
        Me.GroupBox2.Controls.Add(Me.cmbYAxisFormat)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtInterval)
        Me.GroupBox2.Controls.Add(Me.lblInterval)
        Me.GroupBox2.Controls.Add(Me.txtYAxisMax)
        Me.GroupBox2.Controls.Add(Me.lblYAxisMax)
        Me.GroupBox2.Controls.Add(Me.txtYAxisMin)
        Me.GroupBox2.Controls.Add(Me.lblYAxisMin)
        Me.GroupBox2.Controls.Add(Me.chkAutoscale)
        Me.GroupBox2.Controls.Add(Me.cmdYAxisFont)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 176)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(520, 208)
        Me.GroupBox2.TabIndex = 36
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Y-Axis"
        '
        'txtYAxisFontangle
        '
        Me.txtYAxisFontangle.Location = New System.Drawing.Point(176, 112)
        Me.txtYAxisFontangle.Name = "txtYAxisFontangle"
        Me.txtYAxisFontangle.Size = New System.Drawing.Size(144, 20)
        Me.txtYAxisFontangle.TabIndex = 4
        Me.txtYAxisFontangle.Text = ""
        '
        'lblYAxisFontAngle
        '
        Me.lblYAxisFontAngle.Location = New System.Drawing.Point(176, 88)
        Me.lblYAxisFontAngle.Name = "lblYAxisFontAngle"
        Me.lblYAxisFontAngle.Size = New System.Drawing.Size(100, 16)
        Me.lblYAxisFontAngle.TabIndex = 46
        Me.lblYAxisFontAngle.Text = "Font angle:"
        '
        'chkYAxisGridLines
        '
        Me.chkYAxisGridLines.Location = New System.Drawing.Point(16, 144)
        Me.chkYAxisGridLines.Name = "chkYAxisGridLines"
        Me.chkYAxisGridLines.TabIndex = 45
        Me.chkYAxisGridLines.Text = "Gridlines"
        '
        'cmbYAxisFormat
        '
        Me.cmbYAxisFormat.Items.AddRange(New Object() {"#", "#,#", "#,#.0", "#,#.00", "#,0.0", "#,0.00", "Percent"})
        Me.cmbYAxisFormat.Location = New System.Drawing.Point(16, 112)
        Me.cmbYAxisFormat.Name = "cmbYAxisFormat"
        Me.cmbYAxisFormat.Size = New System.Drawing.Size(144, 21)
        Me.cmbYAxisFormat.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 16)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = "Y-Axis Format:"
        '
        'txtInterval
        '
        Me.txtInterval.Location = New System.Drawing.Point(344, 56)
        Me.txtInterval.Name = "txtInterval"
        Me.txtInterval.Size = New System.Drawing.Size(96, 20)
        Me.txtInterval.TabIndex = 2
        Me.txtInterval.Text = ""
        '
        'lblInterval
        '
        Me.lblInterval.Location = New System.Drawing.Point(344, 32)
        Me.lblInterval.Name = "lblInterval"
        Me.lblInterval.Size = New System.Drawing.Size(88, 16)
        Me.lblInterval.TabIndex = 40
        Me.lblInterval.Text = "Interval:"
        '
        'txtYAxisMax
        '
        Me.txtYAxisMax.Location = New System.Drawing.Point(232, 56)
        Me.txtYAxisMax.Name = "txtYAxisMax"
        Me.txtYAxisMax.Size = New System.Drawing.Size(96, 20)
        Me.txtYAxisMax.TabIndex = 1
        Me.txtYAxisMax.Text = ""
        '
        'lblYAxisMax
        '
        Me.lblYAxisMax.Location = New System.Drawing.Point(232, 32)
        Me.lblYAxisMax.Name = "lblYAxisMax"
        Me.lblYAxisMax.Size = New System.Drawing.Size(96, 16)
        Me.lblYAxisMax.TabIndex = 38
        Me.lblYAxisMax.Text = "Maximum:"
        '
        'txtYAxisMin
        '
        Me.txtYAxisMin.Location = New System.Drawing.Point(120, 56)
        Me.txtYAxisMin.Name = "txtYAxisMin"
        Me.txtYAxisMin.Size = New System.Drawing.Size(96, 20)
        Me.txtYAxisMin.TabIndex = 0
        Me.txtYAxisMin.Text = ""
        '
        'lblYAxisMin
        '
        Me.lblYAxisMin.Location = New System.Drawing.Point(120, 32)
        Me.lblYAxisMin.Name = "lblYAxisMin"
        Me.lblYAxisMin.Size = New System.Drawing.Size(112, 16)
        Me.lblYAxisMin.TabIndex = 36
        Me.lblYAxisMin.Text = "Minimum:"
        '
        'chkAutoscale
        '
        Me.chkAutoscale.Location = New System.Drawing.Point(16, 32)
        Me.chkAutoscale.Name = "chkAutoscale"
        Me.chkAutoscale.Size = New System.Drawing.Size(104, 16)
        Me.chkAutoscale.TabIndex = 35
        Me.chkAutoscale.Text = "Autoscale"
        '
        'cmdYAxisFont
        '
        Me.cmdYAxisFont.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdYAxisFont.Location = New System.Drawing.Point(16, 176)
        Me.cmdYAxisFont.Name = "cmdYAxisFont"
        Me.cmdYAxisFont.Size = New System.Drawing.Size(80, 23)
        Me.cmdYAxisFont.TabIndex = 5
        Me.cmdYAxisFont.Text = "Font..."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtXAxisFontangle)
        Me.GroupBox1.Controls.Add(Me.lblXAxisFontAngle)
        Me.GroupBox1.Controls.Add(Me.chkXAxisGridLines)
        Me.GroupBox1.Controls.Add(Me.cmbXAxisFormat)
        Me.GroupBox1.Controls.Add(Me.lblXAxisFormat)
        Me.GroupBox1.Controls.Add(Me.txtXAxisInterval)
        Me.GroupBox1.Controls.Add(Me.lblXAxisInterval)
        Me.GroupBox1.Controls.Add(Me.cmdXAxisFont)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(520, 152)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "X-Axis"
        '
        'txtXAxisFontangle
        '
        Me.txtXAxisFontangle.Location = New System.Drawing.Point(176, 48)
        Me.txtXAxisFontangle.Name = "txtXAxisFontangle"
        Me.txtXAxisFontangle.Size = New System.Drawing.Size(144, 20)
        Me.txtXAxisFontangle.TabIndex = 1
        Me.txtXAxisFontangle.Text = ""
        '
        'lblXAxisFontAngle
        '
        Me.lblXAxisFontAngle.Location = New System.Drawing.Point(176, 24)
        Me.lblXAxisFontAngle.Name = "lblXAxisFontAngle"
        Me.lblXAxisFontAngle.Size = New System.Drawing.Size(100, 16)
        Me.lblXAxisFontAngle.TabIndex = 39
        Me.lblXAxisFontAngle.Text = "Font angle:"
        '
        'chkXAxisGridLines
        '
        Me.chkXAxisGridLines.Location = New System.Drawing.Point(16, 80)
        Me.chkXAxisGridLines.Name = "chkXAxisGridLines"
        Me.chkXAxisGridLines.TabIndex = 5
        Me.chkXAxisGridLines.Text = "Gridlines"
        '
        'cmbXAxisFormat
        '
        Me.cmbXAxisFormat.Items.AddRange(New Object() {"#", "#,#", "#,#.0", "#,#.00", "#,0.0", "#,0.00", "Percent"})
        Me.cmbXAxisFormat.Location = New System.Drawing.Point(328, 48)
        Me.cmbXAxisFormat.Name = "cmbXAxisFormat"
        Me.cmbXAxisFormat.Size = New System.Drawing.Size(144, 21)
        Me.cmbXAxisFormat.TabIndex = 2
        '
        'lblXAxisFormat
        '
        Me.lblXAxisFormat.Location = New System.Drawing.Point(328, 24)
        Me.lblXAxisFormat.Name = "lblXAxisFormat"
        Me.lblXAxisFormat.Size = New System.Drawing.Size(100, 16)
        Me.lblXAxisFormat.TabIndex = 35
        Me.lblXAxisFormat.Text = "X-Axis Format:"
        '
        'txtXAxisInterval
        '
        Me.txtXAxisInterval.Location = New System.Drawing.Point(16, 48)
        Me.txtXAxisInterval.Name = "txtXAxisInterval"
        Me.txtXAxisInterval.Size = New System.Drawing.Size(144, 20)
        Me.txtXAxisInterval.TabIndex = 0
        Me.txtXAxisInterval.Text = ""
        '
        'lblXAxisInterval
        '
        Me.lblXAxisInterval.Location = New System.Drawing.Point(16, 24)
        Me.lblXAxisInterval.Name = "lblXAxisInterval"
        Me.lblXAxisInterval.Size = New System.Drawing.Size(100, 16)
        Me.lblXAxisInterval.TabIndex = 33
        Me.lblXAxisInterval.Text = "X-Axis Interval:"
        '
        'cmdXAxisFont
        '
        Me.cmdXAxisFont.Location = New System.Drawing.Point(16, 112)
        Me.cmdXAxisFont.Name = "cmdXAxisFont"
        Me.cmdXAxisFont.Size = New System.Drawing.Size(80, 23)
        Me.cmdXAxisFont.TabIndex = 3
        Me.cmdXAxisFont.Text = "Font..."
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.grpSeriesAppearance)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(646, 390)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Series"
        '
        'grpSeriesAppearance
        '
        Me.grpSeriesAppearance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSeriesAppearance.Location = New System.Drawing.Point(8, 16)
        Me.grpSeriesAppearance.Name = "grpSeriesAppearance"
        Me.grpSeriesAppearance.Size = New System.Drawing.Size(626, 368)
        Me.grpSeriesAppearance.TabIndex = 19
        Me.grpSeriesAppearance.TabStop = False
        Me.grpSeriesAppearance.Text = "Series Appearance:"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox6)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(646, 390)
        Me.TabPage5.TabIndex = 6
        Me.TabPage5.Text = "Other Settings"
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.Controls.Add(Me.chkShowSum)
        Me.GroupBox6.Controls.Add(Me.chkEnableCursorOnYAxis)
        Me.GroupBox6.Controls.Add(Me.chkCursorOnXAxis)
        Me.GroupBox6.Controls.Add(Me.chkShowData)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(626, 368)
        Me.GroupBox6.TabIndex = 41
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Other Settings"
        '
        'chkShowSum
        '
        Me.chkShowSum.Location = New System.Drawing.Point(168, 48)
        Me.chkShowSum.Name = "chkShowSum"
        Me.chkShowSum.TabIndex = 3
        Me.chkShowSum.Text = "Show Sum"
        '
        'chkEnableCursorOnYAxis
        '
        Me.chkEnableCursorOnYAxis.Location = New System.Drawing.Point(168, 24)
        Me.chkEnableCursorOnYAxis.Name = "chkEnableCursorOnYAxis"
        Me.chkEnableCursorOnYAxis.Size = New System.Drawing.Size(152, 16)
        Me.chkEnableCursorOnYAxis.TabIndex = 1
        Me.chkEnableCursorOnYAxis.Text = "Enable Cursor on Y-Axis"
        '
        'chkCursorOnXAxis
        '
        Me.chkCursorOnXAxis.Location = New System.Drawing.Point(16, 24)
        Me.chkCursorOnXAxis.Name = "chkCursorOnXAxis"
        Me.chkCursorOnXAxis.Size = New System.Drawing.Size(152, 16)
        Me.chkCursorOnXAxis.TabIndex = 0
        Me.chkCursorOnXAxis.Text = "Enable Cursor on X-Axis"
        '
        'chkShowData
        '
        Me.chkShowData.Location = New System.Drawing.Point(16, 48)
        Me.chkShowData.Name = "chkShowData"
        Me.chkShowData.TabIndex = 2
        Me.chkShowData.Text = "Show Data"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(668, 58)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdApply
        '
        Me.cmdApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdApply.Location = New System.Drawing.Point(668, 86)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(78, 24)
        Me.cmdApply.TabIndex = 2
        Me.cmdApply.Text = "Apply"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(668, 30)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'cmdReset
        '
        Me.cmdReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdReset.Location = New System.Drawing.Point(668, 128)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(78, 24)
        Me.cmdReset.TabIndex = 3
        Me.cmdReset.Text = "Reset"
        '
        'frmChartOptions
        '
        Me.AcceptButton = Me.cmdApply
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(752, 431)
        Me.Controls.Add(Me.cmdReset)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChartOptions"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Chart Options"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.grpboxChartAppearance.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
