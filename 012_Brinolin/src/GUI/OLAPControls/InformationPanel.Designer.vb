Namespace GUI.OLAPControls
Partial Class InformationPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents picServer As System.Windows.Forms.PictureBox
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents lblDB As System.Windows.Forms.Label
    Friend WithEvents picDB As System.Windows.Forms.PictureBox
    Friend WithEvents lblCube As System.Windows.Forms.Label
    Friend WithEvents picCube As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(InformationPanel))
        Me.picServer = New System.Windows.Forms.PictureBox
        Me.lblServer = New System.Windows.Forms.Label
        Me.lblDB = New System.Windows.Forms.Label
        Me.picDB = New System.Windows.Forms.PictureBox
        Me.lblCube = New System.Windows.Forms.Label
        Me.picCube = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'picServer
        '
        Me.picServer.Image = CType(resources.GetObject("picServer.Image"), System.Drawing.Image)
        Me.picServer.Location = New System.Drawing.Point(0, 2)
        Me.picServer.Name = "picServer"
        Me.picServer.Size = New System.Drawing.Size(16, 16)
        Me.picServer.TabIndex = 0
        Me.picServer.TabStop = False
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(16, 2)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(100, 16)
        Me.lblServer.TabIndex = 1
        Me.lblServer.Text = "localhost"
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDB
        '
        Me.lblDB.Location = New System.Drawing.Point(174, 2)
        Me.lblDB.Name = "lblDB"
        Me.lblDB.Size = New System.Drawing.Size(100, 16)
        Me.lblDB.TabIndex = 3
        Me.lblDB.Text = "localhost"
        Me.lblDB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picDB
        '
        Me.picDB.Image = CType(resources.GetObject("picDB.Image"), System.Drawing.Image)
        Me.picDB.Location = New System.Drawing.Point(158, 2)
        Me.picDB.Name = "picDB"
        Me.picDB.Size = New System.Drawing.Size(16, 16)
        Me.picDB.TabIndex = 2
        Me.picDB.TabStop = False
        '
        'lblCube
        '
        Me.lblCube.Location = New System.Drawing.Point(352, 2)
        Me.lblCube.Name = "lblCube"
        Me.lblCube.Size = New System.Drawing.Size(176, 16)
        Me.lblCube.TabIndex = 5
        Me.lblCube.Text = "localhost"
        Me.lblCube.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picCube
        '
        Me.picCube.Image = CType(resources.GetObject("picCube.Image"), System.Drawing.Image)
        Me.picCube.Location = New System.Drawing.Point(336, 2)
        Me.picCube.Name = "picCube"
        Me.picCube.Size = New System.Drawing.Size(16, 16)
        Me.picCube.TabIndex = 4
        Me.picCube.TabStop = False
        '
        'InformationPanel
        '
        Me.Controls.Add(Me.lblCube)
        Me.Controls.Add(Me.picCube)
        Me.Controls.Add(Me.lblDB)
        Me.Controls.Add(Me.picDB)
        Me.Controls.Add(Me.lblServer)
        Me.Controls.Add(Me.picServer)
        Me.Name = "InformationPanel"
        Me.Size = New System.Drawing.Size(864, 20)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
