Partial Public Class frmGaugeOptions
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.cmdApply = New Brinolin.GUI.Controls.CustomButton
        Me.cmdReset = New Brinolin.GUI.Controls.CustomButton
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.grpScaleCircularGauge = New System.Windows.Forms.GroupBox
        Me.grpScaleLinearGauge = New System.Windows.Forms.GroupBox
        Me.grpMajorTickmarks = New System.Windows.Forms.GroupBox
        Me.grpMinorTickMarks = New System.Windows.Forms.GroupBox
        Me.cmbGaugeType = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbBackColorContainer = New Brinolin.GUI.Controls.ColorComboBox
        Me.lblBackColorContainer = New System.Windows.Forms.Label
        Me.cmbPointerType = New System.Windows.Forms.ComboBox
        Me.lblPointerType = New System.Windows.Forms.Label
        Me.cmbPointerStyle = New System.Windows.Forms.ComboBox
        Me.lblPointerStyle = New System.Windows.Forms.Label
        Me.numPointerWidth = New System.Windows.Forms.NumericUpDown
        Me.lblPointerWidth = New System.Windows.Forms.Label
        Me.chkShowNeedleCap = New System.Windows.Forms.CheckBox
        Me.chkCapOnTopOfNeedle = New System.Windows.Forms.CheckBox
        Me.numCapSize = New System.Windows.Forms.NumericUpDown
        Me.lblCapSize = New System.Windows.Forms.Label
        Me.cmbFrameStyle = New System.Windows.Forms.ComboBox
        Me.lblFrameStyle = New System.Windows.Forms.Label
        Me.cmbFrameShape = New System.Windows.Forms.ComboBox
        Me.lblFrameShape = New System.Windows.Forms.Label
        Me.cmbBackColor = New Brinolin.GUI.Controls.ColorComboBox
        Me.lblBackColor = New System.Windows.Forms.Label
        Me.cmbBackColorGradient = New Brinolin.GUI.Controls.ColorComboBox
        Me.lblBackColorGradient = New System.Windows.Forms.Label
        Me.cmbBackColorGradientType = New System.Windows.Forms.ComboBox
        Me.lblBackColorGradientType = New System.Windows.Forms.Label
        Me.cmbFrameBackColor = New Brinolin.GUI.Controls.ColorComboBox
        Me.lblFrameBackColor = New System.Windows.Forms.Label
        Me.cmbFrameBackColorGradient = New Brinolin.GUI.Controls.ColorComboBox
        Me.lblFrameBackColorGradient = New System.Windows.Forms.Label
        Me.cmbFrameBackColorGradientType = New System.Windows.Forms.ComboBox
        Me.lblFrameBackColorGradientType = New System.Windows.Forms.Label
        Me.numScaleBarSize = New System.Windows.Forms.NumericUpDown
        Me.lblScaleBarSize = New System.Windows.Forms.Label
        Me.cmbScaleFillColor = New Brinolin.GUI.Controls.ColorComboBox
        Me.lblScaleFillColor = New System.Windows.Forms.Label
        Me.cmbScaleFillColorGradient = New Brinolin.GUI.Controls.ColorComboBox
        Me.lblFillColorGradient = New System.Windows.Forms.Label
        Me.cmbScaleGradientType = New System.Windows.Forms.ComboBox
        Me.lblScaleGradientType = New System.Windows.Forms.Label
        Me.numScaleShadowOffset = New System.Windows.Forms.NumericUpDown
        Me.lblScaleShadowOffset = New System.Windows.Forms.Label
        Me.chkScaleReversed = New System.Windows.Forms.CheckBox
        Me.chkScaleCustomMinMax = New System.Windows.Forms.CheckBox
        Me.numScaleMin = New System.Windows.Forms.NumericUpDown
        Me.lblScaleMin = New System.Windows.Forms.Label
        Me.numScaleMax = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkScaleCustomInterval = New System.Windows.Forms.CheckBox
        Me.numInterval = New System.Windows.Forms.NumericUpDown
        Me.lblInterval = New System.Windows.Forms.Label
        Me.numIntervalOffset = New System.Windows.Forms.NumericUpDown
        Me.lblIntervalOffset = New System.Windows.Forms.Label
        Me.numStartAngle = New System.Windows.Forms.NumericUpDown
        Me.lblStartAngle = New System.Windows.Forms.Label
        Me.numSweepAngle = New System.Windows.Forms.NumericUpDown
        Me.lblSweepAngle = New System.Windows.Forms.Label
        Me.numRadius = New System.Windows.Forms.NumericUpDown
        Me.lblRadius = New System.Windows.Forms.Label
        Me.cmbLinearScaleOrientation = New System.Windows.Forms.ComboBox
        Me.lblLinearScaleOrientation = New System.Windows.Forms.Label
        Me.numLinearScalePosition = New System.Windows.Forms.NumericUpDown
        Me.lblLinearScalePosition = New System.Windows.Forms.Label
        Me.numLinearScaleStartMargin = New System.Windows.Forms.NumericUpDown
        Me.lblLinearScaleStartMargin = New System.Windows.Forms.Label
        Me.numLinearScaleEndMargin = New System.Windows.Forms.NumericUpDown
        Me.lblLinearScaleEndMargin = New System.Windows.Forms.Label
        Me.cmbScaleLabelPlacement = New System.Windows.Forms.ComboBox
        Me.lblScaleLabelPlacement = New System.Windows.Forms.Label
        Me.numScaleLabelTextAngle = New System.Windows.Forms.NumericUpDown
        Me.lblScaleLabelTextAngle = New System.Windows.Forms.Label
        Me.chkShowEndLabels = New System.Windows.Forms.CheckBox
        Me.chkScaleLabelCustomInterval = New System.Windows.Forms.CheckBox
        Me.numScaleLabelInterval = New System.Windows.Forms.NumericUpDown
        Me.lblScaleLabelInterval = New System.Windows.Forms.Label
        Me.numScaleLabelOffset = New System.Windows.Forms.NumericUpDown
        Me.lblScaleLabelOffset = New System.Windows.Forms.Label
        Me.cmbMajorTickmarkPlacement = New System.Windows.Forms.ComboBox
        Me.lblMajorTickmarkPlacement = New System.Windows.Forms.Label
        Me.cmbMajorTickmarkShape = New System.Windows.Forms.ComboBox
        Me.lblMajorTickmarkShape = New System.Windows.Forms.Label
        Me.cmbMajorTickmarkFillColor = New Brinolin.GUI.Controls.ColorComboBox
        Me.lblMajorTickmarkFillColor = New System.Windows.Forms.Label
        Me.cmbMinorTickmarkPlacement = New System.Windows.Forms.ComboBox
        Me.lblMinorTickmarkPlacement = New System.Windows.Forms.Label
        Me.cmbMinorTickmarkShape = New System.Windows.Forms.ComboBox
        Me.lblMinorTickMarkShape = New System.Windows.Forms.Label
        Me.cmbMinorTickmarksFillColor = New Brinolin.GUI.Controls.ColorComboBox
        Me.lblMinorTickmarksFillColor = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpScaleCircularGauge.SuspendLayout()
        Me.grpScaleLinearGauge.SuspendLayout()
        Me.grpMajorTickmarks.SuspendLayout()
        Me.grpMinorTickMarks.SuspendLayout()
        Me.SuspendLayout()
        '
        'Controls of TabPage1
        '
        Me.cmbGaugeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGaugeType.Location = New System.Drawing.Point(136, 16)
        Me.cmbGaugeType.Name = "cmbGaugeType"
        Me.cmbGaugeType.Size = New System.Drawing.Size(120, 21)
        Me.cmbGaugeType.TabIndex = 0
        Me.Label1.Location = New System.Drawing.Point(16, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Gauge type:"
        Me.cmbBackColorContainer.Location = New System.Drawing.Point(136, 44)
        Me.cmbBackColorContainer.Name = "cmbBackColorContainer"
        Me.cmbBackColorContainer.Size = New System.Drawing.Size(120, 21)
        Me.cmbBackColorContainer.TabIndex = 1
        Me.lblBackColorContainer.Location = New System.Drawing.Point(16, 47)
        Me.lblBackColorContainer.Name = "lblBackColorContainer"
        Me.lblBackColorContainer.Size = New System.Drawing.Size(120, 16)
        Me.lblBackColorContainer.TabIndex = 51
        Me.lblBackColorContainer.Text = "Background:"
        '
        'Controls of TabPage2
        '
        Me.cmbPointerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPointerType.Location = New System.Drawing.Point(136, 16)
        Me.cmbPointerType.Name = "cmbPointerType"
        Me.cmbPointerType.Size = New System.Drawing.Size(120, 21)
        Me.cmbPointerType.TabIndex = 0
        Me.lblPointerType.Location = New System.Drawing.Point(16, 19)
        Me.lblPointerType.Name = "lblPointerType"
        Me.lblPointerType.Size = New System.Drawing.Size(120, 16)
        Me.lblPointerType.TabIndex = 50
        Me.lblPointerType.Text = "Pointer type:"
        Me.cmbPointerStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPointerStyle.Location = New System.Drawing.Point(136, 44)
        Me.cmbPointerStyle.Name = "cmbPointerStyle"
        Me.cmbPointerStyle.Size = New System.Drawing.Size(120, 21)
        Me.cmbPointerStyle.TabIndex = 1
        Me.lblPointerStyle.Location = New System.Drawing.Point(16, 47)
        Me.lblPointerStyle.Name = "lblPointerStyle"
        Me.lblPointerStyle.Size = New System.Drawing.Size(120, 16)
        Me.lblPointerStyle.TabIndex = 51
        Me.lblPointerStyle.Text = "Needle style:"
        Me.numPointerWidth.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numPointerWidth.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numPointerWidth.Location = New System.Drawing.Point(136, 72)
        Me.numPointerWidth.Name = "numPointerWidth"
        Me.numPointerWidth.Size = New System.Drawing.Size(120, 21)
        Me.numPointerWidth.TabIndex = 2
        Me.lblPointerWidth.Location = New System.Drawing.Point(16, 75)
        Me.lblPointerWidth.Name = "lblPointerWidth"
        Me.lblPointerWidth.Size = New System.Drawing.Size(120, 16)
        Me.lblPointerWidth.TabIndex = 52
        Me.lblPointerWidth.Text = "Width:"
        Me.chkShowNeedleCap.Location = New System.Drawing.Point(16, 100)
        Me.chkShowNeedleCap.Name = "chkShowNeedleCap"
        Me.chkShowNeedleCap.Size = New System.Drawing.Size(240, 24)
        Me.chkShowNeedleCap.TabIndex = 3
        Me.chkShowNeedleCap.Text = "Show needle cap"
        Me.chkCapOnTopOfNeedle.Location = New System.Drawing.Point(16, 128)
        Me.chkCapOnTopOfNeedle.Name = "chkCapOnTopOfNeedle"
        Me.chkCapOnTopOfNeedle.Size = New System.Drawing.Size(240, 24)
        Me.chkCapOnTopOfNeedle.TabIndex = 4
        Me.chkCapOnTopOfNeedle.Text = "Cap on top of needle"
        Me.numCapSize.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numCapSize.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numCapSize.Location = New System.Drawing.Point(136, 156)
        Me.numCapSize.Name = "numCapSize"
        Me.numCapSize.Size = New System.Drawing.Size(120, 21)
        Me.numCapSize.TabIndex = 5
        Me.lblCapSize.Location = New System.Drawing.Point(16, 159)
        Me.lblCapSize.Name = "lblCapSize"
        Me.lblCapSize.Size = New System.Drawing.Size(120, 16)
        Me.lblCapSize.TabIndex = 55
        Me.lblCapSize.Text = "Cap size:"
        '
        'Controls of TabPage3
        '
        Me.cmbFrameStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFrameStyle.Location = New System.Drawing.Point(136, 16)
        Me.cmbFrameStyle.Name = "cmbFrameStyle"
        Me.cmbFrameStyle.Size = New System.Drawing.Size(120, 21)
        Me.cmbFrameStyle.TabIndex = 0
        Me.lblFrameStyle.Location = New System.Drawing.Point(16, 19)
        Me.lblFrameStyle.Name = "lblFrameStyle"
        Me.lblFrameStyle.Size = New System.Drawing.Size(120, 16)
        Me.lblFrameStyle.TabIndex = 50
        Me.lblFrameStyle.Text = "Frame style:"
        Me.cmbFrameShape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFrameShape.Location = New System.Drawing.Point(136, 44)
        Me.cmbFrameShape.Name = "cmbFrameShape"
        Me.cmbFrameShape.Size = New System.Drawing.Size(120, 21)
        Me.cmbFrameShape.TabIndex = 1
        Me.lblFrameShape.Location = New System.Drawing.Point(16, 47)
        Me.lblFrameShape.Name = "lblFrameShape"
        Me.lblFrameShape.Size = New System.Drawing.Size(120, 16)
        Me.lblFrameShape.TabIndex = 51
        Me.lblFrameShape.Text = "Frame shape:"
        Me.cmbBackColor.Location = New System.Drawing.Point(136, 72)
        Me.cmbBackColor.Name = "cmbBackColor"
        Me.cmbBackColor.Size = New System.Drawing.Size(120, 21)
        Me.cmbBackColor.TabIndex = 2
        Me.lblBackColor.Location = New System.Drawing.Point(16, 75)
        Me.lblBackColor.Name = "lblBackColor"
        Me.lblBackColor.Size = New System.Drawing.Size(120, 16)
        Me.lblBackColor.TabIndex = 52
        Me.lblBackColor.Text = "Back color:"
        Me.cmbBackColorGradient.Location = New System.Drawing.Point(136, 100)
        Me.cmbBackColorGradient.Name = "cmbBackColorGradient"
        Me.cmbBackColorGradient.Size = New System.Drawing.Size(120, 21)
        Me.cmbBackColorGradient.TabIndex = 3
        Me.lblBackColorGradient.Location = New System.Drawing.Point(16, 103)
        Me.lblBackColorGradient.Name = "lblBackColorGradient"
        Me.lblBackColorGradient.Size = New System.Drawing.Size(120, 16)
        Me.lblBackColorGradient.TabIndex = 53
        Me.lblBackColorGradient.Text = "Back gradient color:"
        Me.cmbBackColorGradientType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBackColorGradientType.Location = New System.Drawing.Point(136, 128)
        Me.cmbBackColorGradientType.Name = "cmbBackColorGradientType"
        Me.cmbBackColorGradientType.Size = New System.Drawing.Size(120, 21)
        Me.cmbBackColorGradientType.TabIndex = 4
        Me.lblBackColorGradientType.Location = New System.Drawing.Point(16, 131)
        Me.lblBackColorGradientType.Name = "lblBackColorGradientType"
        Me.lblBackColorGradientType.Size = New System.Drawing.Size(120, 16)
        Me.lblBackColorGradientType.TabIndex = 54
        Me.lblBackColorGradientType.Text = "Back gradient type:"
        Me.cmbFrameBackColor.Location = New System.Drawing.Point(136, 156)
        Me.cmbFrameBackColor.Name = "cmbFrameBackColor"
        Me.cmbFrameBackColor.Size = New System.Drawing.Size(120, 21)
        Me.cmbFrameBackColor.TabIndex = 5
        Me.lblFrameBackColor.Location = New System.Drawing.Point(16, 159)
        Me.lblFrameBackColor.Name = "lblFrameBackColor"
        Me.lblFrameBackColor.Size = New System.Drawing.Size(120, 16)
        Me.lblFrameBackColor.TabIndex = 55
        Me.lblFrameBackColor.Text = "Frame color:"
        Me.cmbFrameBackColorGradient.Location = New System.Drawing.Point(136, 184)
        Me.cmbFrameBackColorGradient.Name = "cmbFrameBackColorGradient"
        Me.cmbFrameBackColorGradient.Size = New System.Drawing.Size(120, 21)
        Me.cmbFrameBackColorGradient.TabIndex = 6
        Me.lblFrameBackColorGradient.Location = New System.Drawing.Point(16, 187)
        Me.lblFrameBackColorGradient.Name = "lblFrameBackColorGradient"
        Me.lblFrameBackColorGradient.Size = New System.Drawing.Size(120, 16)
        Me.lblFrameBackColorGradient.TabIndex = 56
        Me.lblFrameBackColorGradient.Text = "Frame gradient color:"
        Me.cmbFrameBackColorGradientType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFrameBackColorGradientType.Location = New System.Drawing.Point(136, 212)
        Me.cmbFrameBackColorGradientType.Name = "cmbFrameBackColorGradientType"
        Me.cmbFrameBackColorGradientType.Size = New System.Drawing.Size(120, 21)
        Me.cmbFrameBackColorGradientType.TabIndex = 7
        Me.lblFrameBackColorGradientType.Location = New System.Drawing.Point(16, 215)
        Me.lblFrameBackColorGradientType.Name = "lblFrameBackColorGradientType"
        Me.lblFrameBackColorGradientType.Size = New System.Drawing.Size(120, 16)
        Me.lblFrameBackColorGradientType.TabIndex = 57
        Me.lblFrameBackColorGradientType.Text = "Frame gradient type:"
        '
        'Controls of TabPage4
        '
        Me.numScaleBarSize.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numScaleBarSize.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numScaleBarSize.Location = New System.Drawing.Point(136, 16)
        Me.numScaleBarSize.Name = "numScaleBarSize"
        Me.numScaleBarSize.Size = New System.Drawing.Size(120, 21)
        Me.numScaleBarSize.TabIndex = 0
        Me.lblScaleBarSize.Location = New System.Drawing.Point(16, 19)
        Me.lblScaleBarSize.Name = "lblScaleBarSize"
        Me.lblScaleBarSize.Size = New System.Drawing.Size(120, 16)
        Me.lblScaleBarSize.TabIndex = 50
        Me.lblScaleBarSize.Text = "Bar size:"
        Me.cmbScaleFillColor.Location = New System.Drawing.Point(136, 44)
        Me.cmbScaleFillColor.Name = "cmbScaleFillColor"
        Me.cmbScaleFillColor.Size = New System.Drawing.Size(120, 21)
        Me.cmbScaleFillColor.TabIndex = 1
        Me.lblScaleFillColor.Location = New System.Drawing.Point(16, 47)
        Me.lblScaleFillColor.Name = "lblScaleFillColor"
        Me.lblScaleFillColor.Size = New System.Drawing.Size(120, 16)
        Me.lblScaleFillColor.TabIndex = 51
        Me.lblScaleFillColor.Text = "Fill color:"
        Me.cmbScaleFillColorGradient.Location = New System.Drawing.Point(136, 72)
        Me.cmbScaleFillColorGradient.Name = "cmbScaleFillColorGradient"
        Me.cmbScaleFillColorGradient.Size = New System.Drawing.Size(120, 21)
        Me.cmbScaleFillColorGradient.TabIndex = 2
        Me.lblFillColorGradient.Location = New System.Drawing.Point(16, 75)
        Me.lblFillColorGradient.Name = "lblFillColorGradient"
        Me.lblFillColorGradient.Size = New System.Drawing.Size(120, 16)
        Me.lblFillColorGradient.TabIndex = 52
        Me.lblFillColorGradient.Text = "Gradient color:"
        Me.cmbScaleGradientType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScaleGradientType.Location = New System.Drawing.Point(136, 100)
        Me.cmbScaleGradientType.Name = "cmbScaleGradientType"
        Me.cmbScaleGradientType.Size = New System.Drawing.Size(120, 21)
        Me.cmbScaleGradientType.TabIndex = 3
        Me.lblScaleGradientType.Location = New System.Drawing.Point(16, 103)
        Me.lblScaleGradientType.Name = "lblScaleGradientType"
        Me.lblScaleGradientType.Size = New System.Drawing.Size(120, 16)
        Me.lblScaleGradientType.TabIndex = 53
        Me.lblScaleGradientType.Text = "Gradient type:"
        Me.numScaleShadowOffset.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.numScaleShadowOffset.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numScaleShadowOffset.Location = New System.Drawing.Point(136, 128)
        Me.numScaleShadowOffset.Name = "numScaleShadowOffset"
        Me.numScaleShadowOffset.Size = New System.Drawing.Size(120, 21)
        Me.numScaleShadowOffset.TabIndex = 4
        Me.lblScaleShadowOffset.Location = New System.Drawing.Point(16, 131)
        Me.lblScaleShadowOffset.Name = "lblScaleShadowOffset"
        Me.lblScaleShadowOffset.Size = New System.Drawing.Size(120, 16)
        Me.lblScaleShadowOffset.TabIndex = 54
        Me.lblScaleShadowOffset.Text = "Shadow offset:"
        Me.chkScaleReversed.Location = New System.Drawing.Point(16, 156)
        Me.chkScaleReversed.Name = "chkScaleReversed"
        Me.chkScaleReversed.Size = New System.Drawing.Size(240, 24)
        Me.chkScaleReversed.TabIndex = 5
        Me.chkScaleReversed.Text = "Reversed"
        '
        'Controls of GroupBox2
        '
        Me.chkScaleCustomMinMax.Location = New System.Drawing.Point(8, 20)
        Me.chkScaleCustomMinMax.Name = "chkScaleCustomMinMax"
        Me.chkScaleCustomMinMax.Size = New System.Drawing.Size(240, 24)
        Me.chkScaleCustomMinMax.TabIndex = 0
        Me.chkScaleCustomMinMax.Text = "Custom minimum and maximum"
        Me.numScaleMin.DecimalPlaces = 2
        Me.numScaleMin.Location = New System.Drawing.Point(128, 48)
        Me.numScaleMin.Name = "numScaleMin"
        Me.numScaleMin.Size = New System.Drawing.Size(120, 21)
        Me.numScaleMin.TabIndex = 1
        Me.lblScaleMin.Location = New System.Drawing.Point(8, 51)
        Me.lblScaleMin.Name = "lblScaleMin"
        Me.lblScaleMin.Size = New System.Drawing.Size(120, 16)
        Me.lblScaleMin.TabIndex = 51
        Me.lblScaleMin.Text = "Minimum:"
        Me.numScaleMax.DecimalPlaces = 2
        Me.numScaleMax.Location = New System.Drawing.Point(128, 76)
        Me.numScaleMax.Name = "numScaleMax"
        Me.numScaleMax.Size = New System.Drawing.Size(120, 21)
        Me.numScaleMax.TabIndex = 2
        Me.Label3.Location = New System.Drawing.Point(8, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 52
        Me.Label3.Text = "Maximum:"
        Me.chkScaleCustomInterval.Location = New System.Drawing.Point(8, 104)
        Me.chkScaleCustomInterval.Name = "chkScaleCustomInterval"
        Me.chkScaleCustomInterval.Size = New System.Drawing.Size(240, 24)
        Me.chkScaleCustomInterval.TabIndex = 3
        Me.chkScaleCustomInterval.Text = "Custom interval"
        Me.numInterval.DecimalPlaces = 2
        Me.numInterval.Location = New System.Drawing.Point(128, 132)
        Me.numInterval.Name = "numInterval"
        Me.numInterval.Size = New System.Drawing.Size(120, 21)
        Me.numInterval.TabIndex = 4
        Me.lblInterval.Location = New System.Drawing.Point(8, 135)
        Me.lblInterval.Name = "lblInterval"
        Me.lblInterval.Size = New System.Drawing.Size(120, 16)
        Me.lblInterval.TabIndex = 54
        Me.lblInterval.Text = "Interval:"
        Me.numIntervalOffset.DecimalPlaces = 2
        Me.numIntervalOffset.Location = New System.Drawing.Point(128, 160)
        Me.numIntervalOffset.Name = "numIntervalOffset"
        Me.numIntervalOffset.Size = New System.Drawing.Size(120, 21)
        Me.numIntervalOffset.TabIndex = 5
        Me.lblIntervalOffset.Location = New System.Drawing.Point(8, 163)
        Me.lblIntervalOffset.Name = "lblIntervalOffset"
        Me.lblIntervalOffset.Size = New System.Drawing.Size(120, 16)
        Me.lblIntervalOffset.TabIndex = 55
        Me.lblIntervalOffset.Text = "Interval offset:"
        '
        'Controls of grpScaleCircularGauge
        '
        Me.numStartAngle.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numStartAngle.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.numStartAngle.Location = New System.Drawing.Point(128, 20)
        Me.numStartAngle.Name = "numStartAngle"
        Me.numStartAngle.Size = New System.Drawing.Size(120, 21)
        Me.numStartAngle.TabIndex = 0
        Me.lblStartAngle.Location = New System.Drawing.Point(8, 23)
        Me.lblStartAngle.Name = "lblStartAngle"
        Me.lblStartAngle.Size = New System.Drawing.Size(120, 16)
        Me.lblStartAngle.TabIndex = 50
        Me.lblStartAngle.Text = "Start angle:"
        Me.numSweepAngle.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numSweepAngle.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.numSweepAngle.Location = New System.Drawing.Point(128, 48)
        Me.numSweepAngle.Name = "numSweepAngle"
        Me.numSweepAngle.Size = New System.Drawing.Size(120, 21)
        Me.numSweepAngle.TabIndex = 1
        Me.lblSweepAngle.Location = New System.Drawing.Point(8, 51)
        Me.lblSweepAngle.Name = "lblSweepAngle"
        Me.lblSweepAngle.Size = New System.Drawing.Size(120, 16)
        Me.lblSweepAngle.TabIndex = 51
        Me.lblSweepAngle.Text = "Sweep angle:"
        Me.numRadius.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numRadius.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numRadius.Location = New System.Drawing.Point(128, 76)
        Me.numRadius.Name = "numRadius"
        Me.numRadius.Size = New System.Drawing.Size(120, 21)
        Me.numRadius.TabIndex = 2
        Me.lblRadius.Location = New System.Drawing.Point(8, 79)
        Me.lblRadius.Name = "lblRadius"
        Me.lblRadius.Size = New System.Drawing.Size(120, 16)
        Me.lblRadius.TabIndex = 52
        Me.lblRadius.Text = "Radius:"
        '
        'Controls of grpScaleLinearGauge
        '
        Me.cmbLinearScaleOrientation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLinearScaleOrientation.Location = New System.Drawing.Point(128, 20)
        Me.cmbLinearScaleOrientation.Name = "cmbLinearScaleOrientation"
        Me.cmbLinearScaleOrientation.Size = New System.Drawing.Size(120, 21)
        Me.cmbLinearScaleOrientation.TabIndex = 0
        Me.lblLinearScaleOrientation.Location = New System.Drawing.Point(8, 23)
        Me.lblLinearScaleOrientation.Name = "lblLinearScaleOrientation"
        Me.lblLinearScaleOrientation.Size = New System.Drawing.Size(120, 16)
        Me.lblLinearScaleOrientation.TabIndex = 50
        Me.lblLinearScaleOrientation.Text = "Orientation:"
        Me.numLinearScalePosition.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numLinearScalePosition.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numLinearScalePosition.Location = New System.Drawing.Point(128, 48)
        Me.numLinearScalePosition.Name = "numLinearScalePosition"
        Me.numLinearScalePosition.Size = New System.Drawing.Size(120, 21)
        Me.numLinearScalePosition.TabIndex = 1
        Me.lblLinearScalePosition.Location = New System.Drawing.Point(8, 51)
        Me.lblLinearScalePosition.Name = "lblLinearScalePosition"
        Me.lblLinearScalePosition.Size = New System.Drawing.Size(120, 16)
        Me.lblLinearScalePosition.TabIndex = 51
        Me.lblLinearScalePosition.Text = "Position:"
        Me.numLinearScaleStartMargin.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numLinearScaleStartMargin.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numLinearScaleStartMargin.Location = New System.Drawing.Point(128, 76)
        Me.numLinearScaleStartMargin.Name = "numLinearScaleStartMargin"
        Me.numLinearScaleStartMargin.Size = New System.Drawing.Size(120, 21)
        Me.numLinearScaleStartMargin.TabIndex = 2
        Me.lblLinearScaleStartMargin.Location = New System.Drawing.Point(8, 79)
        Me.lblLinearScaleStartMargin.Name = "lblLinearScaleStartMargin"
        Me.lblLinearScaleStartMargin.Size = New System.Drawing.Size(120, 16)
        Me.lblLinearScaleStartMargin.TabIndex = 52
        Me.lblLinearScaleStartMargin.Text = "Start margin:"
        Me.numLinearScaleEndMargin.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numLinearScaleEndMargin.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numLinearScaleEndMargin.Location = New System.Drawing.Point(128, 104)
        Me.numLinearScaleEndMargin.Name = "numLinearScaleEndMargin"
        Me.numLinearScaleEndMargin.Size = New System.Drawing.Size(120, 21)
        Me.numLinearScaleEndMargin.TabIndex = 3
        Me.lblLinearScaleEndMargin.Location = New System.Drawing.Point(8, 107)
        Me.lblLinearScaleEndMargin.Name = "lblLinearScaleEndMargin"
        Me.lblLinearScaleEndMargin.Size = New System.Drawing.Size(120, 16)
        Me.lblLinearScaleEndMargin.TabIndex = 53
        Me.lblLinearScaleEndMargin.Text = "End margin:"
        '
        'Controls of TabPage5
        '
        Me.cmbScaleLabelPlacement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScaleLabelPlacement.Location = New System.Drawing.Point(136, 136)
        Me.cmbScaleLabelPlacement.Name = "cmbScaleLabelPlacement"
        Me.cmbScaleLabelPlacement.Size = New System.Drawing.Size(120, 21)
        Me.cmbScaleLabelPlacement.TabIndex = 2
        Me.lblScaleLabelPlacement.Location = New System.Drawing.Point(16, 139)
        Me.lblScaleLabelPlacement.Name = "lblScaleLabelPlacement"
        Me.lblScaleLabelPlacement.Size = New System.Drawing.Size(120, 16)
        Me.lblScaleLabelPlacement.TabIndex = 52
        Me.lblScaleLabelPlacement.Text = "Label placement:"
        Me.numScaleLabelTextAngle.Minimum = New Decimal(New Integer() {360, 0, 0, -2147483648})
        Me.numScaleLabelTextAngle.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.numScaleLabelTextAngle.Location = New System.Drawing.Point(136, 164)
        Me.numScaleLabelTextAngle.Name = "numScaleLabelTextAngle"
        Me.numScaleLabelTextAngle.Size = New System.Drawing.Size(120, 21)
        Me.numScaleLabelTextAngle.TabIndex = 3
        Me.lblScaleLabelTextAngle.Location = New System.Drawing.Point(16, 167)
        Me.lblScaleLabelTextAngle.Name = "lblScaleLabelTextAngle"
        Me.lblScaleLabelTextAngle.Size = New System.Drawing.Size(120, 16)
        Me.lblScaleLabelTextAngle.TabIndex = 53
        Me.lblScaleLabelTextAngle.Text = "Label text angle:"
        Me.chkShowEndLabels.Location = New System.Drawing.Point(16, 192)
        Me.chkShowEndLabels.Name = "chkShowEndLabels"
        Me.chkShowEndLabels.Size = New System.Drawing.Size(240, 24)
        Me.chkShowEndLabels.TabIndex = 4
        Me.chkShowEndLabels.Text = "Show end labels"
        Me.chkScaleLabelCustomInterval.Location = New System.Drawing.Point(16, 220)
        Me.chkScaleLabelCustomInterval.Name = "chkScaleLabelCustomInterval"
        Me.chkScaleLabelCustomInterval.Size = New System.Drawing.Size(240, 24)
        Me.chkScaleLabelCustomInterval.TabIndex = 5
        Me.chkScaleLabelCustomInterval.Text = "Custom label interval"
        Me.numScaleLabelInterval.DecimalPlaces = 2
        Me.numScaleLabelInterval.Location = New System.Drawing.Point(136, 248)
        Me.numScaleLabelInterval.Name = "numScaleLabelInterval"
        Me.numScaleLabelInterval.Size = New System.Drawing.Size(120, 21)
        Me.numScaleLabelInterval.TabIndex = 6
        Me.lblScaleLabelInterval.Location = New System.Drawing.Point(16, 251)
        Me.lblScaleLabelInterval.Name = "lblScaleLabelInterval"
        Me.lblScaleLabelInterval.Size = New System.Drawing.Size(120, 16)
        Me.lblScaleLabelInterval.TabIndex = 56
        Me.lblScaleLabelInterval.Text = "Label interval:"
        Me.numScaleLabelOffset.DecimalPlaces = 2
        Me.numScaleLabelOffset.Location = New System.Drawing.Point(136, 276)
        Me.numScaleLabelOffset.Name = "numScaleLabelOffset"
        Me.numScaleLabelOffset.Size = New System.Drawing.Size(120, 21)
        Me.numScaleLabelOffset.TabIndex = 7
        Me.lblScaleLabelOffset.Location = New System.Drawing.Point(16, 279)
        Me.lblScaleLabelOffset.Name = "lblScaleLabelOffset"
        Me.lblScaleLabelOffset.Size = New System.Drawing.Size(120, 16)
        Me.lblScaleLabelOffset.TabIndex = 57
        Me.lblScaleLabelOffset.Text = "Label offset:"
        '
        'Controls of grpMajorTickmarks
        '
        Me.cmbMajorTickmarkPlacement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMajorTickmarkPlacement.Location = New System.Drawing.Point(128, 20)
        Me.cmbMajorTickmarkPlacement.Name = "cmbMajorTickmarkPlacement"
        Me.cmbMajorTickmarkPlacement.Size = New System.Drawing.Size(120, 21)
        Me.cmbMajorTickmarkPlacement.TabIndex = 0
        Me.lblMajorTickmarkPlacement.Location = New System.Drawing.Point(8, 23)
        Me.lblMajorTickmarkPlacement.Name = "lblMajorTickmarkPlacement"
        Me.lblMajorTickmarkPlacement.Size = New System.Drawing.Size(120, 16)
        Me.lblMajorTickmarkPlacement.TabIndex = 50
        Me.lblMajorTickmarkPlacement.Text = "Placement:"
        Me.cmbMajorTickmarkShape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMajorTickmarkShape.Location = New System.Drawing.Point(128, 48)
        Me.cmbMajorTickmarkShape.Name = "cmbMajorTickmarkShape"
        Me.cmbMajorTickmarkShape.Size = New System.Drawing.Size(120, 21)
        Me.cmbMajorTickmarkShape.TabIndex = 1
        Me.lblMajorTickmarkShape.Location = New System.Drawing.Point(8, 51)
        Me.lblMajorTickmarkShape.Name = "lblMajorTickmarkShape"
        Me.lblMajorTickmarkShape.Size = New System.Drawing.Size(120, 16)
        Me.lblMajorTickmarkShape.TabIndex = 51
        Me.lblMajorTickmarkShape.Text = "Shape:"
        Me.cmbMajorTickmarkFillColor.Location = New System.Drawing.Point(128, 76)
        Me.cmbMajorTickmarkFillColor.Name = "cmbMajorTickmarkFillColor"
        Me.cmbMajorTickmarkFillColor.Size = New System.Drawing.Size(120, 21)
        Me.cmbMajorTickmarkFillColor.TabIndex = 2
        Me.lblMajorTickmarkFillColor.Location = New System.Drawing.Point(8, 79)
        Me.lblMajorTickmarkFillColor.Name = "lblMajorTickmarkFillColor"
        Me.lblMajorTickmarkFillColor.Size = New System.Drawing.Size(120, 16)
        Me.lblMajorTickmarkFillColor.TabIndex = 52
        Me.lblMajorTickmarkFillColor.Text = "Fill color:"
        '
        'Controls of grpMinorTickMarks
        '
        Me.cmbMinorTickmarkPlacement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMinorTickmarkPlacement.Location = New System.Drawing.Point(128, 20)
        Me.cmbMinorTickmarkPlacement.Name = "cmbMinorTickmarkPlacement"
        Me.cmbMinorTickmarkPlacement.Size = New System.Drawing.Size(120, 21)
        Me.cmbMinorTickmarkPlacement.TabIndex = 0
        Me.lblMinorTickmarkPlacement.Location = New System.Drawing.Point(8, 23)
        Me.lblMinorTickmarkPlacement.Name = "lblMinorTickmarkPlacement"
        Me.lblMinorTickmarkPlacement.Size = New System.Drawing.Size(120, 16)
        Me.lblMinorTickmarkPlacement.TabIndex = 50
        Me.lblMinorTickmarkPlacement.Text = "Placement:"
        Me.cmbMinorTickmarkShape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMinorTickmarkShape.Location = New System.Drawing.Point(128, 48)
        Me.cmbMinorTickmarkShape.Name = "cmbMinorTickmarkShape"
        Me.cmbMinorTickmarkShape.Size = New System.Drawing.Size(120, 21)
        Me.cmbMinorTickmarkShape.TabIndex = 1
        Me.lblMinorTickMarkShape.Location = New System.Drawing.Point(8, 51)
        Me.lblMinorTickMarkShape.Name = "lblMinorTickMarkShape"
        Me.lblMinorTickMarkShape.Size = New System.Drawing.Size(120, 16)
        Me.lblMinorTickMarkShape.TabIndex = 51
        Me.lblMinorTickMarkShape.Text = "Shape:"
        Me.cmbMinorTickmarksFillColor.Location = New System.Drawing.Point(128, 76)
        Me.cmbMinorTickmarksFillColor.Name = "cmbMinorTickmarksFillColor"
        Me.cmbMinorTickmarksFillColor.Size = New System.Drawing.Size(120, 21)
        Me.cmbMinorTickmarksFillColor.TabIndex = 2
        Me.lblMinorTickmarksFillColor.Location = New System.Drawing.Point(8, 79)
        Me.lblMinorTickmarksFillColor.Name = "lblMinorTickmarksFillColor"
        Me.lblMinorTickmarksFillColor.Size = New System.Drawing.Size(120, 16)
        Me.lblMinorTickmarksFillColor.TabIndex = 52
        Me.lblMinorTickmarksFillColor.Text = "Fill color:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkScaleCustomMinMax)
        Me.GroupBox2.Controls.Add(Me.numScaleMin)
        Me.GroupBox2.Controls.Add(Me.lblScaleMin)
        Me.GroupBox2.Controls.Add(Me.numScaleMax)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.chkScaleCustomInterval)
        Me.GroupBox2.Controls.Add(Me.numInterval)
        Me.GroupBox2.Controls.Add(Me.lblInterval)
        Me.GroupBox2.Controls.Add(Me.numIntervalOffset)
        Me.GroupBox2.Controls.Add(Me.lblIntervalOffset)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 180)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(264, 196)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Range and Interval"
        '
        'grpScaleCircularGauge
        '
        Me.grpScaleCircularGauge.Controls.Add(Me.numStartAngle)
        Me.grpScaleCircularGauge.Controls.Add(Me.lblStartAngle)
        Me.grpScaleCircularGauge.Controls.Add(Me.numSweepAngle)
        Me.grpScaleCircularGauge.Controls.Add(Me.lblSweepAngle)
        Me.grpScaleCircularGauge.Controls.Add(Me.numRadius)
        Me.grpScaleCircularGauge.Controls.Add(Me.lblRadius)
        Me.grpScaleCircularGauge.Location = New System.Drawing.Point(280, 8)
        Me.grpScaleCircularGauge.Name = "grpScaleCircularGauge"
        Me.grpScaleCircularGauge.Size = New System.Drawing.Size(264, 112)
        Me.grpScaleCircularGauge.TabIndex = 10
        Me.grpScaleCircularGauge.TabStop = False
        Me.grpScaleCircularGauge.Text = "Circular Gauge"
        '
        'grpScaleLinearGauge
        '
        Me.grpScaleLinearGauge.Controls.Add(Me.cmbLinearScaleOrientation)
        Me.grpScaleLinearGauge.Controls.Add(Me.lblLinearScaleOrientation)
        Me.grpScaleLinearGauge.Controls.Add(Me.numLinearScalePosition)
        Me.grpScaleLinearGauge.Controls.Add(Me.lblLinearScalePosition)
        Me.grpScaleLinearGauge.Controls.Add(Me.numLinearScaleStartMargin)
        Me.grpScaleLinearGauge.Controls.Add(Me.lblLinearScaleStartMargin)
        Me.grpScaleLinearGauge.Controls.Add(Me.numLinearScaleEndMargin)
        Me.grpScaleLinearGauge.Controls.Add(Me.lblLinearScaleEndMargin)
        Me.grpScaleLinearGauge.Location = New System.Drawing.Point(280, 128)
        Me.grpScaleLinearGauge.Name = "grpScaleLinearGauge"
        Me.grpScaleLinearGauge.Size = New System.Drawing.Size(264, 140)
        Me.grpScaleLinearGauge.TabIndex = 10
        Me.grpScaleLinearGauge.TabStop = False
        Me.grpScaleLinearGauge.Text = "Linear Gauge"
        '
        'grpMajorTickmarks
        '
        Me.grpMajorTickmarks.Controls.Add(Me.cmbMajorTickmarkPlacement)
        Me.grpMajorTickmarks.Controls.Add(Me.lblMajorTickmarkPlacement)
        Me.grpMajorTickmarks.Controls.Add(Me.cmbMajorTickmarkShape)
        Me.grpMajorTickmarks.Controls.Add(Me.lblMajorTickmarkShape)
        Me.grpMajorTickmarks.Controls.Add(Me.cmbMajorTickmarkFillColor)
        Me.grpMajorTickmarks.Controls.Add(Me.lblMajorTickmarkFillColor)
        Me.grpMajorTickmarks.Location = New System.Drawing.Point(8, 8)
        Me.grpMajorTickmarks.Name = "grpMajorTickmarks"
        Me.grpMajorTickmarks.Size = New System.Drawing.Size(264, 112)
        Me.grpMajorTickmarks.TabIndex = 10
        Me.grpMajorTickmarks.TabStop = False
        Me.grpMajorTickmarks.Text = "Major Tick Marks"
        '
        'grpMinorTickMarks
        '
        Me.grpMinorTickMarks.Controls.Add(Me.cmbMinorTickmarkPlacement)
        Me.grpMinorTickMarks.Controls.Add(Me.lblMinorTickmarkPlacement)
        Me.grpMinorTickMarks.Controls.Add(Me.cmbMinorTickmarkShape)
        Me.grpMinorTickMarks.Controls.Add(Me.lblMinorTickMarkShape)
        Me.grpMinorTickMarks.Controls.Add(Me.cmbMinorTickmarksFillColor)
        Me.grpMinorTickMarks.Controls.Add(Me.lblMinorTickmarksFillColor)
        Me.grpMinorTickMarks.Location = New System.Drawing.Point(280, 8)
        Me.grpMinorTickMarks.Name = "grpMinorTickMarks"
        Me.grpMinorTickMarks.Size = New System.Drawing.Size(264, 112)
        Me.grpMinorTickMarks.TabIndex = 10
        Me.grpMinorTickMarks.TabStop = False
        Me.grpMinorTickMarks.Text = "Minor Tick Marks"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.cmbGaugeType)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.cmbBackColorContainer)
        Me.TabPage1.Controls.Add(Me.lblBackColorContainer)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(552, 382)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Gauge"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cmbPointerType)
        Me.TabPage2.Controls.Add(Me.lblPointerType)
        Me.TabPage2.Controls.Add(Me.cmbPointerStyle)
        Me.TabPage2.Controls.Add(Me.lblPointerStyle)
        Me.TabPage2.Controls.Add(Me.numPointerWidth)
        Me.TabPage2.Controls.Add(Me.lblPointerWidth)
        Me.TabPage2.Controls.Add(Me.chkShowNeedleCap)
        Me.TabPage2.Controls.Add(Me.chkCapOnTopOfNeedle)
        Me.TabPage2.Controls.Add(Me.numCapSize)
        Me.TabPage2.Controls.Add(Me.lblCapSize)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(552, 382)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Pointer"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.cmbFrameStyle)
        Me.TabPage3.Controls.Add(Me.lblFrameStyle)
        Me.TabPage3.Controls.Add(Me.cmbFrameShape)
        Me.TabPage3.Controls.Add(Me.lblFrameShape)
        Me.TabPage3.Controls.Add(Me.cmbBackColor)
        Me.TabPage3.Controls.Add(Me.lblBackColor)
        Me.TabPage3.Controls.Add(Me.cmbBackColorGradient)
        Me.TabPage3.Controls.Add(Me.lblBackColorGradient)
        Me.TabPage3.Controls.Add(Me.cmbBackColorGradientType)
        Me.TabPage3.Controls.Add(Me.lblBackColorGradientType)
        Me.TabPage3.Controls.Add(Me.cmbFrameBackColor)
        Me.TabPage3.Controls.Add(Me.lblFrameBackColor)
        Me.TabPage3.Controls.Add(Me.cmbFrameBackColorGradient)
        Me.TabPage3.Controls.Add(Me.lblFrameBackColorGradient)
        Me.TabPage3.Controls.Add(Me.cmbFrameBackColorGradientType)
        Me.TabPage3.Controls.Add(Me.lblFrameBackColorGradientType)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(552, 382)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Frame"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.numScaleBarSize)
        Me.TabPage4.Controls.Add(Me.lblScaleBarSize)
        Me.TabPage4.Controls.Add(Me.cmbScaleFillColor)
        Me.TabPage4.Controls.Add(Me.lblScaleFillColor)
        Me.TabPage4.Controls.Add(Me.cmbScaleFillColorGradient)
        Me.TabPage4.Controls.Add(Me.lblFillColorGradient)
        Me.TabPage4.Controls.Add(Me.cmbScaleGradientType)
        Me.TabPage4.Controls.Add(Me.lblScaleGradientType)
        Me.TabPage4.Controls.Add(Me.numScaleShadowOffset)
        Me.TabPage4.Controls.Add(Me.lblScaleShadowOffset)
        Me.TabPage4.Controls.Add(Me.chkScaleReversed)
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        Me.TabPage4.Controls.Add(Me.grpScaleCircularGauge)
        Me.TabPage4.Controls.Add(Me.grpScaleLinearGauge)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(552, 382)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Scale"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.cmbScaleLabelPlacement)
        Me.TabPage5.Controls.Add(Me.lblScaleLabelPlacement)
        Me.TabPage5.Controls.Add(Me.numScaleLabelTextAngle)
        Me.TabPage5.Controls.Add(Me.lblScaleLabelTextAngle)
        Me.TabPage5.Controls.Add(Me.chkShowEndLabels)
        Me.TabPage5.Controls.Add(Me.chkScaleLabelCustomInterval)
        Me.TabPage5.Controls.Add(Me.numScaleLabelInterval)
        Me.TabPage5.Controls.Add(Me.lblScaleLabelInterval)
        Me.TabPage5.Controls.Add(Me.numScaleLabelOffset)
        Me.TabPage5.Controls.Add(Me.lblScaleLabelOffset)
        Me.TabPage5.Controls.Add(Me.grpMajorTickmarks)
        Me.TabPage5.Controls.Add(Me.grpMinorTickMarks)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(552, 382)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Tick Marks and Labels"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(560, 408)
        Me.TabControl1.TabIndex = 4
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(576, 30)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(576, 58)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(576, 86)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(78, 24)
        Me.cmdApply.TabIndex = 2
        Me.cmdApply.Text = "Apply"
        '
        'cmdReset
        '
        Me.cmdReset.Location = New System.Drawing.Point(576, 128)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(78, 24)
        Me.cmdReset.TabIndex = 3
        Me.cmdReset.Text = "Reset"
        '
        'frmGaugeOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(662, 424)
        Me.Controls.Add(Me.cmdReset)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGaugeOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gauge Options"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.grpScaleCircularGauge.ResumeLayout(False)
        Me.grpScaleLinearGauge.ResumeLayout(False)
        Me.grpMajorTickmarks.ResumeLayout(False)
        Me.grpMinorTickMarks.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
