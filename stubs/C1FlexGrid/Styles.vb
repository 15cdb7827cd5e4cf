' Stand-in for the ComponentOne C1FlexGrid library, written from how this program calls it.
' Cell styles: colours and grid lines. An empty colour falls back to the Normal style and then
' to the grid's own BackColor/ForeColor.

Namespace C1.Win.C1FlexGrid

    Public Class CellStyle
        Private ReadOnly _border As New CellBorder

        Friend Sub New(back As Color, fore As Color, lines As Color)
            BackColor = back : ForeColor = fore : _border.Color = lines
        End Sub

        Public Property BackColor As Color
        Public Property ForeColor As Color

        Public ReadOnly Property Border As CellBorder
            Get
                Return _border
            End Get
        End Property
    End Class

    ''' <summary>The right and bottom grid line of a cell.</summary>
    Public Class CellBorder
        Friend Color As Color

        Public Property Style As BorderStyleEnum = BorderStyleEnum.Flat
    End Class

    Public Class CellStyleCollection
        Private ReadOnly _named As New Dictionary(Of String, CellStyle)
        Friend ReadOnly Normal As New CellStyle(Color.Empty, Color.Empty, Color.LightGray)
        Friend ReadOnly Fixed As New CellStyle(SystemColors.Control, SystemColors.ControlText, SystemColors.ControlDark)
        Friend ReadOnly Highlight As New CellStyle(SystemColors.Highlight, SystemColors.HighlightText, Color.LightGray)
        Private ReadOnly _focus As New CellStyle(Color.Empty, Color.Empty, Color.LightGray)

        ''' <summary>definition: the designer's saved style text; the program always passes "".</summary>
        Public Sub New(definition As String)
        End Sub

        ''' <summary>Adds (or replaces) a named style that starts like Normal.</summary>
        Public Function Add(name As String) As CellStyle
            Dim s As New CellStyle(Color.Empty, Color.Empty, Normal.Border.Color)
            _named(name) = s
            Return s
        End Function

        ''' <summary>Style of the current cell.</summary>
        Public ReadOnly Property Focus As CellStyle
            Get
                Return _focus
            End Get
        End Property

        Default Public ReadOnly Property Item(e As CellStyleEnum) As CellStyle
            Get
                Return If(e = CellStyleEnum.Highlight, Highlight, Normal)
            End Get
        End Property
    End Class

End Namespace
