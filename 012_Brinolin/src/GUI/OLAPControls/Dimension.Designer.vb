Namespace GUI.OLAPControls

    Partial Class Dimension
        Inherits System.Windows.Forms.Panel

        Private components As System.ComponentModel.IContainer
        Friend WithEvents toolTipDimension As System.Windows.Forms.ToolTip

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.toolTipDimension = New System.Windows.Forms.ToolTip(Me.components)
        End Sub

    End Class

End Namespace
