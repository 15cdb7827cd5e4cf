''' <summary>
''' Maps a single numeric value to the Color used to display it.
''' </summary>
Public Interface IConditionalColoring

    Function GetColor(ByVal value As Single) As Color

End Interface
