Namespace GUI.OLAPControls

   Partial Class OLAPBrowser
      Inherits System.Windows.Forms.TreeView

      Friend WithEvents imgList As System.Windows.Forms.ImageList
      Private components As System.ComponentModel.IContainer

      ' Required method for Designer support - do not modify
      ' the contents of this method with the code editor.
      Private Sub InitializeComponent()
         Me.components = New System.ComponentModel.Container()
         Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(OLAPBrowser))
         Me.imgList = New System.Windows.Forms.ImageList(Me.components)

         ' imgList
         Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
         Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
         Me.imgList.TransparentColor = System.Drawing.Color.Transparent

      End Sub

   End Class

End Namespace
