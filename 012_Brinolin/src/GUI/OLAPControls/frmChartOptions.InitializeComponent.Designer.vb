Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Constants

Namespace GUI.OLAPControls
    Partial Public Class frmChartOptions
        Inherits System.Windows.Forms.Form

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.TabControl1 = New System.Windows.Forms.TabControl
            Me.TabPage1 = New System.Windows.Forms.TabPage
            Me.GroupBox5 = New System.Windows.Forms.GroupBox
            Me.cmbChartAreaAppearanceColor2 = New Brinolin.GUI.Controls.ColorComboBox
            Me.cmbChartAreaAppearanceColor1 = New Brinolin.GUI.Controls.ColorComboBox
            Me.Label8 = New System.Windows.Forms.Label
            Me.cmbChartAreaAppearanceGradient = New System.Windows.Forms.ComboBox
            Me.Label9 = New System.Windows.Forms.Label
            Me.Label10 = New System.Windows.Forms.Label
            Me.chk3D = New System.Windows.Forms.CheckBox
            Me.grpboxChartAppearance = New System.Windows.Forms.GroupBox
            Me.cmdImageBrowse = New Brinolin.GUI.Controls.CustomButton
            Me.txtBackgroundImage = New System.Windows.Forms.TextBox
            Me.lblChartImage = New System.Windows.Forms.Label
            Me.cmbChartAppearanceColor2 = New Brinolin.GUI.Controls.ColorComboBox
            Me.cmbChartAppearanceColor1 = New Brinolin.GUI.Controls.ColorComboBox
            Me.lblChartObjectGradient = New System.Windows.Forms.Label
            Me.cmbChartAppearanceGradient = New System.Windows.Forms.ComboBox
            Me.lblBackColor = New System.Windows.Forms.Label
            Me.lblForeColor = New System.Windows.Forms.Label
            Me.lblAppearance = New System.Windows.Forms.Label
            Me.cmbChartAppearance = New System.Windows.Forms.ComboBox
            Me.TabPage2 = New System.Windows.Forms.TabPage
            Me.GroupBox4 = New System.Windows.Forms.GroupBox
            Me.cmbLegendFont = New Brinolin.GUI.Controls.CustomButton
            Me.cmdTitleFont = New Brinolin.GUI.Controls.CustomButton
            Me.chkLegendVisible = New System.Windows.Forms.CheckBox
            Me.cmbLegendPlacement = New System.Windows.Forms.ComboBox
            Me.lblLegendPlacement = New System.Windows.Forms.Label
            Me.chkTitleEnabled = New System.Windows.Forms.CheckBox
            Me.txtTitle = New System.Windows.Forms.TextBox
            Me.lblTitle = New System.Windows.Forms.Label
            Me.TabPage4 = New System.Windows.Forms.TabPage
            Me.GroupBox2 = New System.Windows.Forms.GroupBox
            Me.txtYAxisFontangle = New System.Windows.Forms.TextBox
            Me.lblYAxisFontAngle = New System.Windows.Forms.Label
            Me.chkYAxisGridLines = New System.Windows.Forms.CheckBox
            Me.cmbYAxisFormat = New System.Windows.Forms.ComboBox
            Me.Label4 = New System.Windows.Forms.Label
            Me.txtInterval = New System.Windows.Forms.TextBox
            Me.lblInterval = New System.Windows.Forms.Label
            Me.txtYAxisMax = New System.Windows.Forms.TextBox
            Me.lblYAxisMax = New System.Windows.Forms.Label
            Me.txtYAxisMin = New System.Windows.Forms.TextBox
            Me.lblYAxisMin = New System.Windows.Forms.Label
            Me.chkAutoscale = New System.Windows.Forms.CheckBox
            Me.cmdYAxisFont = New Brinolin.GUI.Controls.CustomButton
            Me.GroupBox1 = New System.Windows.Forms.GroupBox
            Me.txtXAxisFontangle = New System.Windows.Forms.TextBox
            Me.lblXAxisFontAngle = New System.Windows.Forms.Label
            Me.chkXAxisGridLines = New System.Windows.Forms.CheckBox
            Me.cmbXAxisFormat = New System.Windows.Forms.ComboBox
            Me.lblXAxisFormat = New System.Windows.Forms.Label
            Me.txtXAxisInterval = New System.Windows.Forms.TextBox
            Me.lblXAxisInterval = New System.Windows.Forms.Label
            Me.cmdXAxisFont = New Brinolin.GUI.Controls.CustomButton
            Me.TabPage3 = New System.Windows.Forms.TabPage
            Me.grpSeriesAppearance = New System.Windows.Forms.GroupBox
            Me.TabPage5 = New System.Windows.Forms.TabPage
            Me.GroupBox6 = New System.Windows.Forms.GroupBox
            Me.chkShowSum = New System.Windows.Forms.CheckBox
            Me.chkEnableCursorOnYAxis = New System.Windows.Forms.CheckBox
            Me.chkCursorOnXAxis = New System.Windows.Forms.CheckBox
            Me.chkShowData = New System.Windows.Forms.CheckBox
            Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
            Me.cmdApply = New Brinolin.GUI.Controls.CustomButton
            Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
            Me.cmdReset = New Brinolin.GUI.Controls.CustomButton
            Me.TabControl1.SuspendLayout()
            Me.TabPage1.SuspendLayout()
            Me.GroupBox5.SuspendLayout()
            Me.grpboxChartAppearance.SuspendLayout()
            Me.TabPage2.SuspendLayout()
            Me.GroupBox4.SuspendLayout()
            Me.TabPage4.SuspendLayout()
            Me.GroupBox2.SuspendLayout()
            Me.GroupBox1.SuspendLayout()
            Me.TabPage3.SuspendLayout()
            Me.TabPage5.SuspendLayout()
            Me.GroupBox6.SuspendLayout()
            Me.SuspendLayout()
            '
            'TabControl1
            '
            Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TabControl1.Controls.Add(Me.TabPage1)
            Me.TabControl1.Controls.Add(Me.TabPage2)
            Me.TabControl1.Controls.Add(Me.TabPage4)
            Me.TabControl1.Controls.Add(Me.TabPage3)
            Me.TabControl1.Controls.Add(Me.TabPage5)
            Me.TabControl1.Location = New System.Drawing.Point(8, 8)
            Me.TabControl1.Name = "TabControl1"
            Me.TabControl1.SelectedIndex = 0
            Me.TabControl1.Size = New System.Drawing.Size(654, 416)
            Me.TabControl1.TabIndex = 1
            '
            'TabPage1
            '
            Me.TabPage1.Controls.Add(Me.GroupBox5)
            Me.TabPage1.Controls.Add(Me.grpboxChartAppearance)
            Me.TabPage1.Location = New System.Drawing.Point(4, 22)
            Me.TabPage1.Name = "TabPage1"
            Me.TabPage1.Size = New System.Drawing.Size(646, 390)
            Me.TabPage1.TabIndex = 5
            Me.TabPage1.Text = "Appearance"
            '
            'GroupBox5
            '
            Me.GroupBox5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.GroupBox5.Controls.Add(Me.cmbChartAreaAppearanceColor2)
            Me.GroupBox5.Controls.Add(Me.cmbChartAreaAppearanceColor1)
            Me.GroupBox5.Controls.Add(Me.Label8)
            Me.GroupBox5.Controls.Add(Me.cmbChartAreaAppearanceGradient)
            Me.GroupBox5.Controls.Add(Me.Label9)
            Me.GroupBox5.Controls.Add(Me.Label10)
            Me.GroupBox5.Controls.Add(Me.chk3D)
            Me.GroupBox5.Location = New System.Drawing.Point(8, 224)
            Me.GroupBox5.Name = "GroupBox5"
            Me.GroupBox5.Size = New System.Drawing.Size(624, 160)
            Me.GroupBox5.TabIndex = 42
            Me.GroupBox5.TabStop = False
            Me.GroupBox5.Text = "Chart Area"
            '
            'cmbChartAreaAppearanceColor2
            '
            Me.cmbChartAreaAppearanceColor2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            Me.cmbChartAreaAppearanceColor2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            InitializeComponentPart2()
            InitializeComponentPart3()
            InitializeComponentPart4()
            InitializeComponentPart5()
        End Sub

    End Class

End Namespace
