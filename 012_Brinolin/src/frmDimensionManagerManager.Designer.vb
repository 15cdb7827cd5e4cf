Partial Class frmDimensionManagerManager
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
    Friend WithEvents cmdCancel As GUI.Controls.CustomButton
    Friend WithEvents cmdOK As GUI.Controls.CustomButton
    Friend WithEvents DescriptionPanel1 As GUI.Controls.DescriptionPanel
    Friend WithEvents lblDimensions As System.Windows.Forms.Label
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.DescriptionPanel1 = New Brinolin.GUI.Controls.DescriptionPanel
        Me.pnlContent = New System.Windows.Forms.Panel
        Me.lblDimensions = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(462, 84)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 24)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(462, 56)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(88, 24)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        '
        'DescriptionPanel1
        '
        Me.DescriptionPanel1.Description = "Manage Dimensions"
        Me.DescriptionPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel1.ForeGradientColor = System.Drawing.Color.Tan
        Me.DescriptionPanel1.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel1.Name = "DescriptionPanel1"
        Me.DescriptionPanel1.Size = New System.Drawing.Size(554, 48)
        Me.DescriptionPanel1.TabIndex = 3
        '
        'pnlContent
        '
        Me.pnlContent.Location = New System.Drawing.Point(8, 88)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(440, 272)
        Me.pnlContent.TabIndex = 6
        '
        'lblDimensions
        '
        Me.lblDimensions.Location = New System.Drawing.Point(8, 64)
        Me.lblDimensions.Name = "lblDimensions"
        Me.lblDimensions.Size = New System.Drawing.Size(100, 16)
        Me.lblDimensions.TabIndex = 7
        Me.lblDimensions.Text = "Dimensions:"
        '
        'frmDimensionManagerManager
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(554, 367)
        Me.Controls.Add(Me.lblDimensions)
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DescriptionPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDimensionManagerManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
