<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMemberProperty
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.treevwLevels = New System.Windows.Forms.TreeView
        Me.lblLevels = New System.Windows.Forms.Label
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel
        Me.lblDimensions = New System.Windows.Forms.Label
        Me.cmbDimensions = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'treevwLevels
        '
        Me.treevwLevels.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treevwLevels.CheckBoxes = True
        Me.treevwLevels.ImageIndex = -1
        Me.treevwLevels.Location = New System.Drawing.Point(8, 144)
        Me.treevwLevels.Name = "treevwLevels"
        Me.treevwLevels.SelectedImageIndex = -1
        Me.treevwLevels.Size = New System.Drawing.Size(304, 200)
        Me.treevwLevels.TabIndex = 1
        '
        'lblLevels
        '
        Me.lblLevels.Location = New System.Drawing.Point(8, 120)
        Me.lblLevels.Name = "lblLevels"
        Me.lblLevels.Size = New System.Drawing.Size(176, 16)
        Me.lblLevels.TabIndex = 37
        Me.lblLevels.Text = "Member Properties:"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(326, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(326, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Description = "Member Properties"
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(408, 48)
        Me.DescriptionPanel.TabIndex = 34
        '
        'lblDimensions
        '
        Me.lblDimensions.Location = New System.Drawing.Point(8, 64)
        Me.lblDimensions.Name = "lblDimensions"
        Me.lblDimensions.Size = New System.Drawing.Size(176, 16)
        Me.lblDimensions.TabIndex = 39
        Me.lblDimensions.Text = "Dimensions:"
        '
        'cmbDimensions
        '
        Me.cmbDimensions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDimensions.Location = New System.Drawing.Point(8, 88)
        Me.cmbDimensions.Name = "cmbDimensions"
        Me.cmbDimensions.Size = New System.Drawing.Size(224, 21)
        Me.cmbDimensions.TabIndex = 0
        '
        'frmMemberProperty
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(408, 349)
        Me.Controls.Add(Me.cmbDimensions)
        Me.Controls.Add(Me.lblDimensions)
        Me.Controls.Add(Me.treevwLevels)
        Me.Controls.Add(Me.lblLevels)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMemberProperty"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents treevwLevels As System.Windows.Forms.TreeView
    Friend WithEvents lblLevels As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents DescriptionPanel As Brinolin.GUI.Controls.DescriptionPanel
    Friend WithEvents lblDimensions As System.Windows.Forms.Label
    Friend WithEvents cmbDimensions As System.Windows.Forms.ComboBox
End Class
