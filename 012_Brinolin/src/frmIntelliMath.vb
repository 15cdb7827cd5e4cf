' Sets up a two-column grid with the names of statistical functions, one per row, and lets the
' user copy the selected cells with Ctrl+C. The constructor builds the designer controls first and
' then fills the grid, wrapping any failure in a new exception.
Imports Brinolin.General.Attributes
Imports System.Windows.Forms

<History("Jane Doe", "2002-05-22", "First version"), _
Objective("Form which is able to compute standard function such as average,median and so on")> _
Public Class frmIntelliMath

#Region " Public Methods "

    Public Enum MathFunctions
        Sum
        Count
        Average
        Max
        Min
        Std
        Var
        StdPop
        VarPop
    End Enum

    Private Sub SetMathFunctions()
        Try
            With flxIntelliMath
                ' Nine rows hold the nine labels below. Column 0 is fixed, so the labels sit in
                ' the header column and column 1 is left free for values.
                .Rows.Count = 9
                .Rows.Fixed = 0
                .Cols.Count = 2
                .Cols.Fixed = 1

                .SetData(0, 0, "Average")
                .SetData(1, 0, "Count")
                .SetData(2, 0, "Max")
                .SetData(3, 0, "Min")
                .SetData(4, 0, "Std")
                .SetData(5, 0, "StdPop")
                .SetData(6, 0, "Sum")
                .SetData(7, 0, "Var")
                .SetData(8, 0, "VarP")

                .AutoSizeCols()
            End With

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally

        End Try
    End Sub
#End Region

#Region " Methods  "

    Private Sub flex_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flxIntelliMath.KeyDown
        Try
            ' Ctrl+C copies the selected cells.
            If e.Control AndAlso e.KeyCode = Keys.C Then
                Clipboard.SetDataObject(flxIntelliMath.Clip)
            End If
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Public Sub New()
        Try
            InitializeComponent()
            ' Must come after InitializeComponent, which creates flxIntelliMath.
            SetMathFunctions()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally

        End Try

    End Sub

#End Region

End Class
