Namespace GUI.OLAPControls

    Partial Class DimensionMemberGrid

        Private components As System.ComponentModel.IContainer
        Friend WithEvents imgList As System.Windows.Forms.ImageList
        Friend WithEvents tmrScroll As System.Windows.Forms.Timer

        'NOTE: The following procedure is required by the Windows Form Designer.
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DimensionMemberGrid))
            Me.imgList = New System.Windows.Forms.ImageList(Me.components)
            Me.tmrScroll = New System.Windows.Forms.Timer(Me.components)
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'imgList
            '
            Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
            Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.imgList.TransparentColor = System.Drawing.Color.Transparent
            '
            'tmrScroll
            '
            Me.tmrScroll.Interval = 200
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

        End Sub

    End Class

End Namespace
