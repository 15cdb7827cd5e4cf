Namespace GUI.OLAPControls
Partial Class ClaudiaWinHelper
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlText As System.Windows.Forms.Panel
    Friend WithEvents lnkOpenProject As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkConnectToServer As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkCreateReport As System.Windows.Forms.LinkLabel
    Friend WithEvents chkDoNotShowAgain As System.Windows.Forms.CheckBox
    Friend WithEvents lnklblWatchEducationMovie As System.Windows.Forms.LinkLabel

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.lnklblWatchEducationMovie = New System.Windows.Forms.LinkLabel
        Me.chkDoNotShowAgain = New System.Windows.Forms.CheckBox
        Me.lnkConnectToServer = New System.Windows.Forms.LinkLabel
        Me.lnkCreateReport = New System.Windows.Forms.LinkLabel
        Me.lnkOpenProject = New System.Windows.Forms.LinkLabel
        Me.pnlText = New System.Windows.Forms.Panel
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.Snow
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMain.Controls.Add(Me.lnklblWatchEducationMovie)
        Me.pnlMain.Controls.Add(Me.chkDoNotShowAgain)
        Me.pnlMain.Controls.Add(Me.lnkConnectToServer)
        Me.pnlMain.Controls.Add(Me.lnkCreateReport)
        Me.pnlMain.Controls.Add(Me.lnkOpenProject)
        Me.pnlMain.Controls.Add(Me.pnlText)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(392, 344)
        Me.pnlMain.TabIndex = 0
        '
        'lnklblWatchEducationMovie
        '
        Me.lnklblWatchEducationMovie.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnklblWatchEducationMovie.BackColor = System.Drawing.Color.Transparent
        Me.lnklblWatchEducationMovie.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblWatchEducationMovie.LinkColor = System.Drawing.Color.Black
        Me.lnklblWatchEducationMovie.Location = New System.Drawing.Point(26, 124)
        Me.lnklblWatchEducationMovie.Name = "lnklblWatchEducationMovie"
        Me.lnklblWatchEducationMovie.Size = New System.Drawing.Size(344, 16)
        Me.lnklblWatchEducationMovie.TabIndex = 5
        Me.lnklblWatchEducationMovie.TabStop = True
        Me.lnklblWatchEducationMovie.Text = "Education Movie"
        '
        'chkDoNotShowAgain
        '
        Me.chkDoNotShowAgain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDoNotShowAgain.BackColor = System.Drawing.Color.Transparent
        Me.chkDoNotShowAgain.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDoNotShowAgain.Location = New System.Drawing.Point(8, 312)
        Me.chkDoNotShowAgain.Name = "chkDoNotShowAgain"
        Me.chkDoNotShowAgain.Size = New System.Drawing.Size(376, 24)
        Me.chkDoNotShowAgain.TabIndex = 4
        Me.chkDoNotShowAgain.Text = "Do not show again"
        Me.chkDoNotShowAgain.Visible = False
        '
        'lnkConnectToServer
        '
        Me.lnkConnectToServer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkConnectToServer.BackColor = System.Drawing.Color.Transparent
        Me.lnkConnectToServer.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkConnectToServer.LinkColor = System.Drawing.Color.Black
        Me.lnkConnectToServer.Location = New System.Drawing.Point(26, 104)
        Me.lnkConnectToServer.Name = "lnkConnectToServer"
        Me.lnkConnectToServer.Size = New System.Drawing.Size(344, 16)
        Me.lnkConnectToServer.TabIndex = 3
        Me.lnkConnectToServer.TabStop = True
        Me.lnkConnectToServer.Text = "Connect To Server"
        '
        'lnkCreateReport
        '
        Me.lnkCreateReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkCreateReport.BackColor = System.Drawing.Color.Transparent
        Me.lnkCreateReport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkCreateReport.LinkColor = System.Drawing.Color.Black
        Me.lnkCreateReport.Location = New System.Drawing.Point(26, 84)
        Me.lnkCreateReport.Name = "lnkCreateReport"
        Me.lnkCreateReport.Size = New System.Drawing.Size(344, 16)
        Me.lnkCreateReport.TabIndex = 2
        Me.lnkCreateReport.TabStop = True
        Me.lnkCreateReport.Text = "Create Report"
        '
        'lnkOpenProject
        '
        Me.lnkOpenProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkOpenProject.BackColor = System.Drawing.Color.Transparent
        Me.lnkOpenProject.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkOpenProject.LinkColor = System.Drawing.Color.Black
        Me.lnkOpenProject.Location = New System.Drawing.Point(26, 64)
        Me.lnkOpenProject.Name = "lnkOpenProject"
        Me.lnkOpenProject.Size = New System.Drawing.Size(344, 16)
        Me.lnkOpenProject.TabIndex = 1
        Me.lnkOpenProject.TabStop = True
        Me.lnkOpenProject.Text = "Open Project"
        '
        'pnlText
        '
        Me.pnlText.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlText.Location = New System.Drawing.Point(0, 0)
        Me.pnlText.Name = "pnlText"
        Me.pnlText.Size = New System.Drawing.Size(390, 40)
        Me.pnlText.TabIndex = 0
        '
        'ClaudiaWinHelper
        '
        Me.Controls.Add(Me.pnlMain)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ClaudiaWinHelper"
        Me.Size = New System.Drawing.Size(392, 344)
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
