Partial Class frmPercentage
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
    Friend WithEvents DescriptionPanel1 As Brinolin.GUI.Controls.DescriptionPanel
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents optColumn As System.Windows.Forms.RadioButton
    Friend WithEvents optRow As System.Windows.Forms.RadioButton
    Friend WithEvents optTotal As System.Windows.Forms.RadioButton
    Friend WithEvents optNone As System.Windows.Forms.RadioButton
    Friend WithEvents lblRelation As System.Windows.Forms.Label
    Friend WithEvents cmbRelation As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DescriptionPanel1 = New Brinolin.GUI.Controls.DescriptionPanel
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.optNone = New System.Windows.Forms.RadioButton
        Me.optTotal = New System.Windows.Forms.RadioButton
        Me.optRow = New System.Windows.Forms.RadioButton
        Me.optColumn = New System.Windows.Forms.RadioButton
        Me.lblRelation = New System.Windows.Forms.Label
        Me.cmbRelation = New System.Windows.Forms.ComboBox
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionPanel1
        '
        Me.DescriptionPanel1.Description = "Add Percentage Calculation"
        Me.DescriptionPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel1.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel1.Name = "DescriptionPanel1"
        Me.DescriptionPanel1.Size = New System.Drawing.Size(274, 48)
        Me.DescriptionPanel1.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdOK.Location = New System.Drawing.Point(192, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdCancel.Location = New System.Drawing.Point(192, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optNone)
        Me.Panel1.Controls.Add(Me.optTotal)
        Me.Panel1.Controls.Add(Me.optRow)
        Me.Panel1.Controls.Add(Me.optColumn)
        Me.Panel1.Location = New System.Drawing.Point(8, 56)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(120, 112)
        Me.Panel1.TabIndex = 6
        '
        'optNone
        '
        Me.optNone.Location = New System.Drawing.Point(8, 80)
        Me.optNone.Name = "optNone"
        Me.optNone.TabIndex = 3
        Me.optNone.Text = "None"
        '
        'optTotal
        '
        Me.optTotal.Location = New System.Drawing.Point(8, 56)
        Me.optTotal.Name = "optTotal"
        Me.optTotal.TabIndex = 2
        Me.optTotal.Text = "Total"
        '
        'optRow
        '
        Me.optRow.Location = New System.Drawing.Point(8, 32)
        Me.optRow.Name = "optRow"
        Me.optRow.TabIndex = 1
        Me.optRow.Text = "Row"
        '
        'optColumn
        '
        Me.optColumn.Location = New System.Drawing.Point(8, 8)
        Me.optColumn.Name = "optColumn"
        Me.optColumn.TabIndex = 0
        Me.optColumn.Text = "Column"
        '
        'lblRelation
        '
        Me.lblRelation.Location = New System.Drawing.Point(8, 176)
        Me.lblRelation.Name = "lblRelation"
        Me.lblRelation.Size = New System.Drawing.Size(100, 16)
        Me.lblRelation.TabIndex = 7
        Me.lblRelation.Text = "In Relation To:"
        '
        'cmbRelation
        '
        Me.cmbRelation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRelation.Items.AddRange(New Object() {"Parent", "Top Member"})
        Me.cmbRelation.Location = New System.Drawing.Point(8, 200)
        Me.cmbRelation.Name = "cmbRelation"
        Me.cmbRelation.Size = New System.Drawing.Size(176, 21)
        Me.cmbRelation.TabIndex = 0
        '
        'frmPercentage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(274, 231)
        Me.Controls.Add(Me.cmbRelation)
        Me.Controls.Add(Me.lblRelation)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DescriptionPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPercentage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
