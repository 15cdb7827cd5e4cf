Namespace GUI.OLAPControls
	Partial Class Report

#Region " Component Designer generated code "

		'Report overrides dispose to clean up the component list.
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			Try
				If disposing Then
					If Not (components Is Nothing) Then
						components.Dispose()
					End If
				End If
				MyBase.Dispose(disposing)
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally

			End Try
		End Sub

		'Required by the Windows Form Designer
		Private components As System.ComponentModel.IContainer

		Friend WithEvents pnlTitleBar As ReportTitlebar
		Public WithEvents OlapDataContainer As OLAPDataContainer
		Friend WithEvents txtTitle As System.Windows.Forms.TextBox

		'NOTE: The following procedure is required by the Windows Form Designer
		'It can be modified using the Windows Form Designer.  
		'Do not modify it using the code editor.
		Private Sub InitializeComponent()
			Me.pnlTitleBar = New Brinolin.GUI.OLAPControls.ReportTitlebar
			Me.txtTitle = New System.Windows.Forms.TextBox
			Me.OlapDataContainer = New Brinolin.GUI.OLAPControls.OLAPDataContainer
			Me.pnlTitleBar.SuspendLayout()
			Me.SuspendLayout()
			'
			'pnlTitleBar
			'
			Me.pnlTitleBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			   Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.pnlTitleBar.BackColor = System.Drawing.Color.Gainsboro
			Me.pnlTitleBar.Controls.Add(Me.txtTitle)
			Me.pnlTitleBar.Location = New System.Drawing.Point(2, 2)
			Me.pnlTitleBar.Name = "pnlTitleBar"
			Me.pnlTitleBar.Report = Nothing
			Me.pnlTitleBar.Size = New System.Drawing.Size(292, 22)
			Me.pnlTitleBar.TabIndex = 0
			'
			'txtTitle
			'
			Me.txtTitle.BorderStyle = System.Windows.Forms.BorderStyle.None
			Me.txtTitle.Dock = System.Windows.Forms.DockStyle.Fill
			Me.txtTitle.Location = New System.Drawing.Point(0, 0)
			Me.txtTitle.Multiline = True
			Me.txtTitle.Name = "txtTitle"
			Me.txtTitle.Size = New System.Drawing.Size(292, 22)
			Me.txtTitle.TabIndex = 0
			Me.txtTitle.Text = ""
			Me.txtTitle.Visible = False
			'
			'OlapDataContainer
			'
			Me.OlapDataContainer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			   Or CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)), System.Windows.Forms.AnchorStyles)
			Me.OlapDataContainer.Font = New System.Drawing.Font("Arial", 12.0!)
			Me.OlapDataContainer.IsError = False
			Me.OlapDataContainer.Location = New System.Drawing.Point(4, 28)
			Me.OlapDataContainer.Message = "No Data Has Been Retrieved"
			Me.OlapDataContainer.Name = "OlapDataContainer"
			Me.OlapDataContainer.OLAPContent = Brinolin.OLAP.Constants.OLAPConstants.OLAPContent.None
			Me.OlapDataContainer.Size = New System.Drawing.Size(288, 200)
			Me.OlapDataContainer.TabIndex = 1
			'
			'Report
			'
			Me.AllowDrop = True
			Me.BackColor = System.Drawing.Color.Gainsboro
			Me.Controls.Add(Me.OlapDataContainer)
			Me.Controls.Add(Me.pnlTitleBar)
			Me.Name = "Report"
			Me.Size = New System.Drawing.Size(296, 232)
			Me.pnlTitleBar.ResumeLayout(False)
			Me.ResumeLayout(False)

		End Sub

#End Region

	End Class
End Namespace
