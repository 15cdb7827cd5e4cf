Imports System.Windows.Forms
''' <summary>
''' Holds one read-only message from Validator.Validate; one instance is created per failed check.
''' </summary>
Public Class ValidatorError
    Private _sErrMessage As String
    Private _ctrl As Control
    Public Sub New(ByVal ErrMessage As String)
        _sErrMessage = ErrMessage
    End Sub
    Public ReadOnly Property ErrMessage() As String
        Get
            Return _sErrMessage
        End Get
    End Property
End Class
