Namespace GUI.OLAPControls

Partial Class frmOLAPSlider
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

	Friend WithEvents DescriptionPanel As Brinolin.GUI.Controls.DescriptionPanel
	Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
	Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents txtMinimum As System.Windows.Forms.TextBox
	Friend WithEvents lblMaximum As System.Windows.Forms.Label
	Friend WithEvents chkLockMin As System.Windows.Forms.CheckBox
	Friend WithEvents chkLockMax As System.Windows.Forms.CheckBox
	Friend WithEvents txtMaximum As System.Windows.Forms.TextBox

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtMinimum = New System.Windows.Forms.TextBox
        Me.txtMaximum = New System.Windows.Forms.TextBox
        Me.lblMaximum = New System.Windows.Forms.Label
        Me.chkLockMin = New System.Windows.Forms.CheckBox
        Me.chkLockMax = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Description = "Slider Options"
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(408, 48)
        Me.DescriptionPanel.TabIndex = 0
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(326, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(326, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Minimum Value:"
        '
        'txtMinimum
        '
        Me.txtMinimum.Location = New System.Drawing.Point(8, 96)
        Me.txtMinimum.Name = "txtMinimum"
        Me.txtMinimum.Size = New System.Drawing.Size(152, 20)
        Me.txtMinimum.TabIndex = 0
        Me.txtMinimum.Text = ""
        '
        'txtMaximum
        '
        Me.txtMaximum.Location = New System.Drawing.Point(8, 152)
        Me.txtMaximum.Name = "txtMaximum"
        Me.txtMaximum.Size = New System.Drawing.Size(152, 20)
        Me.txtMaximum.TabIndex = 2
        Me.txtMaximum.Text = ""
        '
        'lblMaximum
        '
        Me.lblMaximum.Location = New System.Drawing.Point(8, 128)
        Me.lblMaximum.Name = "lblMaximum"
        Me.lblMaximum.Size = New System.Drawing.Size(100, 16)
        Me.lblMaximum.TabIndex = 7
        Me.lblMaximum.Text = "Maximum Value:"
        '
        'chkLockMin
        '
        Me.chkLockMin.Location = New System.Drawing.Point(176, 96)
        Me.chkLockMin.Name = "chkLockMin"
        Me.chkLockMin.Size = New System.Drawing.Size(128, 24)
        Me.chkLockMin.TabIndex = 1
        Me.chkLockMin.Text = "Lock Minimum Value"
        '
        'chkLockMax
        '
        Me.chkLockMax.Location = New System.Drawing.Point(176, 152)
        Me.chkLockMax.Name = "chkLockMax"
        Me.chkLockMax.Size = New System.Drawing.Size(136, 24)
        Me.chkLockMax.TabIndex = 3
        Me.chkLockMax.Text = "Lock Maximum Value"
        '
        'frmOLAPSlider
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(408, 181)
        Me.Controls.Add(Me.chkLockMax)
        Me.Controls.Add(Me.chkLockMin)
        Me.Controls.Add(Me.txtMaximum)
        Me.Controls.Add(Me.txtMinimum)
        Me.Controls.Add(Me.lblMaximum)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOLAPSlider"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
