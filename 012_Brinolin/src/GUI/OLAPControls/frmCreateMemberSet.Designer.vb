Namespace GUI.OLAPControls
Partial Public Class frmCreateMemberSet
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

    Friend WithEvents DescriptionPanel1 As Brinolin.GUI.Controls.DescriptionPanel
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdCreateSet As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents tabNamedSet As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents pnlExpression As System.Windows.Forms.Panel
    Friend WithEvents lblExpression As System.Windows.Forms.Label
    Friend WithEvents txtNamedSet As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCreateMemberSet))
        Me.DescriptionPanel1 = New Brinolin.GUI.Controls.DescriptionPanel
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.cmdCreateSet = New Brinolin.GUI.Controls.CustomButton
        Me.tabNamedSet = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.pnlExpression = New System.Windows.Forms.Panel
        Me.lblExpression = New System.Windows.Forms.Label
        Me.txtNamedSet = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tabNamedSet.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionPanel1
        '
        Me.DescriptionPanel1.Description = "New Named Selection"
        Me.DescriptionPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel1.ForeGradientColor = System.Drawing.Color.Tan
        Me.DescriptionPanel1.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel1.Name = "DescriptionPanel1"
        Me.DescriptionPanel1.Size = New System.Drawing.Size(744, 48)
        Me.DescriptionPanel1.TabIndex = 0
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(648, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdOK.Location = New System.Drawing.Point(648, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(88, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'cmdCreateSet
        '
        Me.cmdCreateSet.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdCreateSet.Location = New System.Drawing.Point(648, 132)
        Me.cmdCreateSet.Name = "cmdCreateSet"
        Me.cmdCreateSet.Size = New System.Drawing.Size(88, 24)
        Me.cmdCreateSet.TabIndex = 3
        Me.cmdCreateSet.Text = "Create Set"
        '
        'tabNamedSet
        '
        Me.tabNamedSet.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabNamedSet.Controls.Add(Me.TabPage1)
        Me.tabNamedSet.Controls.Add(Me.TabPage2)
        Me.tabNamedSet.Location = New System.Drawing.Point(8, 56)
        Me.tabNamedSet.Name = "tabNamedSet"
        Me.tabNamedSet.SelectedIndex = 0
        Me.tabNamedSet.Size = New System.Drawing.Size(632, 480)
        Me.tabNamedSet.TabIndex = 4
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.pnlExpression)
        Me.TabPage1.Controls.Add(Me.lblExpression)
        Me.TabPage1.Controls.Add(Me.txtNamedSet)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(624, 454)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "User defined"
        '
        'pnlExpression
        '
        Me.pnlExpression.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.pnlExpression.Location = New System.Drawing.Point(8, 84)
        Me.pnlExpression.Name = "pnlExpression"
        Me.pnlExpression.Size = New System.Drawing.Size(608, 364)
        Me.pnlExpression.TabIndex = 25
        '
        'lblExpression
        '
        Me.lblExpression.Location = New System.Drawing.Point(8, 64)
        Me.lblExpression.Name = "lblExpression"
        Me.lblExpression.Size = New System.Drawing.Size(100, 16)
        Me.lblExpression.TabIndex = 24
        Me.lblExpression.Text = "Expression:"
        '
        'txtNamedSet
        '
        Me.txtNamedSet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNamedSet.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNamedSet.Location = New System.Drawing.Point(8, 32)
        Me.txtNamedSet.Name = "txtNamedSet"
        Me.txtNamedSet.Size = New System.Drawing.Size(438, 20)
        Me.txtNamedSet.TabIndex = 22
        Me.txtNamedSet.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Selection Name:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(624, 454)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Predefined"
        '
        'Panel1
        '
        Me.Panel1.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(608, 440)
        Me.Panel1.TabIndex = 26
        '
        'frmCreateMemberSet
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(744, 541)
        Me.Controls.Add(Me.tabNamedSet)
        Me.Controls.Add(Me.cmdCreateSet)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DescriptionPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmCreateMemberSet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.tabNamedSet.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
