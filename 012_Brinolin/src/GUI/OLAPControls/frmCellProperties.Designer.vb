Namespace GUI.OLAPControls
Partial Class frmCellProperties

#Region " Dispose "
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel
        Me.grid = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Location = New System.Drawing.Point(328, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "Close"
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Description = "Cell Properties"
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(410, 48)
        Me.DescriptionPanel.TabIndex = 2
        '
        'grid
        '
        Me.grid.AllowEditing = False
        Me.grid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid.BackColor = System.Drawing.SystemColors.Window
        Me.grid.ExtendLastCol = True
        Me.grid.Location = New System.Drawing.Point(8, 56)
        Me.grid.Name = "grid"
        Me.grid.Size = New System.Drawing.Size(312, 200)
        Me.grid.TabIndex = 0
        '
        'frmCellProperties
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(410, 263)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCellProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents DescriptionPanel As Brinolin.GUI.Controls.DescriptionPanel
    Friend WithEvents grid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
End Namespace
