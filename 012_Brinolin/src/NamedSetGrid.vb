' Sets up a C1FlexGrid as a three-column list of named sets under one fixed header row. The
' columns are a Boolean Include check column, a name column and a hidden expression column.
' AddNamedSet appends one row per call. The BeforeEdit handler cancels edits in every column
' except Include, so users can only toggle the check box.
Imports C1.Win.C1FlexGrid

Public Class NamedSetGrid
    Inherits C1.Win.C1FlexGrid.C1FlexGrid

#Region "Initialization"
    Public Sub New()
        MyBase.New()
        Initialize()
    End Sub

    Private Sub Initialize()
        Try
            With Me
                ' Row 0 is the only row at start and becomes the fixed header that the SetData
                ' calls below fill in.
                .Rows.Count = 1
                .Cols.Count = 3
                .Cols(0).DataType = GetType(System.Boolean)
                .Cols.Fixed = 0
                .Rows.Fixed = 1
                ' The column is hidden but still holds each set's expression, so code can read it
                ' back from the grid.
                .Cols(2).Visible = False
                .ExtendLastCol = True
                .AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
                .AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
                .SetData(0, 0, "Include")
                .SetData(0, 1, "Named Selection")
                .SetData(0, 2, "Expression")
                AutoSizeCols()
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
#End Region

#Region "Methods"

    Public Sub AddNamedSet(ByVal namedSet As String, ByVal expression As String, ByVal include As Boolean)
        Try
            Dim nRow As Integer
            Me.Rows.Add()
            ' Rows.Add appends, so the new row is always the last one.
            nRow = Me.Rows.Count - 1
            SetData(nRow, 0, include)
            SetData(nRow, 1, namedSet)
            SetData(nRow, 2, expression)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub NamedSetGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles MyBase.BeforeEdit
        Try
            ' Only the Include column stays editable; any other column cancels the edit.
            If e.Col = 0 Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub


#End Region

End Class
