' Windows Forms window whose constructor only calls InitializeComponent before use.
Partial Friend Class frmReportPreview
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
