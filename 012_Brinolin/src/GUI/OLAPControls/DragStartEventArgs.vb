' Event data that carries one string, given at construction and exposed read-only as Function, for
' a drag-start event.
Namespace GUI.OLAPControls
Public Class DragStartEventArgs
    Inherits System.EventArgs

    Private _sFunction As String

    Public Sub New(ByVal [function] As String)
        _sFunction = [function]
    End Sub

    Public ReadOnly Property [Function]() As String
        Get
            Return _sFunction
        End Get
    End Property

End Class
End Namespace
