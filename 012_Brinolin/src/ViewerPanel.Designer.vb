Partial Class ViewerPanel
    Inherits System.Windows.Forms.Panel

    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)

    End Sub

End Class
