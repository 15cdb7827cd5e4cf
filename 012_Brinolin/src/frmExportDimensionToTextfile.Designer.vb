Partial Class frmExportDimensionToTextfile
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents DescriptionPanel As Brinolin.GUI.Controls.DescriptionPanel
    Friend WithEvents cmbSeparator As System.Windows.Forms.ComboBox
    Friend WithEvents lblSeparator As System.Windows.Forms.Label
    Friend WithEvents cmdBrowse As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents lblTextfile As System.Windows.Forms.Label
    Friend WithEvents treevwLevels As System.Windows.Forms.TreeView
    Friend WithEvents cmbDimension As System.Windows.Forms.ComboBox
    Friend WithEvents lblDimension As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents lblLevels As System.Windows.Forms.Label
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents lblExportWhat As System.Windows.Forms.Label
    Friend WithEvents cmbExportWhat As System.Windows.Forms.ComboBox
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmExportDimensionToTextfile))
        Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel
        Me.cmbSeparator = New System.Windows.Forms.ComboBox
        Me.lblSeparator = New System.Windows.Forms.Label
        Me.cmdBrowse = New Brinolin.GUI.Controls.CustomButton
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.lblTextfile = New System.Windows.Forms.Label
        Me.treevwLevels = New System.Windows.Forms.TreeView
        Me.lblLevels = New System.Windows.Forms.Label
        Me.cmbDimension = New System.Windows.Forms.ComboBox
        Me.lblDimension = New System.Windows.Forms.Label
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.lblExportWhat = New System.Windows.Forms.Label
        Me.cmbExportWhat = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Description = "Export Dimension Members To Textfile"
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(450, 48)
        Me.DescriptionPanel.TabIndex = 0
        '
        'cmbSeparator
        '
        Me.cmbSeparator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSeparator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSeparator.Items.AddRange(New Object() {"Comma", "NewLine", "Semicolon", "Tab"})
        Me.cmbSeparator.Location = New System.Drawing.Point(8, 152)
        Me.cmbSeparator.Name = "cmbSeparator"
        Me.cmbSeparator.Size = New System.Drawing.Size(176, 21)
        Me.cmbSeparator.TabIndex = 2
        '
        'lblSeparator
        '
        Me.lblSeparator.Location = New System.Drawing.Point(8, 128)
        Me.lblSeparator.Name = "lblSeparator"
        Me.lblSeparator.Size = New System.Drawing.Size(100, 16)
        Me.lblSeparator.TabIndex = 39
        Me.lblSeparator.Text = "Separator:"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(244, 96)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(20, 20)
        Me.cmdBrowse.TabIndex = 1
        Me.cmdBrowse.Text = "..."
        '
        'txtFile
        '
        Me.txtFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFile.Location = New System.Drawing.Point(8, 96)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(232, 20)
        Me.txtFile.TabIndex = 0
        Me.txtFile.Text = ""
        '
        'lblTextfile
        '
        Me.lblTextfile.Location = New System.Drawing.Point(8, 72)
        Me.lblTextfile.Name = "lblTextfile"
        Me.lblTextfile.Size = New System.Drawing.Size(100, 16)
        Me.lblTextfile.TabIndex = 34
        Me.lblTextfile.Text = "File:"
        '
        'treevwLevels
        '
        Me.treevwLevels.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treevwLevels.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.treevwLevels.ImageIndex = -1
        Me.treevwLevels.Location = New System.Drawing.Point(8, 320)
        Me.treevwLevels.Name = "treevwLevels"
        Me.treevwLevels.SelectedImageIndex = -1
        Me.treevwLevels.Size = New System.Drawing.Size(296, 112)
        Me.treevwLevels.TabIndex = 5
        '
        'lblLevels
        '
        Me.lblLevels.Location = New System.Drawing.Point(8, 296)
        Me.lblLevels.Name = "lblLevels"
        Me.lblLevels.Size = New System.Drawing.Size(100, 16)
        Me.lblLevels.TabIndex = 32
        Me.lblLevels.Text = "Levels:"
        '
        'cmbDimension
        '
        Me.cmbDimension.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDimension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDimension.Location = New System.Drawing.Point(8, 208)
        Me.cmbDimension.Name = "cmbDimension"
        Me.cmbDimension.Size = New System.Drawing.Size(296, 21)
        Me.cmbDimension.TabIndex = 3
        '
        'lblDimension
        '
        Me.lblDimension.Location = New System.Drawing.Point(8, 184)
        Me.lblDimension.Name = "lblDimension"
        Me.lblDimension.Size = New System.Drawing.Size(100, 16)
        Me.lblDimension.TabIndex = 30
        Me.lblDimension.Text = "Dimension:"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(368, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Close"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(368, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "Export"
        '
        'imgList
        '
        Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'lblExportWhat
        '
        Me.lblExportWhat.Location = New System.Drawing.Point(8, 240)
        Me.lblExportWhat.Name = "lblExportWhat"
        Me.lblExportWhat.Size = New System.Drawing.Size(100, 16)
        Me.lblExportWhat.TabIndex = 41
        Me.lblExportWhat.Text = "Export:"
        '
        'cmbExportWhat
        '
        Me.cmbExportWhat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbExportWhat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbExportWhat.Items.AddRange(New Object() {"Caption", "Unique Name"})
        Me.cmbExportWhat.Location = New System.Drawing.Point(8, 264)
        Me.cmbExportWhat.Name = "cmbExportWhat"
        Me.cmbExportWhat.Size = New System.Drawing.Size(296, 21)
        Me.cmbExportWhat.TabIndex = 4
        '
        'frmExportDimensionToTextfile
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(450, 439)
        Me.Controls.Add(Me.cmbExportWhat)
        Me.Controls.Add(Me.lblExportWhat)
        Me.Controls.Add(Me.cmbSeparator)
        Me.Controls.Add(Me.lblSeparator)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.lblTextfile)
        Me.Controls.Add(Me.treevwLevels)
        Me.Controls.Add(Me.lblLevels)
        Me.Controls.Add(Me.cmbDimension)
        Me.Controls.Add(Me.lblDimension)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportDimensionToTextfile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub
End Class
