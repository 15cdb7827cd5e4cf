''' <summary>
''' A C1FlexGrid subclass that adds nothing beyond calling the base constructor.
''' </summary>
Public Class MemberSetGrid
    Inherits C1.Win.C1FlexGrid.C1FlexGrid

    Public Sub New()
        MyBase.New()
    End Sub

End Class
