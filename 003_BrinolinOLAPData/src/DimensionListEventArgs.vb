''' <summary>
''' Event data for DimensionList's after-change events, carrying the container that was added,
''' removed or moved; the parameterless constructor leaves it Nothing.
''' </summary>
Public Class DimensionListEventArgs
    Inherits EventArgs
    Private _DimensionContainer As DimensionContainer
    Public Sub New(ByVal dimensionContainer As DimensionContainer)
        _DimensionContainer = dimensionContainer
    End Sub
    Public Sub New()

    End Sub
    Public Property DimensionContainer() As DimensionContainer
        Get
            Return _DimensionContainer
        End Get
        Set(ByVal Value As DimensionContainer)
            _DimensionContainer = Value
        End Set
    End Property

End Class
