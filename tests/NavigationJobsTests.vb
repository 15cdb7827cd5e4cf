Imports Brinolin.GUI.OLAPControls

' Navigating, filtering, sorting and undoing on a spreadsheet of the demo cube, as a user runs them:
' a click on a grid header selects a member, then a menu item acts on it.
Public Class NavigationJobsTests

    ' A left click on the side header cell showing this caption.
    Private Shared Sub ClickSide(ByVal g As OLAPGrid, ByVal caption As String)
        Dim row As Integer = g.Rows.Fixed + Array.IndexOf(Client.SideHeaders(g), caption)
        Client.Run(Sub() Client.ClickCell(g, row, 0))
    End Sub

    ' Drill down on a selected member, drill up, expand, eliminate and restore, isolate.
    <Fact>
    Public Sub NavigateDrillsExpandsEliminatesAndIsolates()
        Dim g As OLAPGrid = Client.NewSpreadsheet("Measures", "Product")
        ClickSide(g, "Drink")
        Client.Click("Navigation", "Drill Down")
        Client.AssertNoErrors()
        Assert.Equal(New String() {"Drink", "Beverages", "Alcoholic Beverages"}, Client.SideHeaders(g))
        ClickSide(g, "Drink")
        Client.Click("Navigation", "Drill Up")
        Assert.Equal(New String() {"All Products", "Drink", "Food", "Non-Consumable"}, Client.SideHeaders(g))
        ClickSide(g, "Drink")
        Client.Click("Navigation", "Expand Member")
        Assert.Equal(New String() {"All Products", "Drink", "Beverages", "Alcoholic Beverages", "Food", "Non-Consumable"}, Client.SideHeaders(g))
        ClickSide(g, "Food")
        Client.Click("Navigation", "Eliminate")
        Assert.DoesNotContain("Food", Client.SideHeaders(g))
        ' Restore acts on the dimension manager's active box, as a click on its title bar makes it.
        Client.Run(Sub() Client.Main._frmProject._DimensionManager.ActiveExplorer = Client.Main._frmProject._DimensionManager.GetDimension("Product", String.Empty))
        Client.AnswerMessageBox(DialogResult.OK)
        Client.Click("Navigation", "Restore Eliminated Members")
        Assert.Contains("Food", Client.SideHeaders(g))
        ClickSide(g, "Drink")
        Client.Click("Navigation", "Isolate")
        Client.AssertNoErrors()
        Assert.Equal(New String() {"Drink"}, Client.SideHeaders(g))
    End Sub

    ' Tools > Filter keeps the products above 1000 units; Tools > Sort orders them by units,
    ' descending across the hierarchy. Each dialog is answered with the Unit Sales tuple, then the
    ' report is retrieved.
    <Fact>
    Public Sub FilterAndSortReorderTheRows()
        Dim g As OLAPGrid = Client.NewSpreadsheet("Measures", "Product")
        Client.Click("Tools", "Filter")
        Client.Run(Sub()
                       g._frmFilter.cmbFilterTypes.SelectedItem = "Above"
                       g._frmFilter.txtLowerValue.Text = "1000"
                       g._frmFilter.txtTuple.Text = "[Measures].[Unit Sales]"
                       g._frmFilter.cmdApply.PerformClick()
                   End Sub)
        Client.Click("Report", "Retrieve Data")
        Client.AssertNoErrors()
        Assert.Equal(New String() {"All Products", "Drink", "Food"}, Client.SideHeaders(g))
        Client.Click("Tools", "Sort")
        Client.Run(Sub()
                       g._frmSort.cmbOrderDirection.SelectedItem = "Descending"
                       g._frmSort.chkKeepOrdering.Checked = False
                       g._frmSort.txtTuple.Text = "[Measures].[Unit Sales]"
                       g._frmSort.cmdApply.PerformClick()
                   End Sub)
        Client.Click("Report", "Retrieve Data")
        Client.AssertNoErrors()
        Assert.Equal(New String() {"All Products", "Food", "Drink"}, Client.SideHeaders(g))
        Assert.Equal("1,637.00", Client.Run(Function() g.GetCellText(g.Rows.Fixed + 1, g.Cols.Fixed)))
    End Sub

    ' Edit > Undo puts back the layout before a drill down; Edit > Redo drills again.
    <Fact>
    Public Sub UndoAndRedoADrillDown()
        Dim g As OLAPGrid = Client.NewSpreadsheet("Measures", "Product")
        Dim before() As String = Client.SideHeaders(g)
        ClickSide(g, "Food")
        Client.Click("Navigation", "Drill Down")
        Dim drilled() As String = Client.SideHeaders(g)
        Assert.Equal("Food", drilled(0))
        Client.Click("Edit", "Undo")
        Client.AssertNoErrors()
        Assert.Equal(before, Client.SideHeaders(g))
        Client.Click("Edit", "Redo")
        Client.AssertNoErrors()
        Assert.Equal(drilled, Client.SideHeaders(g))
    End Sub

End Class
