Partial Class UndoRedoGrid
    Inherits C1.Win.C1FlexGrid.C1FlexGrid

    Friend WithEvents imgList As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UndoRedoGrid))
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'imgList
        '
        Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'UndoRedoGrid
        '
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

End Class
