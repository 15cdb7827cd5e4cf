Partial Class frmList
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
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents cmbItems As System.Windows.Forms.ComboBox
    Friend WithEvents DescriptionPanel1 As Brinolin.GUI.Controls.DescriptionPanel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.lblText = New System.Windows.Forms.Label
        Me.cmbItems = New System.Windows.Forms.ComboBox
        Me.DescriptionPanel1 = New Brinolin.GUI.Controls.DescriptionPanel
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(230, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(230, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'lblText
        '
        Me.lblText.Location = New System.Drawing.Point(8, 56)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(136, 16)
        Me.lblText.TabIndex = 18
        Me.lblText.Text = "Cubes:"
        '
        'cmbItems
        '
        Me.cmbItems.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItems.Location = New System.Drawing.Point(8, 80)
        Me.cmbItems.Name = "cmbItems"
        Me.cmbItems.Size = New System.Drawing.Size(208, 21)
        Me.cmbItems.TabIndex = 0
        '
        'DescriptionPanel1
        '
        Me.DescriptionPanel1.Description = "Create a report based on a cube"
        Me.DescriptionPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel1.ForeGradientColor = System.Drawing.Color.Tan
        Me.DescriptionPanel1.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel1.Name = "DescriptionPanel1"
        Me.DescriptionPanel1.Size = New System.Drawing.Size(312, 48)
        Me.DescriptionPanel1.TabIndex = 20
        '
        'frmList
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(312, 111)
        Me.Controls.Add(Me.DescriptionPanel1)
        Me.Controls.Add(Me.cmbItems)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub

End Class
