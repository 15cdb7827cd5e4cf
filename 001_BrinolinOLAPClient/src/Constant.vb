''' <summary>
''' Holds several constants
''' </summary>
Public Class Constant

    ''' <summary>
    ''' Caption of the message boxes shown by ApplicationHelper.
    ''' </summary>
    Public Const FORMTEXT As String = "Claudia 2005"
    ''' <summary>
    ''' Whether to search the string parameter from the left, right
    ''' or as an instr string.
    ''' </summary>
    Public Enum SearchMode
        Left = 0
        Right = 1
        Instr = 2
    End Enum
End Class
