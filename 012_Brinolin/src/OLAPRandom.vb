''' <summary>
''' Random whose Random(seed) ignores the seed and returns 10 through 139.
''' </summary>
Public Class OLAPRandom
    Inherits Random
    Public Sub new()
        MyBase.New()
    End Sub
    Public Function Random(ByVal seed As Integer) As Integer
        Random = MyBase.Next(10, 140)
    End Function
End Class
