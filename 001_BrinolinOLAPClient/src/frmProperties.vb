''' <summary>
''' Shows a read-only two-column grid describing a report: the constructor calls Initialize to size
''' the grid and write five labels in column 0, and SetData later fills column 1 with the report's
''' server, database, cube and the position counts of the cell set's first two axes.
''' </summary>
Public Class frmProperties

    Sub New()

        MyBase.New()

        'Required by the Windows Form Designer
        InitializeComponent()
        ' Initialize must follow InitializeComponent because it configures flxProperties, which
        ' the designer code creates.
        Initialize()
        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub SetData(ByVal report As GUI.OLAPControls.Report)
        Try
            Dim olapdata As Data.OLAPData
            olapdata = CType(report.OlapDataContainer.Content.olapdata, Data.OLAPData)

            Dim objCellset As ADOMD.Cellset
            objCellset = CType(report.OlapDataContainer.Content.CellSet, ADOMD.Cellset)
            ' Row indexes match the labels written in Initialize, so rows 0 to 4 line up with
            ' Server, Database, Cube, Rows and Columns.
            flxProperties.SetData(0, 1, olapdata.Server)
            flxProperties.SetData(1, 1, olapdata.Database)
            flxProperties.SetData(2, 1, olapdata.Cube)
            ' Without a cell set the two count rows keep their previous contents.
            If Not objCellset Is Nothing Then

                ' The custom format groups digits in threes with literal spaces, so 1234567 ends
                ' in "1 234 567".
                flxProperties.SetData(3, 1, objCellset.Axes(0).Positions.Count.ToString("# ### ### ###"))
                flxProperties.SetData(4, 1, objCellset.Axes(1).Positions.Count.ToString("# ### ### ###"))

            End If
            flxProperties.AutoSizeCols()

        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub Initialize()
        Try
            flxProperties.Rows.Count = 5
            flxProperties.Cols.Count = 2
            ' One fixed column and no fixed rows make column 0 the label column while all five
            ' rows hold data.
            flxProperties.Cols.Fixed = 1
            flxProperties.Rows.Fixed = 0
            flxProperties.AllowEditing = False
            flxProperties.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None

            flxProperties.SetData(0, 0, "Server")
            flxProperties.SetData(1, 0, "Database")
            flxProperties.SetData(2, 0, "Cube")
            flxProperties.SetData(3, 0, "Rows")
            flxProperties.SetData(4, 0, "Columns")
        Catch ex As Exception

            ' Setup failures are rethrown as ApplicationException, keeping the original as the
            ' inner exception.
            Throw New ApplicationException(ex.Message, ex)
        End Try

    End Sub

End Class
