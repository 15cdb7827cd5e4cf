Partial Public Class frmInputbox
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As CustomButton
    Friend WithEvents cmdOK As CustomButton
    Friend WithEvents DescriptionPanel1 As Brinolin.GUI.Controls.DescriptionPanel

    'Form overrides dispose to clean up the component list.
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

        End Try

    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.DescriptionPanel1 = New Brinolin.GUI.Controls.DescriptionPanel
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(8, 56)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(216, 16)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Label1"
        '
        'txtName
        '
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtName.Location = New System.Drawing.Point(8, 80)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(224, 20)
        Me.txtName.TabIndex = 3
        Me.txtName.Text = ""
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(264, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 23
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdOK.Location = New System.Drawing.Point(264, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 22
        Me.cmdOK.Text = "OK"
        '
        'DescriptionPanel1
        '
        Me.DescriptionPanel1.Description = Nothing
        Me.DescriptionPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel1.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel1.Name = "DescriptionPanel1"
        Me.DescriptionPanel1.Size = New System.Drawing.Size(346, 48)
        Me.DescriptionPanel1.TabIndex = 24
        '
        'frmInputbox
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(346, 111)
        Me.Controls.Add(Me.DescriptionPanel1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInputbox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
