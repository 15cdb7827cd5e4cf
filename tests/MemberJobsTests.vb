Imports System.Reflection
Imports Brinolin.GUI.OLAPControls

' Picking members in the dimension manager and named selections, as a user runs them on a spreadsheet of the
' demo cube: clicks on the member explorer rows, the Dimension Manager menu and its dialogs.
Public Class MemberJobsTests

    ' The Product member explorer, with Dimension Manager > Maximize Dimensions clicked, so that its rows can be clicked.
    Private Shared Function ProductExplorer() As DimensionMemberContainer
        Client.Click("Dimension Manager", "Maximize Dimensions")
        Return Client.Run(Function() Client.Main._frmProject._DimensionManager.GetDimension("Product", String.Empty))
    End Function

    ' A mouse press on the explorer row showing this member caption or named set row text (clicks = 2: double-click).
    Friend Shared Sub ClickRow(ByVal ex As DimensionMemberContainer, ByVal text As String, Optional ByVal clicks As Integer = 1)
        Client.Run(Sub()
                       Dim g As DimensionMemberGrid = ex.MemberGrid
                       For r As Integer = 0 To g.Rows.Count - 1
                           Dim v As Object = ex.GetValue(r)
                           If If(TypeOf v Is String, CStr(v), CType(v, ADOMD.Member).Caption) = text Then
                               Dim rc As Rectangle = g.GetCellRect(r, 0)
                               GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New MouseEventArgs(MouseButtons.Left, clicks, rc.X + rc.Width \ 2, rc.Y + rc.Height \ 2, 0)})
                               Return
                           End If
                       Next
                       Assert.True(False, "The explorer shows no row " & text)
                   End Sub)
    End Sub

    ' A member clicked in the explorer, then Select Children, gives its children; a member picked after
    ' drilling the explorer, then Retrieve Data, is the only header.
    <Fact>
    Public Sub PickedMembersBecomeTheReportHeaders()
        Dim g As OLAPGrid = Client.NewSpreadsheet("Product", "Measures")
        Dim product As DimensionMemberContainer = ProductExplorer()
        ClickRow(product, "All Products")
        Client.Click("Dimension Manager", "Select Children")
        Assert.Equal({"Drink", "Food", "Non-Consumable"}, Client.TopHeaders(g))
        ClickRow(product, "All Products", 2)
        ClickRow(product, "Food")
        Client.Click("Report", "Retrieve Data")
        Assert.Equal({"Food"}, Client.TopHeaders(g))
        Client.AssertNoErrors()
    End Sub

    ' New Named Selection (its expression made from the picked member, then typed) lists the set in the
    ' explorer; picked and retrieved it gives its members; Edit Named Selection with a new expression reaches
    ' the report at the next Retrieve Data; Delete Named Selection takes it away.
    <Fact>
    Public Sub NamedSelectionIsListedAndGivesItsMembers()
        Dim g As OLAPGrid = Client.NewSpreadsheet("Product", "Measures")
        Dim product As DimensionMemberContainer = ProductExplorer()
        ClickRow(product, "All Products", 2)
        ClickRow(product, "Drink")
        Dim made As String = Nothing
        Client.Answer(Of frmCreateMemberSet)(Sub(f)
                                                 f.txtNamedSet.Text = "My Products"
                                                 f.cmdCreateSet.PerformClick()
                                                 made = f.MdxEditor.MDX
                                                 f.MdxEditor.MDX = "{[Product].[Drink],[Product].[Non-Consumable]}"
                                                 f.cmdOK.PerformClick()
                                             End Sub)
        Client.Click("Dimension Manager", "New Named Selection")
        Assert.Equal("{[Product].[All Products].[Drink]}", made)
        ClickRow(product, "Named Set (My Products)")
        Client.Click("Report", "Retrieve Data")
        Assert.Equal({"Drink", "Non-Consumable"}, Client.TopHeaders(g))
        Client.Answer(Of Brinolin.OLAP.Client.frmList)(Sub(f)
                                                           f.cmbItems.SelectedItem = "My Products"
                                                           ' Clicked after this answer returns, so the edit dialog it opens gets answered too.
                                                           f.BeginInvoke(New MethodInvoker(AddressOf f.cmdOK.PerformClick))
                                                       End Sub)
        Client.Answer(Of frmCreateMemberSet)(Sub(f)
                                                 f.txtNamedSet.Text = "My Products"
                                                 f.MdxEditor.MDX = "{[Product].[Food]}"
                                                 f.cmdOK.PerformClick()
                                             End Sub)
        Client.Click("Dimension Manager", "Edit Named Selection")
        Client.Click("Report", "Retrieve Data")
        Assert.Equal({"Food"}, Client.TopHeaders(g))
        Client.Answer(Of Brinolin.OLAP.Client.frmList)(Sub(f)
                                                           f.cmbItems.SelectedItem = "My Products"
                                                           f.cmdOK.PerformClick()
                                                       End Sub)
        Client.Click("Dimension Manager", "Delete Named Selection")
        Assert.Equal(0, Client.Run(Function() product.NamedSetList.Count))
        Client.AssertNoErrors()
    End Sub

    ' A Shift click on a named set after a click on another one selects both sets and those between.
    <Fact>
    Public Sub ShiftClickSelectsTheNamedSetsBetween()
        Client.NewSpreadsheet("Product", "Measures")
        Dim product As DimensionMemberContainer = ProductExplorer()
        ClickRow(product, "All Products", 2)
        ClickRow(product, "Drink")
        For Each name As String In {"Pair A", "Pair B"}
            Client.Answer(Of frmCreateMemberSet)(Sub(f)
                                                     f.txtNamedSet.Text = name
                                                     f.MdxEditor.MDX = If(name = "Pair A", "{[Product].[Drink]}", "{[Product].[Food]}")
                                                     f.cmdOK.PerformClick()
                                                 End Sub)
            Client.Click("Dimension Manager", "New Named Selection")
        Next
        ClickRow(product, "Named Set (Pair A)")
        Dim key As Action(Of String) = Sub(handler) Client.Run(Sub() GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(product.MemberGrid, {New KeyEventArgs(Keys.ShiftKey Or Keys.Shift)}))
        key("OnKeyDown")
        ClickRow(product, "Named Set (Pair B)")
        key("OnKeyUp")
        Assert.Equal({"Pair A", "Pair B"}, Client.Run(Function() product.NamedSetsSelected.Cast(Of NamedSet).Select(Function(n) n.Name).OrderBy(Function(n) n).ToArray()))
        Client.AssertNoErrors()
    End Sub

    ' An explorer moved forward in the dimension manager lands at the index asked for.
    <Fact>
    Public Sub ExplorerMovedForwardLandsAtItsIndex()
        Client.NewSpreadsheet("Product", "Measures")
        Assert.Equal(1, Client.Run(Function()
                                       Dim dm As DimensionManager = Client.Main._frmProject._DimensionManager
                                       Dim first As DimensionMemberContainer = CType(dm.GetDimensions()(0), DimensionMemberContainer)
                                       dm.MoveDimension(first.Dimension, first.Hierarchy, 1)
                                       Return dm.GetExplorerIndex(first.Dimension, first.Hierarchy)
                                   End Function))
    End Sub

    ' A spreadsheet linked to another through Report > Linked Reports...: after one dimension gets a pick and a later
    ' one is cleared in the explorers, Retrieve Data leaves the cleared dimension of the linked report empty.
    <Fact>
    Public Sub ClearedDimensionStaysEmptyInTheLinkedReport()
        Client.NewSpreadsheet("Product", "Measures")
        Dim linked As Report = Client.Run(Function() Client.Main._frmProject.reportContainer.SelectedReport)
        Client.NewSpreadsheet("Product", "Measures")
        Client.Answer(Of frmReportsLinked)(Sub(f)
                                               For Each n As TreeNode In f.treevwReports.Nodes
                                                   n.Checked = True
                                               Next
                                               f.cmdOK.PerformClick()
                                           End Sub)
        Client.Click("Report", "Linked Reports")
        ProductExplorer()
        Dim explorers() As DimensionMemberContainer = Client.Run(Function() Client.Main._frmProject._DimensionManager.GetDimensions().Cast(Of DimensionMemberContainer).Where(Function(d) d.Dimension = "Product" OrElse d.Dimension = "Store").ToArray())
        Dim top As Func(Of DimensionMemberContainer, String) = Function(d) Client.Run(Function() CType(d.GetValue(0), ADOMD.Member).Caption)
        ClickRow(explorers(0), top(explorers(0)))
        ClickRow(explorers(1), top(explorers(1)))
        ClickRow(explorers(1), top(explorers(1)))
        Client.Click("Report", "Retrieve Data")
        Dim cleared As Brinolin.OLAP.Data.DimensionContainer = Client.Run(Function() CType(linked.OlapDataContainer.Content.OLAPData, Brinolin.OLAP.Data.OLAPData).DimensionList.GetDimension(explorers(1).Dimension, ""))
        Assert.Equal(0, Client.Run(Function() cleared.MDXList.Count))
        Client.AssertNoErrors()
    End Sub

End Class
