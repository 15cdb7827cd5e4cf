Partial Class frmOfficeExport
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  Friend WithEvents DescriptionPanel As Brinolin.GUI.Controls.DescriptionPanel
  Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
  Friend WithEvents lblExportTo As System.Windows.Forms.Label
  Friend WithEvents cmbExportTo As System.Windows.Forms.ComboBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents pnlGrid As System.Windows.Forms.Panel
  Friend WithEvents Panel3 As System.Windows.Forms.Panel
  Friend WithEvents optNewFile As System.Windows.Forms.RadioButton
  Friend WithEvents optExistingFile As System.Windows.Forms.RadioButton
  Friend WithEvents lblFile As System.Windows.Forms.Label
  Friend WithEvents txtFile As System.Windows.Forms.TextBox
  Friend WithEvents cmdBrowse As Brinolin.GUI.Controls.CustomButton
  Friend WithEvents lblNamedExports As System.Windows.Forms.Label
  Friend WithEvents cmbNamedExports As System.Windows.Forms.ComboBox
  Friend WithEvents cmdDelete As Brinolin.GUI.Controls.CustomButton
  Friend WithEvents cmdExport As Brinolin.GUI.Controls.CustomButton
  Friend WithEvents cmdSave As Brinolin.GUI.Controls.CustomButton
  Friend WithEvents cmdSaveAs As Brinolin.GUI.Controls.CustomButton
  Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel
    Me.cmdExport = New Brinolin.GUI.Controls.CustomButton
    Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
    Me.lblExportTo = New System.Windows.Forms.Label
    Me.cmbExportTo = New System.Windows.Forms.ComboBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.pnlGrid = New System.Windows.Forms.Panel
    Me.Panel3 = New System.Windows.Forms.Panel
    Me.optExistingFile = New System.Windows.Forms.RadioButton
    Me.optNewFile = New System.Windows.Forms.RadioButton
    Me.lblFile = New System.Windows.Forms.Label
    Me.txtFile = New System.Windows.Forms.TextBox
    Me.cmdBrowse = New Brinolin.GUI.Controls.CustomButton
    Me.lblNamedExports = New System.Windows.Forms.Label
    Me.cmbNamedExports = New System.Windows.Forms.ComboBox
    Me.cmdDelete = New Brinolin.GUI.Controls.CustomButton
    Me.cmdSave = New Brinolin.GUI.Controls.CustomButton
    Me.cmdSaveAs = New Brinolin.GUI.Controls.CustomButton
    Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
    Me.Panel3.SuspendLayout()
    Me.SuspendLayout()
    '
    'DescriptionPanel
    '
    Me.DescriptionPanel.Description = "Export Reports To Office"
    Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me.DescriptionPanel.ForeGradientColor = System.Drawing.Color.Tan
    Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
    Me.DescriptionPanel.Name = "DescriptionPanel"
    Me.DescriptionPanel.Size = New System.Drawing.Size(522, 48)
    Me.DescriptionPanel.TabIndex = 0
    '
    'cmdExport
    '
    Me.cmdExport.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
    Me.cmdExport.Location = New System.Drawing.Point(424, 54)
    Me.cmdExport.Name = "cmdExport"
    Me.cmdExport.Size = New System.Drawing.Size(94, 24)
    Me.cmdExport.TabIndex = 3
    Me.cmdExport.Text = "Export"
    '
    'cmdCancel
    '
    Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.Location = New System.Drawing.Point(424, 82)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.Size = New System.Drawing.Size(94, 24)
    Me.cmdCancel.TabIndex = 4
    Me.cmdCancel.Text = "Close"
    '
    'lblExportTo
    '
    Me.lblExportTo.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
    Me.lblExportTo.Location = New System.Drawing.Point(8, 112)
    Me.lblExportTo.Name = "lblExportTo"
    Me.lblExportTo.Size = New System.Drawing.Size(214, 16)
    Me.lblExportTo.TabIndex = 3
    Me.lblExportTo.Text = "Export To:"
    '
    'cmbExportTo
    '
    Me.cmbExportTo.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
    Me.cmbExportTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbExportTo.Items.AddRange(New Object() {"Excel", "Powerpoint"})
    Me.cmbExportTo.Location = New System.Drawing.Point(8, 136)
    Me.cmbExportTo.Name = "cmbExportTo"
    Me.cmbExportTo.Size = New System.Drawing.Size(360, 21)
    Me.cmbExportTo.TabIndex = 1
    '
    'Label1
    '
    Me.Label1.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
    Me.Label1.Location = New System.Drawing.Point(8, 264)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(320, 16)
    Me.Label1.TabIndex = 6
    Me.Label1.Text = "Report(s) To Export:"
    '
    'pnlGrid
    '
    Me.pnlGrid.Location = New System.Drawing.Point(8, 288)
    Me.pnlGrid.Name = "pnlGrid"
    Me.pnlGrid.Size = New System.Drawing.Size(360, 240)
    Me.pnlGrid.TabIndex = 9
    '
    'Panel3
    '
    Me.Panel3.Controls.Add(Me.optExistingFile)
    Me.Panel3.Controls.Add(Me.optNewFile)
    Me.Panel3.Location = New System.Drawing.Point(8, 176)
    Me.Panel3.Name = "Panel3"
    Me.Panel3.Size = New System.Drawing.Size(200, 24)
    Me.Panel3.TabIndex = 10
    '
    'optExistingFile
    '
    Me.optExistingFile.Dock = System.Windows.Forms.DockStyle.Fill
    Me.optExistingFile.Location = New System.Drawing.Point(104, 0)
    Me.optExistingFile.Name = "optExistingFile"
    Me.optExistingFile.Size = New System.Drawing.Size(96, 24)
    Me.optExistingFile.TabIndex = 1
    Me.optExistingFile.Text = "Existing File"
    Me.optExistingFile.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'optNewFile
    '
    Me.optNewFile.Dock = System.Windows.Forms.DockStyle.Left
    Me.optNewFile.Location = New System.Drawing.Point(0, 0)
    Me.optNewFile.Name = "optNewFile"
    Me.optNewFile.TabIndex = 0
    Me.optNewFile.Text = "New File"
    '
    'lblFile
    '
    Me.lblFile.Location = New System.Drawing.Point(8, 208)
    Me.lblFile.Name = "lblFile"
    Me.lblFile.Size = New System.Drawing.Size(100, 16)
    Me.lblFile.TabIndex = 11
    Me.lblFile.Text = "File:"
    '
    'txtFile
    '
    Me.txtFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txtFile.Location = New System.Drawing.Point(8, 232)
    Me.txtFile.Name = "txtFile"
    Me.txtFile.Size = New System.Drawing.Size(358, 20)
    Me.txtFile.TabIndex = 2
    Me.txtFile.Text = ""
    '
    'cmdBrowse
    '
    Me.cmdBrowse.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
    Me.cmdBrowse.Location = New System.Drawing.Point(370, 232)
    Me.cmdBrowse.Name = "cmdBrowse"
    Me.cmdBrowse.Size = New System.Drawing.Size(20, 20)
    Me.cmdBrowse.TabIndex = 13
    Me.cmdBrowse.Text = "..."
    '
    'lblNamedExports
    '
    Me.lblNamedExports.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
    Me.lblNamedExports.Location = New System.Drawing.Point(8, 56)
    Me.lblNamedExports.Name = "lblNamedExports"
    Me.lblNamedExports.Size = New System.Drawing.Size(214, 16)
    Me.lblNamedExports.TabIndex = 15
    Me.lblNamedExports.Text = "Named Exports:"
    '
    'cmbNamedExports
    '
    Me.cmbNamedExports.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
    Me.cmbNamedExports.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbNamedExports.Location = New System.Drawing.Point(8, 80)
    Me.cmbNamedExports.Name = "cmbNamedExports"
    Me.cmbNamedExports.Size = New System.Drawing.Size(360, 21)
    Me.cmbNamedExports.TabIndex = 0
    '
    'cmdDelete
    '
    Me.cmdDelete.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
    Me.cmdDelete.Location = New System.Drawing.Point(424, 176)
    Me.cmdDelete.Name = "cmdDelete"
    Me.cmdDelete.Size = New System.Drawing.Size(94, 24)
    Me.cmdDelete.TabIndex = 7
    Me.cmdDelete.Text = "Delete Export"
    '
    'cmdSave
    '
    Me.cmdSave.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
    Me.cmdSave.Location = New System.Drawing.Point(424, 120)
    Me.cmdSave.Name = "cmdSave"
    Me.cmdSave.Size = New System.Drawing.Size(94, 24)
    Me.cmdSave.TabIndex = 5
    Me.cmdSave.Text = "Save Export"
    '
    'cmdSaveAs
    '
    Me.cmdSaveAs.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
    Me.cmdSaveAs.Location = New System.Drawing.Point(424, 148)
    Me.cmdSaveAs.Name = "cmdSaveAs"
    Me.cmdSaveAs.Size = New System.Drawing.Size(94, 24)
    Me.cmdSaveAs.TabIndex = 6
    Me.cmdSaveAs.Text = "Save Export As..."
    '
    'frmOfficeExport
    '
    Me.AcceptButton = Me.cmdExport
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.CancelButton = Me.cmdCancel
    Me.ClientSize = New System.Drawing.Size(522, 535)
    Me.Controls.Add(Me.cmdSaveAs)
    Me.Controls.Add(Me.cmdSave)
    Me.Controls.Add(Me.cmdDelete)
    Me.Controls.Add(Me.cmbNamedExports)
    Me.Controls.Add(Me.lblNamedExports)
    Me.Controls.Add(Me.cmdBrowse)
    Me.Controls.Add(Me.txtFile)
    Me.Controls.Add(Me.lblFile)
    Me.Controls.Add(Me.Panel3)
    Me.Controls.Add(Me.pnlGrid)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.cmbExportTo)
    Me.Controls.Add(Me.lblExportTo)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.cmdExport)
    Me.Controls.Add(Me.DescriptionPanel)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmOfficeExport"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Claudia 2005"
    Me.Panel3.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
