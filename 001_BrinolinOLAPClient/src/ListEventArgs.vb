''' <summary>
''' Carries the dialog result of a list choice to handlers of an event; the result is fixed once in
''' the constructor and can only be read afterwards.
''' </summary>
Public Class ListEventArgs
    Inherits System.EventArgs

    Private enmDialogresult As System.Windows.Forms.DialogResult
    Public Sub New(ByVal dlgResult As System.Windows.Forms.DialogResult)
        MyBase.New()
        Try
            enmDialogresult = dlgResult
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public ReadOnly Property Dialogresult() As System.Windows.Forms.DialogResult
        Get
            Return enmDialogresult
        End Get
    End Property
End Class
