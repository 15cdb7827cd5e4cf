Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents tabQuery As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents txtDivideBy As System.Windows.Forms.TextBox
    Friend WithEvents chkDivideBy As System.Windows.Forms.CheckBox
    Friend WithEvents cmbNoDecimals As System.Windows.Forms.ComboBox
    Friend WithEvents chkCustFormatting As System.Windows.Forms.CheckBox
    Friend WithEvents txtCustFormatting As System.Windows.Forms.TextBox
    Friend WithEvents lblNoOfDecimals As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents DescriptionPanel As Brinolin.GUI.Controls.DescriptionPanel
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents chkAutoSave As System.Windows.Forms.CheckBox
    Friend WithEvents numAutosave As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents chkUpdateComponents As System.Windows.Forms.CheckBox
    Public WithEvents cmdImageBrowse As Brinolin.GUI.Controls.CustomButton
    Public WithEvents txtBackgroundImage As System.Windows.Forms.TextBox
    Public WithEvents lblChartImage As System.Windows.Forms.Label
#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmOptions))
        Me.tabQuery = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.cmdImageBrowse = New Brinolin.GUI.Controls.CustomButton()
        Me.txtBackgroundImage = New System.Windows.Forms.TextBox()
        Me.lblChartImage = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.numAutosave = New System.Windows.Forms.NumericUpDown()
        Me.chkAutoSave = New System.Windows.Forms.CheckBox()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtCustFormatting = New System.Windows.Forms.TextBox()
        Me.chkCustFormatting = New System.Windows.Forms.CheckBox()
        Me.cmbNoDecimals = New System.Windows.Forms.ComboBox()
        Me.lblNoOfDecimals = New System.Windows.Forms.Label()
        Me.chkDivideBy = New System.Windows.Forms.CheckBox()
        Me.txtDivideBy = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.chkUpdateComponents = New System.Windows.Forms.CheckBox()
        Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel()
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton()
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton()
        Me.tabQuery.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.numAutosave, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabQuery
        '
        Me.tabQuery.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tabQuery.Controls.Add(Me.TabPage3)
        Me.tabQuery.Controls.Add(Me.TabPage1)
        Me.tabQuery.Controls.Add(Me.TabPage2)
        Me.tabQuery.Location = New System.Drawing.Point(8, 56)
        Me.tabQuery.Name = "tabQuery"
        Me.tabQuery.SelectedIndex = 0
        Me.tabQuery.Size = New System.Drawing.Size(362, 280)
        Me.tabQuery.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.cmdImageBrowse)
        Me.TabPage3.Controls.Add(Me.txtBackgroundImage)
        Me.TabPage3.Controls.Add(Me.lblChartImage)
        Me.TabPage3.Controls.Add(Me.Label2)
        Me.TabPage3.Controls.Add(Me.numAutosave)
        Me.TabPage3.Controls.Add(Me.chkAutoSave)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(354, 254)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "General"
        '
        'cmdImageBrowse
        '
        Me.cmdImageBrowse.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cmdImageBrowse.Location = New System.Drawing.Point(308, 72)
        Me.cmdImageBrowse.Name = "cmdImageBrowse"
        Me.cmdImageBrowse.Size = New System.Drawing.Size(20, 20)
        Me.cmdImageBrowse.TabIndex = 2
        Me.cmdImageBrowse.Text = "..."
        '
        'txtBackgroundImage
        '
        Me.txtBackgroundImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBackgroundImage.Location = New System.Drawing.Point(16, 72)
        Me.txtBackgroundImage.Name = "txtBackgroundImage"
        Me.txtBackgroundImage.Size = New System.Drawing.Size(288, 20)
        Me.txtBackgroundImage.TabIndex = 1
        Me.txtBackgroundImage.Text = ""
        '
        'lblChartImage
        '
        Me.lblChartImage.Location = New System.Drawing.Point(16, 48)
        Me.lblChartImage.Name = "lblChartImage"
        Me.lblChartImage.Size = New System.Drawing.Size(216, 16)
        Me.lblChartImage.TabIndex = 33
        Me.lblChartImage.Text = "Background image (Report Area):"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(176, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "th minute"
        '
        'numAutosave
        '
        Me.numAutosave.Location = New System.Drawing.Point(112, 16)
        Me.numAutosave.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.numAutosave.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numAutosave.Name = "numAutosave"
        Me.numAutosave.Size = New System.Drawing.Size(56, 20)
        Me.numAutosave.TabIndex = 0
        Me.numAutosave.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numAutosave.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkAutoSave
        '
        Me.chkAutoSave.Location = New System.Drawing.Point(16, 16)
        Me.chkAutoSave.Name = "chkAutoSave"
        Me.chkAutoSave.Size = New System.Drawing.Size(120, 16)
        Me.chkAutoSave.TabIndex = 1
        Me.chkAutoSave.Text = "Autosave every"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txtCustFormatting)
        Me.TabPage1.Controls.Add(Me.chkCustFormatting)
        Me.TabPage1.Controls.Add(Me.cmbNoDecimals)
        Me.TabPage1.Controls.Add(Me.lblNoOfDecimals)
        Me.TabPage1.Controls.Add(Me.chkDivideBy)
        Me.TabPage1.Controls.Add(Me.txtDivideBy)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(354, 254)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "Query"
        '
        'txtCustFormatting
        '
        Me.txtCustFormatting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustFormatting.Location = New System.Drawing.Point(8, 168)
        Me.txtCustFormatting.Name = "txtCustFormatting"
        Me.txtCustFormatting.Size = New System.Drawing.Size(264, 20)
        Me.txtCustFormatting.TabIndex = 7
        Me.txtCustFormatting.Text = ""
        '
        'chkCustFormatting
        '
        Me.chkCustFormatting.Location = New System.Drawing.Point(8, 136)
        Me.chkCustFormatting.Name = "chkCustFormatting"
        Me.chkCustFormatting.Size = New System.Drawing.Size(144, 24)
        Me.chkCustFormatting.TabIndex = 6
        Me.chkCustFormatting.Text = "Customized formatting:"
        '
        'cmbNoDecimals
        '
        Me.cmbNoDecimals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNoDecimals.Items.AddRange(New Object() {"Automatic", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cmbNoDecimals.Location = New System.Drawing.Point(8, 104)
        Me.cmbNoDecimals.Name = "cmbNoDecimals"
        Me.cmbNoDecimals.Size = New System.Drawing.Size(121, 21)
        Me.cmbNoDecimals.TabIndex = 5
        '
        'lblNoOfDecimals
        '
        Me.lblNoOfDecimals.Location = New System.Drawing.Point(8, 80)
        Me.lblNoOfDecimals.Name = "lblNoOfDecimals"
        Me.lblNoOfDecimals.Size = New System.Drawing.Size(120, 16)
        Me.lblNoOfDecimals.TabIndex = 4
        Me.lblNoOfDecimals.Text = "Number of decimals:"
        '
        'chkDivideBy
        '
        Me.chkDivideBy.Location = New System.Drawing.Point(8, 16)
        Me.chkDivideBy.Name = "chkDivideBy"
        Me.chkDivideBy.Size = New System.Drawing.Size(104, 16)
        Me.chkDivideBy.TabIndex = 3
        Me.chkDivideBy.Text = "Divide by:"
        '
        'txtDivideBy
        '
        Me.txtDivideBy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDivideBy.Location = New System.Drawing.Point(8, 40)
        Me.txtDivideBy.Name = "txtDivideBy"
        Me.txtDivideBy.Size = New System.Drawing.Size(120, 20)
        Me.txtDivideBy.TabIndex = 2
        Me.txtDivideBy.Text = ""
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.chkUpdateComponents)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(354, 254)
        Me.TabPage2.TabIndex = 4
        Me.TabPage2.Text = "Admin"
        '
        'chkUpdateComponents
        '
        Me.chkUpdateComponents.Location = New System.Drawing.Point(16, 16)
        Me.chkUpdateComponents.Name = "chkUpdateComponents"
        Me.chkUpdateComponents.Size = New System.Drawing.Size(184, 24)
        Me.chkUpdateComponents.TabIndex = 6
        Me.chkUpdateComponents.Text = "Update components"
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Description = "Options"
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.ForeGradientColor = System.Drawing.Color.Tan
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(456, 48)
        Me.DescriptionPanel.TabIndex = 3
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(376, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(376, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'frmOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(456, 341)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Controls.Add(Me.tabQuery)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.tabQuery.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        CType(Me.numAutosave, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
