Partial Public Class frmPrintPage

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub SetPage(ByVal page As Integer)
        Try
            Me.lblPage.Text = "Printing page " & page.ToString
            ' Pumps pending messages so the new text repaints while the caller keeps the UI thread
            ' busy.
            Application.DoEvents()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

End Class
