''' <summary>
''' Holds the name of a field whose control's visibility decides whether Validator checks the marked
''' member.
''' </summary>
Public Class ControlAttribute
    Inherits Attribute
    Private _sctrl As String
    Public Sub New(ByVal control As String)
        _sctrl = control
    End Sub
    Public ReadOnly Property Control() As String
        Get
            Return _sctrl
        End Get
    End Property
End Class
