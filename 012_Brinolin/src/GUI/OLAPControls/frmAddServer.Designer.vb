Namespace GUI.OLAPControls
Partial Class frmAddServer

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
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
        Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel
        Me.optServer = New System.Windows.Forms.RadioButton
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.optLocalCube = New System.Windows.Forms.RadioButton
        Me.txtLocalCube = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.optHTTP = New System.Windows.Forms.RadioButton
        Me.txtURL = New System.Windows.Forms.TextBox
        Me.optConnectionString = New System.Windows.Forms.RadioButton
        Me.txtConnectionString = New System.Windows.Forms.TextBox
        Me.grpSecurity = New System.Windows.Forms.GroupBox
        Me.chkIntegratedSecurity = New System.Windows.Forms.CheckBox
        Me.lblUserName = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.grpSecurity.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(338, 54)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(338, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Description = "Connect To Olap Server"
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(420, 48)
        Me.DescriptionPanel.TabIndex = 8
        '
        'optServer
        '
        Me.optServer.Checked = True
        Me.optServer.Location = New System.Drawing.Point(8, 58)
        Me.optServer.Name = "optServer"
        Me.optServer.Size = New System.Drawing.Size(112, 20)
        Me.optServer.TabIndex = 0
        Me.optServer.TabStop = True
        Me.optServer.Text = "Server:"
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(124, 58)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(204, 20)
        Me.txtServer.TabIndex = 0
        Me.txtServer.Text = ""
        '
        'optLocalCube
        '
        Me.optLocalCube.Location = New System.Drawing.Point(8, 86)
        Me.optLocalCube.Name = "optLocalCube"
        Me.optLocalCube.Size = New System.Drawing.Size(112, 20)
        Me.optLocalCube.TabIndex = 1
        Me.optLocalCube.Text = "Local cube file:"
        '
        'txtLocalCube
        '
        Me.txtLocalCube.Location = New System.Drawing.Point(124, 86)
        Me.txtLocalCube.Name = "txtLocalCube"
        Me.txtLocalCube.Size = New System.Drawing.Size(176, 20)
        Me.txtLocalCube.TabIndex = 1
        Me.txtLocalCube.Text = ""
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(304, 86)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(24, 20)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = "..."
        '
        'optHTTP
        '
        Me.optHTTP.Location = New System.Drawing.Point(8, 114)
        Me.optHTTP.Name = "optHTTP"
        Me.optHTTP.Size = New System.Drawing.Size(112, 20)
        Me.optHTTP.TabIndex = 2
        Me.optHTTP.Text = "HTTP URL:"
        '
        'txtURL
        '
        Me.txtURL.Location = New System.Drawing.Point(124, 114)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(204, 20)
        Me.txtURL.TabIndex = 3
        Me.txtURL.Text = ""
        '
        'optConnectionString
        '
        Me.optConnectionString.Location = New System.Drawing.Point(8, 142)
        Me.optConnectionString.Name = "optConnectionString"
        Me.optConnectionString.Size = New System.Drawing.Size(112, 20)
        Me.optConnectionString.TabIndex = 3
        Me.optConnectionString.Text = "Connection string:"
        '
        'txtConnectionString
        '
        Me.txtConnectionString.Location = New System.Drawing.Point(124, 142)
        Me.txtConnectionString.Name = "txtConnectionString"
        Me.txtConnectionString.Size = New System.Drawing.Size(204, 20)
        Me.txtConnectionString.TabIndex = 4
        Me.txtConnectionString.Text = ""
        '
        'grpSecurity
        '
        Me.grpSecurity.Controls.Add(Me.chkIntegratedSecurity)
        Me.grpSecurity.Controls.Add(Me.lblUserName)
        Me.grpSecurity.Controls.Add(Me.txtUserName)
        Me.grpSecurity.Controls.Add(Me.lblPassword)
        Me.grpSecurity.Controls.Add(Me.txtPassword)
        Me.grpSecurity.Location = New System.Drawing.Point(8, 174)
        Me.grpSecurity.Name = "grpSecurity"
        Me.grpSecurity.Size = New System.Drawing.Size(320, 100)
        Me.grpSecurity.TabIndex = 5
        Me.grpSecurity.TabStop = False
        Me.grpSecurity.Text = "Security"
        '
        'chkIntegratedSecurity
        '
        Me.chkIntegratedSecurity.Checked = True
        Me.chkIntegratedSecurity.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIntegratedSecurity.Location = New System.Drawing.Point(8, 18)
        Me.chkIntegratedSecurity.Name = "chkIntegratedSecurity"
        Me.chkIntegratedSecurity.Size = New System.Drawing.Size(200, 20)
        Me.chkIntegratedSecurity.TabIndex = 0
        Me.chkIntegratedSecurity.Text = "Use integrated security"
        '
        'lblUserName
        '
        Me.lblUserName.Location = New System.Drawing.Point(8, 46)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(100, 16)
        Me.lblUserName.TabIndex = 1
        Me.lblUserName.Text = "User name:"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(112, 44)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(196, 20)
        Me.txtUserName.TabIndex = 2
        Me.txtUserName.Text = ""
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(8, 72)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(100, 16)
        Me.lblPassword.TabIndex = 3
        Me.lblPassword.Text = "Password:"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(112, 70)
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(196, 20)
        Me.txtPassword.TabIndex = 4
        Me.txtPassword.Text = ""
        '
        'frmAddServer
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(420, 282)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Controls.Add(Me.optServer)
        Me.Controls.Add(Me.txtServer)
        Me.Controls.Add(Me.optLocalCube)
        Me.Controls.Add(Me.txtLocalCube)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.optHTTP)
        Me.Controls.Add(Me.txtURL)
        Me.Controls.Add(Me.optConnectionString)
        Me.Controls.Add(Me.txtConnectionString)
        Me.Controls.Add(Me.grpSecurity)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddServer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.grpSecurity.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents DescriptionPanel As Brinolin.GUI.Controls.DescriptionPanel
    Friend WithEvents optServer As System.Windows.Forms.RadioButton
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Public WithEvents optLocalCube As System.Windows.Forms.RadioButton
    Public WithEvents txtLocalCube As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents optHTTP As System.Windows.Forms.RadioButton
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents optConnectionString As System.Windows.Forms.RadioButton
    Friend WithEvents txtConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents grpSecurity As System.Windows.Forms.GroupBox
    Friend WithEvents chkIntegratedSecurity As System.Windows.Forms.CheckBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
End Class
End Namespace
