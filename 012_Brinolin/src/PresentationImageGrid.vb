Imports C1.Win.C1FlexGrid

''' <summary>
''' Grid with one header row: the sheet name, the image path and a browse button whose click
''' (CellButtonClick) lets frmPresentationImage pick image files.
''' </summary>
Public Class PresentationImageGrid
    Inherits C1.Win.C1FlexGrid.C1FlexGrid

    Public Sub New()
        MyBase.New()
        With Me
            .Rows.Count = 1
            .Rows.Fixed = 1
            .Cols.Count = 3
            .Cols.Fixed = 0
            .SetData(0, 0, "Sheet")
            .SetData(0, 1, "Image")
            .Cols(0).AllowEditing = False
            .Cols(0).Width = 120
            .Cols(1).Width = 220
            ' The ellipsis button shown in every row of the last column raises CellButtonClick.
            .Cols(2).ComboList = "..."
            .Cols(2).Width = 24
            .ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always
            .AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
            .AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
        End With
    End Sub

End Class
