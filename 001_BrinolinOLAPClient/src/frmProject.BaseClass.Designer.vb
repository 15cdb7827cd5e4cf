Partial Class frmProject
    Inherits System.Windows.Forms.Form
End Class
