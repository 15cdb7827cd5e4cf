Imports Brinolin.GUI.Controls

Partial Public Class frmLevels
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents DescriptionPanel As Brinolin.GUI.Controls.DescriptionPanel
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents lblLevels As System.Windows.Forms.Label
    Friend WithEvents treevwLevels As System.Windows.Forms.TreeView
    Friend WithEvents imgList As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLevels))
        Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.lblLevels = New System.Windows.Forms.Label
        Me.treevwLevels = New System.Windows.Forms.TreeView
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Description = "Keep Members In Level"
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.ForeGradientColor = System.Drawing.Color.Tan
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(346, 48)
        Me.DescriptionPanel.TabIndex = 0
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(264, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdOK.Location = New System.Drawing.Point(264, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'lblLevels
        '
        Me.lblLevels.Location = New System.Drawing.Point(8, 56)
        Me.lblLevels.Name = "lblLevels"
        Me.lblLevels.Size = New System.Drawing.Size(100, 16)
        Me.lblLevels.TabIndex = 0
        Me.lblLevels.Text = "Levels:"
        '
        'treevwLevels
        '
        Me.treevwLevels.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.treevwLevels.CheckBoxes = True
        Me.treevwLevels.ImageList = Me.imgList
        Me.treevwLevels.Location = New System.Drawing.Point(8, 80)
        Me.treevwLevels.Name = "treevwLevels"
        Me.treevwLevels.Size = New System.Drawing.Size(248, 208)
        Me.treevwLevels.TabIndex = 0
        '
        'imgList
        '
        Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmLevels
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(346, 295)
        Me.Controls.Add(Me.treevwLevels)
        Me.Controls.Add(Me.lblLevels)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLevels"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub

End Class
