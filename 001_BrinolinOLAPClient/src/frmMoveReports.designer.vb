<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMoveReports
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
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents lblReports As System.Windows.Forms.Label
    Friend WithEvents treevwReports As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbSheets As System.Windows.Forms.ComboBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.lblReports = New System.Windows.Forms.Label
        Me.treevwReports = New System.Windows.Forms.TreeView
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbSheets = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Description = "Move Reports"
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(362, 48)
        Me.DescriptionPanel.TabIndex = 0
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(280, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(280, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        '
        'lblReports
        '
        Me.lblReports.Location = New System.Drawing.Point(8, 120)
        Me.lblReports.Name = "lblReports"
        Me.lblReports.Size = New System.Drawing.Size(100, 16)
        Me.lblReports.TabIndex = 24
        Me.lblReports.Text = "Reports:"
        '
        'treevwReports
        '
        Me.treevwReports.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.treevwReports.CheckBoxes = True
        Me.treevwReports.ImageIndex = -1
        Me.treevwReports.Location = New System.Drawing.Point(8, 144)
        Me.treevwReports.Name = "treevwReports"
        Me.treevwReports.SelectedImageIndex = -1
        Me.treevwReports.Size = New System.Drawing.Size(248, 200)
        Me.treevwReports.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Move Reports To Sheet:"
        '
        'cmbSheets
        '
        Me.cmbSheets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSheets.Location = New System.Drawing.Point(8, 88)
        Me.cmbSheets.Name = "cmbSheets"
        Me.cmbSheets.Size = New System.Drawing.Size(200, 21)
        Me.cmbSheets.TabIndex = 0
        '
        'frmMoveReports
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(362, 351)
        Me.Controls.Add(Me.cmbSheets)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.treevwReports)
        Me.Controls.Add(Me.lblReports)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMoveReports"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub

End Class
