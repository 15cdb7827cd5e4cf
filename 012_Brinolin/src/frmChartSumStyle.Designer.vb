Partial Class frmChartSumStyle
    Inherits System.Windows.Forms.Form


    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents DescriptionPanel As Brinolin.GUI.Controls.DescriptionPanel
    Friend WithEvents lblStyles As System.Windows.Forms.Label
    Friend WithEvents flxStyles As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblForeColor As System.Windows.Forms.Label
    Friend WithEvents cmbBorderColor As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents lblBackColor As System.Windows.Forms.Label
    Friend WithEvents cmbBackColor As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents cmdFont As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdAddStyle As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdDeleteStyle As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents grpStyle As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClose As Brinolin.GUI.Controls.CustomButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel
        Me.cmdClose = New Brinolin.GUI.Controls.CustomButton
        Me.lblStyles = New System.Windows.Forms.Label
        Me.flxStyles = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.lblForeColor = New System.Windows.Forms.Label
        Me.cmbBorderColor = New Brinolin.GUI.Controls.ColorComboBox
        Me.grpStyle = New System.Windows.Forms.GroupBox
        Me.lblBackColor = New System.Windows.Forms.Label
        Me.cmbBackColor = New Brinolin.GUI.Controls.ColorComboBox
        Me.cmdFont = New Brinolin.GUI.Controls.CustomButton
        Me.cmdAddStyle = New Brinolin.GUI.Controls.CustomButton
        Me.cmdDeleteStyle = New Brinolin.GUI.Controls.CustomButton
        CType(Me.flxStyles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpStyle.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Description = "Chart Sum Styles"
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.ForeGradientColor = System.Drawing.Color.Tan
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(394, 48)
        Me.DescriptionPanel.TabIndex = 0
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(312, 110)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(78, 24)
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Text = "Close"
        '
        'lblStyles
        '
        Me.lblStyles.Location = New System.Drawing.Point(8, 64)
        Me.lblStyles.Name = "lblStyles"
        Me.lblStyles.Size = New System.Drawing.Size(100, 16)
        Me.lblStyles.TabIndex = 3
        Me.lblStyles.Text = "Styles:"
        '
        'flxStyles
        '
        Me.flxStyles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flxStyles.BackColor = System.Drawing.SystemColors.Window
        Me.flxStyles.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.flxStyles.ForeColor = System.Drawing.SystemColors.WindowText
        Me.flxStyles.Location = New System.Drawing.Point(8, 88)
        Me.flxStyles.Name = "flxStyles"
        Me.flxStyles.Size = New System.Drawing.Size(296, 120)
        Me.flxStyles.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("")
        Me.flxStyles.TabIndex = 0
        '
        'lblForeColor
        '
        Me.lblForeColor.Location = New System.Drawing.Point(16, 24)
        Me.lblForeColor.Name = "lblForeColor"
        Me.lblForeColor.Size = New System.Drawing.Size(100, 16)
        Me.lblForeColor.TabIndex = 5
        Me.lblForeColor.Text = "Border color:"
        '
        'cmbBorderColor
        '
        Me.cmbBorderColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbBorderColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBorderColor.Location = New System.Drawing.Point(16, 48)
        Me.cmbBorderColor.Name = "cmbBorderColor"
        Me.cmbBorderColor.Size = New System.Drawing.Size(168, 21)
        Me.cmbBorderColor.TabIndex = 0
        '
        'grpStyle
        '
        Me.grpStyle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpStyle.Controls.Add(Me.lblBackColor)
        Me.grpStyle.Controls.Add(Me.cmbBackColor)
        Me.grpStyle.Controls.Add(Me.lblForeColor)
        Me.grpStyle.Controls.Add(Me.cmbBorderColor)
        Me.grpStyle.Controls.Add(Me.cmdFont)
        Me.grpStyle.Location = New System.Drawing.Point(8, 216)
        Me.grpStyle.Name = "grpStyle"
        Me.grpStyle.Size = New System.Drawing.Size(296, 168)
        Me.grpStyle.TabIndex = 7
        Me.grpStyle.TabStop = False
        Me.grpStyle.Text = "Style"
        '
        'lblBackColor
        '
        Me.lblBackColor.Location = New System.Drawing.Point(16, 80)
        Me.lblBackColor.Name = "lblBackColor"
        Me.lblBackColor.Size = New System.Drawing.Size(100, 16)
        Me.lblBackColor.TabIndex = 7
        Me.lblBackColor.Text = "Back Color:"
        '
        'cmbBackColor
        '
        Me.cmbBackColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbBackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBackColor.Location = New System.Drawing.Point(16, 104)
        Me.cmbBackColor.Name = "cmbBackColor"
        Me.cmbBackColor.Size = New System.Drawing.Size(168, 21)
        Me.cmbBackColor.TabIndex = 1
        '
        'cmdFont
        '
        Me.cmdFont.Location = New System.Drawing.Point(16, 136)
        Me.cmdFont.Name = "cmdFont"
        Me.cmdFont.Size = New System.Drawing.Size(78, 24)
        Me.cmdFont.TabIndex = 2
        Me.cmdFont.Text = "Font..."
        '
        'cmdAddStyle
        '
        Me.cmdAddStyle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddStyle.Location = New System.Drawing.Point(312, 54)
        Me.cmdAddStyle.Name = "cmdAddStyle"
        Me.cmdAddStyle.Size = New System.Drawing.Size(78, 24)
        Me.cmdAddStyle.TabIndex = 1
        Me.cmdAddStyle.Text = "Add Style"
        '
        'cmdDeleteStyle
        '
        Me.cmdDeleteStyle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteStyle.Location = New System.Drawing.Point(312, 82)
        Me.cmdDeleteStyle.Name = "cmdDeleteStyle"
        Me.cmdDeleteStyle.Size = New System.Drawing.Size(78, 24)
        Me.cmdDeleteStyle.TabIndex = 2
        Me.cmdDeleteStyle.Text = "Delete Style"
        '
        'frmChartSumStyle
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(394, 391)
        Me.Controls.Add(Me.cmdDeleteStyle)
        Me.Controls.Add(Me.cmdAddStyle)
        Me.Controls.Add(Me.grpStyle)
        Me.Controls.Add(Me.flxStyles)
        Me.Controls.Add(Me.lblStyles)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChartSumStyle"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        CType(Me.flxStyles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpStyle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
