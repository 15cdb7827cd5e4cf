Namespace GUI.OLAPControls
	Partial Public Class frmMDX
		Inherits System.Windows.Forms.Form
		Friend WithEvents pnlContent As System.Windows.Forms.Panel
		Friend WithEvents DescriptionPanel1 As Brinolin.GUI.Controls.DescriptionPanel
		Friend WithEvents cmdApply As Brinolin.GUI.Controls.CustomButton
		Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
		Friend WithEvents cmdCheckSyntax As Brinolin.GUI.Controls.CustomButton

		Private components As System.ComponentModel.IContainer

		'****************************************************************************************************
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			'****************************************************************************************************
			Try
				If disposing Then
					If Not (components Is Nothing) Then
						components.Dispose()
					End If
				End If
				MyBase.Dispose(disposing)

			Catch e As Exception
				Throw New Exception(e.Message, e)
			End Try
		End Sub
		'****************************************************************************************************
		'Windows Form Designer generated code
		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMDX))
			Me.pnlContent = New System.Windows.Forms.Panel()
			Me.DescriptionPanel1 = New Brinolin.GUI.Controls.DescriptionPanel()
			Me.cmdApply = New Brinolin.GUI.Controls.CustomButton()
			Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton()
			Me.cmdCheckSyntax = New Brinolin.GUI.Controls.CustomButton()
			Me.SuspendLayout()
			'
			'pnlContent
			'
			Me.pnlContent.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
						Or System.Windows.Forms.AnchorStyles.Left) _
						Or System.Windows.Forms.AnchorStyles.Right)
			Me.pnlContent.Location = New System.Drawing.Point(8, 56)
			Me.pnlContent.Name = "pnlContent"
			Me.pnlContent.Size = New System.Drawing.Size(696, 520)
			Me.pnlContent.TabIndex = 11
			'
			'DescriptionPanel1
			'
			Me.DescriptionPanel1.Description = "MDX Editor"
			Me.DescriptionPanel1.Dock = System.Windows.Forms.DockStyle.Top
			Me.DescriptionPanel1.ForeGradientColor = System.Drawing.Color.Tan
			Me.DescriptionPanel1.Location = New System.Drawing.Point(0, 0)
			Me.DescriptionPanel1.Name = "DescriptionPanel1"
			Me.DescriptionPanel1.Size = New System.Drawing.Size(810, 48)
			Me.DescriptionPanel1.TabIndex = 12
			'
			'cmdApply
			'
			Me.cmdApply.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
			Me.cmdApply.Location = New System.Drawing.Point(716, 60)
			Me.cmdApply.Name = "cmdApply"
			Me.cmdApply.Size = New System.Drawing.Size(92, 24)
			Me.cmdApply.TabIndex = 0
			Me.cmdApply.Text = "Apply"
			'
			'cmdCancel
			'
			Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
			Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
			Me.cmdCancel.Location = New System.Drawing.Point(716, 88)
			Me.cmdCancel.Name = "cmdCancel"
			Me.cmdCancel.Size = New System.Drawing.Size(92, 24)
			Me.cmdCancel.TabIndex = 1
			Me.cmdCancel.Text = "Close"
			'
			'cmdCheckSyntax
			'
			Me.cmdCheckSyntax.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
			Me.cmdCheckSyntax.Location = New System.Drawing.Point(714, 136)
			Me.cmdCheckSyntax.Name = "cmdCheckSyntax"
			Me.cmdCheckSyntax.Size = New System.Drawing.Size(92, 24)
			Me.cmdCheckSyntax.TabIndex = 2
			Me.cmdCheckSyntax.Text = "Check Syntax"
			'
			'frmMDX
			'
			Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
			Me.ClientSize = New System.Drawing.Size(810, 583)
			Me.Controls.Add(Me.cmdCheckSyntax)
			Me.Controls.Add(Me.cmdCancel)
			Me.Controls.Add(Me.DescriptionPanel1)
			Me.Controls.Add(Me.pnlContent)
			Me.Controls.Add(Me.cmdApply)
			Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
			Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
			Me.MaximizeBox = False
			Me.MinimizeBox = False
			Me.Name = "frmMDX"
			Me.ShowInTaskbar = False
			Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
			Me.Text = "MDX Editor"
			Me.ResumeLayout(False)

		End Sub

	End Class
End Namespace
