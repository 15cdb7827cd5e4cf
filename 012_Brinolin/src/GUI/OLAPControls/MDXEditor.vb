Namespace GUI.OLAPControls
''' <summary>
''' MDX text editor with the MDX function library (FunctionsTree1) beside it. Double-clicking a
''' function's syntax in the tree inserts it at the caret.
''' </summary>
Partial Public Class MDXEditor
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The query text. Setting Nothing leaves the editor empty.
    ''' </summary>
    Public Property MDX() As String
        Get
            Return txtMDX.Text
        End Get
        Set(ByVal Value As String)
            txtMDX.Text = Value
        End Set
    End Property

    Private Sub FunctionsTree1_FunctionClicked(ByVal sender As Object, ByVal e As FunctionClickedEventArgs) Handles FunctionsTree1.FunctionClicked
        Try
            txtMDX.SelectedText = e.Text
            txtMDX.Focus()
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub
End Class
End Namespace
