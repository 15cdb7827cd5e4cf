Partial Public Class frmFormulaEditor
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblFormulaName As System.Windows.Forms.Label
    Friend WithEvents txtFormulaName As System.Windows.Forms.TextBox
    Friend WithEvents lblFormula As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents lblFormulaCategory As System.Windows.Forms.Label
    Friend WithEvents cmbFormulaCategory As System.Windows.Forms.ComboBox
    Friend WithEvents chkAdvanced As System.Windows.Forms.CheckBox
    Friend WithEvents pnlContent As System.Windows.Forms.Panel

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFormulaEditor))
        Me.lblFormulaName = New System.Windows.Forms.Label
        Me.txtFormulaName = New System.Windows.Forms.TextBox
        Me.lblFormula = New System.Windows.Forms.Label
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.lblFormulaCategory = New System.Windows.Forms.Label
        Me.cmbFormulaCategory = New System.Windows.Forms.ComboBox
        Me.chkAdvanced = New System.Windows.Forms.CheckBox
        Me.pnlContent = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'lblFormulaName
        '
        Me.lblFormulaName.Location = New System.Drawing.Point(8, 120)
        Me.lblFormulaName.Name = "lblFormulaName"
        Me.lblFormulaName.Size = New System.Drawing.Size(128, 16)
        Me.lblFormulaName.TabIndex = 0
        Me.lblFormulaName.Text = "Function Name:"
        '
        'txtFormulaName
        '
        Me.txtFormulaName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFormulaName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFormulaName.Location = New System.Drawing.Point(8, 144)
        Me.txtFormulaName.Name = "txtFormulaName"
        Me.txtFormulaName.Size = New System.Drawing.Size(336, 20)
        Me.txtFormulaName.TabIndex = 1
        Me.txtFormulaName.Text = ""
        '
        'lblFormula
        '
        Me.lblFormula.Location = New System.Drawing.Point(8, 176)
        Me.lblFormula.Name = "lblFormula"
        Me.lblFormula.Size = New System.Drawing.Size(128, 16)
        Me.lblFormula.TabIndex = 6
        Me.lblFormula.Text = "Function:"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(544, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(544, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        '
        'lblFormulaCategory
        '
        Me.lblFormulaCategory.Location = New System.Drawing.Point(8, 64)
        Me.lblFormulaCategory.Name = "lblFormulaCategory"
        Me.lblFormulaCategory.Size = New System.Drawing.Size(128, 16)
        Me.lblFormulaCategory.TabIndex = 18
        Me.lblFormulaCategory.Text = "Function Category:"
        '
        'cmbFormulaCategory
        '
        Me.cmbFormulaCategory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFormulaCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFormulaCategory.Location = New System.Drawing.Point(8, 88)
        Me.cmbFormulaCategory.Name = "cmbFormulaCategory"
        Me.cmbFormulaCategory.Size = New System.Drawing.Size(336, 21)
        Me.cmbFormulaCategory.TabIndex = 0
        '
        'chkAdvanced
        '
        Me.chkAdvanced.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAdvanced.Location = New System.Drawing.Point(360, 88)
        Me.chkAdvanced.Name = "chkAdvanced"
        Me.chkAdvanced.TabIndex = 21
        Me.chkAdvanced.Text = "Advanced"
        '
        'pnlContent
        '
        Me.pnlContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlContent.Location = New System.Drawing.Point(8, 200)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(496, 224)
        Me.pnlContent.TabIndex = 22
        '
        'frmFormulaEditor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(624, 429)
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.chkAdvanced)
        Me.Controls.Add(Me.cmbFormulaCategory)
        Me.Controls.Add(Me.lblFormulaCategory)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblFormula)
        Me.Controls.Add(Me.txtFormulaName)
        Me.Controls.Add(Me.lblFormulaName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmFormulaEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub

End Class
