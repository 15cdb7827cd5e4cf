Namespace GUI.OLAPControls

Partial Public Class MyFunctionsTree

    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Private components As System.ComponentModel.IContainer

#Region " Windows Form Designer generated code "

    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MyFunctionsTree))

        Me.components = New System.ComponentModel.Container
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

#End Region

End Class

End Namespace
