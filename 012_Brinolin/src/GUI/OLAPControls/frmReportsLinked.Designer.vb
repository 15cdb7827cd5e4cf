Imports Brinolin.GUI.Controls

Namespace GUI.OLAPControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportsLinked
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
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

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReportsLinked))
        Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.treevwReports = New System.Windows.Forms.TreeView
        Me.lblReports = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Description = "Add Linked Reports"
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(424, 48)
        Me.DescriptionPanel.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdOK.Location = New System.Drawing.Point(344, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(344, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'treevwReports
        '
        Me.treevwReports.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.treevwReports.CheckBoxes = True
        Me.treevwReports.ImageIndex = -1
        Me.treevwReports.Location = New System.Drawing.Point(8, 80)
        Me.treevwReports.Name = "treevwReports"
        Me.treevwReports.SelectedImageIndex = -1
        Me.treevwReports.Size = New System.Drawing.Size(320, 240)
        Me.treevwReports.TabIndex = 0
        '
        'lblReports
        '
        Me.lblReports.Location = New System.Drawing.Point(8, 56)
        Me.lblReports.Name = "lblReports"
        Me.lblReports.Size = New System.Drawing.Size(100, 16)
        Me.lblReports.TabIndex = 4
        Me.lblReports.Text = "Reports:"
        '
        'frmReportsLinked
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(424, 325)
        Me.Controls.Add(Me.lblReports)
        Me.Controls.Add(Me.treevwReports)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportsLinked"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DescriptionPanel As Brinolin.GUI.Controls.DescriptionPanel
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents treevwReports As System.Windows.Forms.TreeView
    Friend WithEvents lblReports As System.Windows.Forms.Label
#End Region

End Class
End Namespace
