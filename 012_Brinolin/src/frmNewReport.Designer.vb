Partial Class frmNewReport
    Inherits System.Windows.Forms.Form

#Region "Component Designer generated code"

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents DescriptionPanel As GUI.Controls.DescriptionPanel
    Friend WithEvents cmdOK As GUI.Controls.CustomButton
    Friend WithEvents cmdCancel As GUI.Controls.CustomButton
    Friend WithEvents lblCubes As System.Windows.Forms.Label
    Friend WithEvents lblReportType As System.Windows.Forms.Label
    Friend WithEvents cmbContent As System.Windows.Forms.ComboBox
    Private components As System.ComponentModel.IContainer
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents flxCubes As C1.Win.C1FlexGrid.C1FlexGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmNewReport))
        Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.lblCubes = New System.Windows.Forms.Label
        Me.lblReportType = New System.Windows.Forms.Label
        Me.cmbContent = New System.Windows.Forms.ComboBox
        Me.flxCubes = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.flxCubes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Description = "Create New Report"
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(560, 48)
        Me.DescriptionPanel.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(478, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(478, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        '
        'lblCubes
        '
        Me.lblCubes.Location = New System.Drawing.Point(8, 56)
        Me.lblCubes.Name = "lblCubes"
        Me.lblCubes.Size = New System.Drawing.Size(100, 16)
        Me.lblCubes.TabIndex = 3
        Me.lblCubes.Text = "Cubes:"
        '
        'lblReportType
        '
        Me.lblReportType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReportType.Location = New System.Drawing.Point(8, 278)
        Me.lblReportType.Name = "lblReportType"
        Me.lblReportType.Size = New System.Drawing.Size(234, 16)
        Me.lblReportType.TabIndex = 4
        Me.lblReportType.Text = "Report Type:"
        '
        'cmbContent
        '
        Me.cmbContent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbContent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbContent.Location = New System.Drawing.Point(8, 302)
        Me.cmbContent.Name = "cmbContent"
        Me.cmbContent.Size = New System.Drawing.Size(342, 21)
        Me.cmbContent.TabIndex = 1
        '
        'flxCubes
        '
        Me.flxCubes.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flxCubes.AllowEditing = False
        Me.flxCubes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flxCubes.BackColor = System.Drawing.SystemColors.Window
        Me.flxCubes.ColumnInfo = "3,0,0,0,0,85,Columns:"
        Me.flxCubes.ExtendLastCol = True
        Me.flxCubes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.flxCubes.Location = New System.Drawing.Point(8, 80)
        Me.flxCubes.Name = "flxCubes"
        Me.flxCubes.Rows.Count = 1
        Me.flxCubes.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.flxCubes.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always
        Me.flxCubes.Size = New System.Drawing.Size(456, 190)
        Me.flxCubes.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("")
        Me.flxCubes.TabIndex = 0
        '
        'imgList
        '
        Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmNewReport
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(560, 333)
        Me.Controls.Add(Me.flxCubes)
        Me.Controls.Add(Me.cmbContent)
        Me.Controls.Add(Me.lblReportType)
        Me.Controls.Add(Me.lblCubes)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNewReport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        CType(Me.flxCubes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
