Imports Microsoft.Office.Interop

''' <summary>
''' Holds no state; its constructor does nothing beyond creating the instance.
''' </summary>
Public Class ExcelHelper

    Public Sub New()
    End Sub

End Class
