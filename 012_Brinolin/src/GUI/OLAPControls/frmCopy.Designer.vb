Namespace GUI.OLAPControls

	Partial Class frmCopy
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

		Friend WithEvents cmbCopyAs As System.Windows.Forms.ComboBox
		Friend WithEvents lblCopyAs As System.Windows.Forms.Label
		Friend WithEvents chkSaveToFile As System.Windows.Forms.CheckBox
		Friend WithEvents chkCopyEntire As System.Windows.Forms.CheckBox
		Friend WithEvents DescriptionPanel As Brinolin.GUI.Controls.DescriptionPanel
		Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
		Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton

		'NOTE: The following procedure is required by the Windows Form Designer
		'It can be modified using the Windows Form Designer.  
		'Do not modify it using the code editor.
		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Me.cmbCopyAs = New System.Windows.Forms.ComboBox
			Me.lblCopyAs = New System.Windows.Forms.Label
			Me.chkSaveToFile = New System.Windows.Forms.CheckBox
			Me.chkCopyEntire = New System.Windows.Forms.CheckBox
			Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel
			Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
			Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
			Me.SuspendLayout()
			'
			'cmbCopyAs
			'
			Me.cmbCopyAs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
			Me.cmbCopyAs.Items.AddRange(New Object() {"Comma Separated", "HTML Table", "XML", "Tab Separated"})
			Me.cmbCopyAs.Location = New System.Drawing.Point(8, 80)
			Me.cmbCopyAs.Name = "cmbCopyAs"
			Me.cmbCopyAs.Size = New System.Drawing.Size(256, 21)
			Me.cmbCopyAs.TabIndex = 0
			'
			'lblCopyAs
			'
			Me.lblCopyAs.Location = New System.Drawing.Point(8, 56)
			Me.lblCopyAs.Name = "lblCopyAs"
			Me.lblCopyAs.Size = New System.Drawing.Size(112, 16)
			Me.lblCopyAs.TabIndex = 3
			Me.lblCopyAs.Text = "Format:"
			'
			'chkSaveToFile
			'
			Me.chkSaveToFile.Location = New System.Drawing.Point(8, 124)
			Me.chkSaveToFile.Name = "chkSaveToFile"
			Me.chkSaveToFile.Size = New System.Drawing.Size(88, 16)
			Me.chkSaveToFile.TabIndex = 1
			Me.chkSaveToFile.Text = "Save to file"
			'
			'chkCopyEntire
			'
			Me.chkCopyEntire.Location = New System.Drawing.Point(120, 120)
			Me.chkCopyEntire.Name = "chkCopyEntire"
			Me.chkCopyEntire.Size = New System.Drawing.Size(152, 24)
			Me.chkCopyEntire.TabIndex = 2
			Me.chkCopyEntire.Text = "Copy all data"
			'
			'DescriptionPanel
			'
			Me.DescriptionPanel.Description = "Copy Report"
			Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
			Me.DescriptionPanel.ForeGradientColor = System.Drawing.Color.Tan
			Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
			Me.DescriptionPanel.Name = "DescriptionPanel"
			Me.DescriptionPanel.Size = New System.Drawing.Size(362, 48)
			Me.DescriptionPanel.TabIndex = 6
			'
			'cmdOK
			'
			Me.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
			Me.cmdOK.Location = New System.Drawing.Point(280, 54)
			Me.cmdOK.Name = "cmdOK"
			Me.cmdOK.Size = New System.Drawing.Size(78, 24)
			Me.cmdOK.TabIndex = 3
			Me.cmdOK.Text = "Copy"
			'
			'cmdCancel
			'
			Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
			Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
			Me.cmdCancel.Location = New System.Drawing.Point(280, 82)
			Me.cmdCancel.Name = "cmdCancel"
			Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
			Me.cmdCancel.TabIndex = 4
			Me.cmdCancel.Text = "Close"
			'
			'frmCopy
			'
			Me.AcceptButton = Me.cmdOK
			Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
			Me.CancelButton = Me.cmdCancel
			Me.ClientSize = New System.Drawing.Size(362, 151)
			Me.Controls.Add(Me.cmdCancel)
			Me.Controls.Add(Me.DescriptionPanel)
			Me.Controls.Add(Me.chkCopyEntire)
			Me.Controls.Add(Me.chkSaveToFile)
			Me.Controls.Add(Me.lblCopyAs)
			Me.Controls.Add(Me.cmbCopyAs)
			Me.Controls.Add(Me.cmdOK)
			Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
			Me.MaximizeBox = False
			Me.MinimizeBox = False
			Me.Name = "frmCopy"
			Me.ShowInTaskbar = False
			Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
			Me.Text = "Claudia 2005"
			Me.ResumeLayout(False)

		End Sub

	End Class

End Namespace
