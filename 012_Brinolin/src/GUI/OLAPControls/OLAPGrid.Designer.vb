Namespace GUI.OLAPControls

    Partial Class OLAPGrid

        Private components As System.ComponentModel.IContainer
        Friend WithEvents tmrScroll As System.Windows.Forms.Timer
        Friend WithEvents imgList As System.Windows.Forms.ImageList
        Friend WithEvents imgListCalc As System.Windows.Forms.ImageList
        Friend WithEvents tmrCleanup As System.Windows.Forms.Timer

        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(OLAPGrid))
            Me.tmrScroll = New System.Windows.Forms.Timer(Me.components)
            Me.imgList = New System.Windows.Forms.ImageList(Me.components)
            Me.imgListCalc = New System.Windows.Forms.ImageList(Me.components)
            Me.tmrCleanup = New System.Windows.Forms.Timer(Me.components)
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'tmrScroll
            '
            Me.tmrScroll.Interval = 400
            '
            'imgList
            '
            Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
            Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.imgList.TransparentColor = System.Drawing.Color.Transparent
            '
            'imgListCalc
            '
            Me.imgListCalc.ImageSize = New System.Drawing.Size(16, 16)
            Me.imgListCalc.ImageStream = CType(resources.GetObject("imgListCalc.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.imgListCalc.TransparentColor = System.Drawing.Color.Transparent
            '
            'tmrCleanup
            '
            Me.tmrCleanup.Interval = 120000
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

        End Sub

    End Class

End Namespace
