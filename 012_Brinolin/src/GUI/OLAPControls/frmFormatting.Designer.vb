Namespace GUI.OLAPControls
Partial Class frmFormatting
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message, ex)
        Finally

        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbColorObject As System.Windows.Forms.ComboBox
    Friend WithEvents chkShading As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdClose As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdApply As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdFont As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdReset As Brinolin.GUI.Controls.CustomButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbColorObject = New System.Windows.Forms.ComboBox
        Me.chkShading = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdClose = New Brinolin.GUI.Controls.CustomButton
        Me.cmdApply = New Brinolin.GUI.Controls.CustomButton
        Me.cmdFont = New Brinolin.GUI.Controls.CustomButton
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.cmdReset = New Brinolin.GUI.Controls.CustomButton
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Background Color 1:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(312, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Foreground Color:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(160, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Background Color 2:"
        '
        'cmbColorObject
        '
        Me.cmbColorObject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColorObject.Items.AddRange(New Object() {"Bar Chart", "Data", "Member", "Selection", "Selected Member"})
        Me.cmbColorObject.Location = New System.Drawing.Point(16, 54)
        Me.cmbColorObject.Name = "cmbColorObject"
        Me.cmbColorObject.Size = New System.Drawing.Size(121, 21)
        Me.cmbColorObject.TabIndex = 0
        '
        'chkShading
        '
        Me.chkShading.Location = New System.Drawing.Point(16, 144)
        Me.chkShading.Name = "chkShading"
        Me.chkShading.Size = New System.Drawing.Size(96, 16)
        Me.chkShading.TabIndex = 9
        Me.chkShading.Text = "Uneven Rows"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(160, 176)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 16)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Background Color 2:"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 176)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Background Color 1:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(312, 176)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 16)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Foreground Color:"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(448, 82)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(78, 24)
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Text = "Cancel"
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(448, 110)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(78, 24)
        Me.cmdApply.TabIndex = 2
        Me.cmdApply.Text = "Apply"
        '
        'cmdFont
        '
        Me.cmdFont.Location = New System.Drawing.Point(16, 232)
        Me.cmdFont.Name = "cmdFont"
        Me.cmdFont.Size = New System.Drawing.Size(78, 24)
        Me.cmdFont.TabIndex = 1
        Me.cmdFont.Text = "Font..."
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(448, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 13
        Me.cmdOK.Text = "OK"
        '
        'cmdReset
        '
        Me.cmdReset.Location = New System.Drawing.Point(448, 152)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(78, 24)
        Me.cmdReset.TabIndex = 14
        Me.cmdReset.Text = "Reset"
        '
        'frmFormatting
        '
        Me.AcceptButton = Me.cmdApply
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(530, 263)
        Me.Controls.Add(Me.cmdReset)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdFont)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chkShading)
        Me.Controls.Add(Me.cmbColorObject)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFormatting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
