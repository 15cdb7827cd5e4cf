Imports Brinolin.GUI.Helper
Partial Public Class frmException
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents txtExceptionDetailed As System.Windows.Forms.RichTextBox
    Friend WithEvents txtException As System.Windows.Forms.RichTextBox
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox
    Friend WithEvents cmdOK As CustomButton
    Friend WithEvents cmdDetails As CustomButton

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
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmException))
        Me.txtExceptionDetailed = New System.Windows.Forms.RichTextBox
        Me.txtException = New System.Windows.Forms.RichTextBox
        Me.picInfo = New System.Windows.Forms.PictureBox
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
        Me.cmdDetails = New Brinolin.GUI.Controls.CustomButton
        Me.SuspendLayout()
        '
        'txtExceptionDetailed
        '
        Me.txtExceptionDetailed.BackColor = System.Drawing.SystemColors.Control
        Me.txtExceptionDetailed.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtExceptionDetailed.Location = New System.Drawing.Point(96, 168)
        Me.txtExceptionDetailed.Name = "txtExceptionDetailed"
        Me.txtExceptionDetailed.ReadOnly = True
        Me.txtExceptionDetailed.Size = New System.Drawing.Size(248, 152)
        Me.txtExceptionDetailed.TabIndex = 3
        Me.txtExceptionDetailed.Text = ""
        '
        'txtException
        '
        Me.txtException.BackColor = System.Drawing.SystemColors.Control
        Me.txtException.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtException.Location = New System.Drawing.Point(96, 16)
        Me.txtException.Name = "txtException"
        Me.txtException.ReadOnly = True
        Me.txtException.Size = New System.Drawing.Size(248, 128)
        Me.txtException.TabIndex = 4
        Me.txtException.Text = ""
        '
        'picInfo
        '
        Me.picInfo.Image = CType(resources.GetObject("picInfo.Image"), System.Drawing.Image)
        Me.picInfo.Location = New System.Drawing.Point(30, 16)
        Me.picInfo.Name = "picInfo"
        Me.picInfo.Size = New System.Drawing.Size(32, 32)
        Me.picInfo.TabIndex = 5
        Me.picInfo.TabStop = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdOK.Location = New System.Drawing.Point(360, 16)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 23)
        Me.cmdOK.TabIndex = 23
        Me.cmdOK.Text = "OK"
        '
        'cmdDetails
        '
        Me.cmdDetails.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdDetails.Location = New System.Drawing.Point(8, 124)
        Me.cmdDetails.Name = "cmdDetails"
        Me.cmdDetails.Size = New System.Drawing.Size(77, 23)
        Me.cmdDetails.TabIndex = 24
        Me.cmdDetails.Text = "Details >>"
        '
        'frmException
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(450, 159)
        Me.Controls.Add(Me.cmdDetails)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.picInfo)
        Me.Controls.Add(Me.txtException)
        Me.Controls.Add(Me.txtExceptionDetailed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmException"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
