Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Constants

' Jobs on the query of a report: create and retrieve, lay out, pick members, named sets, navigate,
' several reports, undo/redo. Each test makes its own report on the demo cube through the menus.
Public Class QueryJobsTests

    ' Report > New <kind>..., answering frmNewReport with its first cube.
    Private Shared Function NewReport(ByVal caption As String) As Report
        Client.ConnectDemoCube()
        Client.Answer(Of Brinolin.frmNewReport)(Sub(f) f.cmdOK.PerformClick())
        Client.Click("Report", caption)
        Return Client.Run(Function() Client.Main._frmProject.reportContainer.SelectedReport)
    End Function

    ' The layout manager's own AddDimension, as a drop on its Rows or Columns calls it.
    Private Shared Sub Lay(ByVal axis As OLAPConstants.Axis, ByVal dimension As String)
        Client.Run(Sub() Client.Main._frmProject._layoutManager.AddDimension(axis, dimension, String.Empty))
    End Sub

    Private Shared Function Nodes(ByVal list As TreeNodeCollection) As IEnumerable(Of OLAPNode)
        Return list.Cast(Of OLAPNode)().SelectMany(Function(n) {n}.Concat(Nodes(n.Nodes)))
    End Function

    Private Shared Function Grid(ByVal rpt As Report) As OLAPGrid
        Return CType(rpt.OlapDataContainer.Content.SelectedItem, OLAPGrid)
    End Function

    ' A spreadsheet with Product on the layout manager's rows and Measures on its columns, retrieved.
    Private Shared Function ProductByMeasures() As OLAPGrid
        Dim rpt As Report = NewReport("New Spreadsheet")
        Lay(OLAPConstants.Axis.Row, "Product")
        Lay(OLAPConstants.Axis.Column, "Measures")
        Client.Click("Report", "Retrieve Data")
        Client.AssertNoErrors()
        Return Grid(rpt)
    End Function

    ' A new spreadsheet with Product on rows and Measures on columns shows the cube's 1997
    ' figures (the layout manager's Rows are the query's second axis, drawn across the top).
    <Fact>
    Public Sub NewSpreadsheetRetrievesDemoCubeData()
        Dim g As OLAPGrid = ProductByMeasures()
        Assert.True(g.DataFetched)
        Assert.Equal(New String() {"All Products", "Drink", "Food", "Non-Consumable"}, Client.TopHeaders(g))
        Assert.Equal("Unit Sales", Client.SideHeaders(g)(0))
        Dim expected() As String = {"3,359.00", "1,073.00", "1,637.00", "649.00"}
        For i As Integer = 0 To 3
            Assert.Equal(expected(i), Client.Run(Function() g.GetCellText(g.Rows.Fixed, g.Cols.Fixed + i)))
        Next
        Assert.Equal("9,570.30", Client.Run(Function() g.GetCellText(g.Rows.Fixed + 1, g.Cols.Fixed)))
    End Sub

    ' J 6.1: Product pressed in the database explorer follows the pointer on the drag panel and, let go over
    ' the layout manager's Rows, joins the query. Mono still hands the hidden panel the move queued before
    ' the release; the panel stays hidden. The project window, which took the mouse on the press,
    ' gives it back, and a click whose release reaches that window starts no drag.
    <Fact>
    Public Sub ExplorerDimensionDroppedOnRowsJoinsQuery()
        Dim rpt As Report = NewReport("New Spreadsheet")
        Lay(OLAPConstants.Axis.Column, "Measures")
        Dim project As Brinolin.OLAP.Client.frmProject = Client.Run(Function() Client.Main._frmProject)
        Dim node As OLAPNode = Client.Run(Function() Nodes(project.olapBrowser.Nodes).First(Function(n) n.NodeType = OLAPNode.OLAPNodeType.Dimension AndAlso n.Dimension = "Product"))
        Client.Run(Sub() node.EnsureVisible())
        Dim panel As Brinolin.OLAP.Client.DragPanel = Client.Run(Function() project._dragPanel)
        Client.Run(Sub() Client.RaiseMouse(project.olapBrowser, "OnMouseDown", node.Bounds.Location + New Size(5, 5)))
        Client.Run(Sub() Client.RaiseMouse(project, "OnMouseUp", Point.Empty))
        Threading.Thread.Sleep(500)
        Assert.False(Client.Run(Function() panel.Visible Or project.Capture), "A click started a drag")
        Client.Run(Sub() Client.RaiseMouse(project.olapBrowser, "OnMouseDown", node.Bounds.Location + New Size(5, 5)))
        ' tmrDragPanel (100 ms) shows the panel and gives it the mouse.
        Threading.Thread.Sleep(500)
        Dim target As Point = Client.Run(Function() project._layoutManager.Rows.PointToScreen(New Point(20, 20)))
        For Each name As String In {"OnMouseMove", "OnMouseUp", "OnMouseMove"}
            Client.Run(Sub() Client.RaiseMouse(panel, name, panel.PointToClient(target)))
        Next
        Assert.False(Client.Run(Function() panel.Visible Or project.Capture))
        Client.Click("Report", "Retrieve Data")
        Client.AssertNoErrors()
        Assert.Equal(New String() {"All Products", "Drink", "Food", "Non-Consumable"}, Client.TopHeaders(Grid(rpt)))
    End Sub

    ' With two dimensions on one axis the grid gets one header row per dimension, each
    ' holding that dimension's member of the position, as DisplayData lays them out.
    <Fact>
    Public Sub RetrievedGridFillsHeadersPerDimension()
        Dim rpt As Report = NewReport("New Spreadsheet")
        Lay(OLAPConstants.Axis.Row, "Product")
        Lay(OLAPConstants.Axis.Row, "Gender")
        Lay(OLAPConstants.Axis.Column, "Measures")
        Client.Click("Report", "Retrieve Data")
        Client.AssertNoErrors()
        Dim g As OLAPGrid = Grid(rpt)
        Assert.Equal(3, g.Rows.Fixed)
        Dim cs As ADOMD.Cellset = g.CellSet
        Dim top1 = Client.TopHeaders(g, 1), top2 = Client.TopHeaders(g, 2)
        For c As Integer = 0 To cs.Axes(1).Positions.Count - 1
            Assert.Equal(cs.Axes(1).Positions(c).Members(0).Caption, top1(c))
            Assert.Equal(cs.Axes(1).Positions(c).Members(1).Caption, top2(c))
        Next
        Assert.Equal((From p As ADOMD.Position In cs.Axes(0).Positions Select p.Members(0).Caption).ToArray(), Client.SideHeaders(g))
    End Sub

    ' Navigation > Switch Dimensions swaps the axes of the query.
    <Fact>
    Public Sub SwitchDimensionsSwapsAxes()
        Dim g As OLAPGrid = ProductByMeasures()
        Client.Click("Navigation", "Switch Dimensions")
        Client.Click("Report", "Retrieve Data")
        Client.AssertNoErrors()
        Assert.Equal(New String() {"All Products", "Drink", "Food", "Non-Consumable"}, Client.SideHeaders(g))
        Assert.Equal("Unit Sales", Client.TopHeaders(g)(0))
    End Sub

    ' A dimension on the layout manager's Rows is found under its own hierarchy only, so another
    ' hierarchy of it is not taken for it.
    <Fact>
    Public Sub DimensionOnRowsIsFoundUnderItsOwnHierarchyOnly()
        ProductByMeasures()
        Assert.NotNull(Client.Run(Function() Client.Main._frmProject._layoutManager.FindDimension("Product", String.Empty)))
        Assert.Null(Client.Run(Function() Client.Main._frmProject._layoutManager.FindDimension("Product", "Brands")))
    End Sub

End Class
