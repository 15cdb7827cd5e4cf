Imports Brinolin.GUI.OLAPControls

' Calculations, conditional colouring, member properties and member-name aliases on a spreadsheet of the
' demo cube, as a user runs them from the menus.
Public Class CalculationJobsTests

    ' A new spreadsheet with Product on the layout manager's rows (drawn across the top) and Measures on
    ' its columns (drawn down the side), retrieved through Report > Retrieve Data.
    Private Shared Function NewSheet() As OLAPGrid
        Dim g As OLAPGrid = Client.NewSpreadsheet("Product", "Measures")
        Client.TakeMessages()
        Return g
    End Function

    ' The grid row whose side header is this caption, as text cells across All Products and the families.
    Private Shared Function Row(ByVal g As OLAPGrid, ByVal caption As String) As String()
        Return Client.Run(Function()
                              For r As Integer = g.Rows.Fixed To g.Rows.Count - 1
                                  If CStr(g.GetData(r, 0)).Trim() = caption Then Return Enumerable.Range(g.Cols.Fixed, g.Cols.Count - g.Cols.Fixed).Select(Function(c) g.GetCellText(r, c)).ToArray()
                              Next
                              Return Nothing
                          End Function)
    End Function

    ' Calculation > Subtract..., the two members picked and a name given: the report gets the
    ' calculated member as a new header, with Store Sales - Store Cost of each product family.
    <Fact>
    Public Sub SubtractAddsCalculatedMemberToTheReport()
        Dim g As OLAPGrid = NewSheet()
        Client.Answer(Of frmAddFormula)(Sub(f) Client.FillFormula(f, "Margin", "Measures", "[Measures].[Store Sales]", "[Measures].[Store Cost]"))
        Client.Click("Calculation", "Subtract")
        Client.WaitClosed(Of frmAddFormula)()
        Client.AssertNoErrors()
        Assert.Empty(Client.TakeMessages())
        Dim sales = Row(g, "Store Sales"), cost = Row(g, "Store Cost"), margin = Row(g, "Margin")
        Assert.NotNull(margin)
        For i As Integer = 0 To 3
            Assert.Equal(CDbl(sales(i)) - CDbl(cost(i)), CDbl(margin(i)), 2)
        Next
    End Sub

    ' "Add" dragged from the Functions frame and let go over the spreadsheet opens the function editor,
    ' whose OK adds the function to the report: DrinkPlusFood holds Drink + Food.
    <Fact>
    Public Sub FunctionDroppedOnTheReportIsAdded()
        Dim g As OLAPGrid = NewSheet()
        Dim project As Brinolin.OLAP.Client.frmProject = Client.Run(Function() Client.Main._frmProject)
        Client.Run(Sub()
                       Dim tree As MyFunctionsTree = project.MyFunctionsTree
                       Dim row As Integer = Enumerable.Range(0, tree.Rows.Count).First(Function(r) CStr(tree.GetData(r, 0)) = "Add")
                       tree.Select(row, 0)
                       Client.RaiseMouse(tree, "OnMouseDown", tree.GetCellRect(row, 0).Location)
                       Cursor.Position = g.PointToScreen(New Point(g.Width \ 2, g.Height \ 2))
                   End Sub)
        Client.Answer(Of frmAddFormula)(Sub(f) Client.FillFormula(f, "DrinkPlusFood", "Product", "[Product].[All Products].[Drink]", "[Product].[All Products].[Food]"))
        Client.Run(Sub() Client.RaiseMouse(project._dragPanel, "OnMouseUp", Point.Empty))
        Client.WaitClosed(Of frmAddFormula)()
        Client.AssertNoErrors()
        Dim column As Integer = Array.IndexOf(Client.TopHeaders(g), "DrinkPlusFood")
        Assert.True(column >= 0, "The function is not in the report")
        Assert.Equal("2,710.00", Client.Run(Function() g.GetCellText(g.Rows.Fixed, g.Cols.Fixed + column)))
    End Sub

    ' A function of the user's that ends in a bracket, "(Member1-Member2)", made through Calculation > New Function...
    ' and added through Calculation > Add Function To Report...: the function editor asks for Member1 and Member2,
    ' and the report gets Drink - Food.
    <Fact>
    Public Sub FunctionEndingInABracketIsAddedToTheReport()
        Dim g As OLAPGrid = NewSheet()
        Client.AnswerInput("Differences")
        Client.Click("Calculation", "New Function Category...")
        Client.Answer(Of frmFormulaEditor)(Sub(f) Client.FillFunction(f, "Difference", "Differences", "(Member1-Member2)"))
        Client.Click("Calculation", "New Function...")
        Client.Answer(Of Brinolin.GUI.Controls.frmItemCollection)(Sub(f)
                                                                     f.cmbItems.SelectedItem = "Difference"
                                                                     f.cmdOK.PerformClick()
                                                                 End Sub)
        Dim variables() As String = Nothing
        Client.Answer(Of frmAddFormula)(Sub(f)
                                            variables = Enumerable.Range(1, f.flxVariables.Rows.Count - 1).Select(Function(r) CStr(f.flxVariables.GetData(r, 0))).ToArray()
                                            If variables.Length <> 2 OrElse variables(1) <> "Member2" Then f.Close() : Return
                                            Client.FillFormula(f, "DrinkLessFood", "Product", "[Product].[All Products].[Drink]", "[Product].[All Products].[Food]")
                                        End Sub)
        Client.Click("Calculation", "Add Function To Report...")
        Client.WaitClosed(Of frmAddFormula)()
        Client.AssertNoErrors()
        Assert.Equal({"Member1", "Member2"}, variables)
        Dim column As Integer = Array.IndexOf(Client.TopHeaders(g), "DrinkLessFood")
        Assert.True(column >= 0, "The function is not in the report")
        Assert.Equal("-564.00", Client.Run(Function() g.GetCellText(g.Rows.Fixed, g.Cols.Fixed + column)))
    End Sub

    ' The alias given in the Member Names frame of the Tools pane for this member, then its context menu item.
    Private Shared Sub AddMemberNameFromTree(ByVal memberName As String, ByVal uniqueName As String, ByVal item As String)
        Client.Run(Sub()
                       Dim tree As MemberNameTree = Client.Main._frmProject.MyMemberNameTree
                       tree.AddMemberNameByName(memberName, uniqueName)
                       tree.FinishEditing()
                       tree.Select(tree.Rows.Count - 1, 0)
                       Client.Main._frmProject.AddMemberName(New Brinolin.GUI.Controls.CustomMenuItem(item, True), EventArgs.Empty)
                   End Sub)
    End Sub

    ' Add Member Name To All Reports gives every spreadsheet the alias, shown after Retrieve Data.
    <Fact>
    Public Sub MemberNameAliasGoesToAllReports()
        Dim sheets As OLAPGrid() = {NewSheet(), NewSheet()}
        AddMemberNameFromTree("Beverages and Drinks", "[Product].[All Products].[Drink]", "Add Member Name To All Reports")
        For Each g As OLAPGrid In sheets
            Client.Run(Sub() Client.Main._frmProject.reportContainer.SelectedReport = Client.Main._frmProject.reportContainer.GetReports.Cast(Of Report)().First(Function(r) r.OlapDataContainer.Content Is g))
            Client.Click("Report", "Retrieve Data")
            Assert.Contains("Beverages and Drinks", Client.TopHeaders(g))
        Next
        Client.AssertNoErrors()
    End Sub

    ' In Report > Member Names, Enter in an edited name cell ends the edit and keeps the text; the
    ' dialog stays open until its own button is pressed.
    <Fact>
    Public Sub EnterInMemberNamesCellEndsOnlyTheEdit()
        NewSheet()
        AddMemberNameFromTree("Soft Drinks", "[Product].[All Products].[Drink]", "Add Member Name To Selected Report")
        Dim stayedOpen As Boolean, kept As String = Nothing
        Client.Answer(Of frmMemberName)(Sub(f)
                                            f.flxMemberNames.StartEditing(1, 1)
                                            f.flxMemberNames.Editor.Text = "All Drinks"
                                            ' The key as the message loop hands it on: first to the editor's and the form's key processing.
                                            Dim enter As Message = Message.Create(f.flxMemberNames.Editor.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero)
                                            f.flxMemberNames.Editor.PreProcessControlMessage(enter)
                                            stayedOpen = f.Visible
                                            kept = CStr(f.flxMemberNames.GetData(1, 1))
                                            If stayedOpen Then f.cmdOK.PerformClick()
                                        End Sub)
        Client.Click("Report", "Member Names")
        Assert.True(stayedOpen, "Enter closed the dialog")
        Assert.Equal("All Drinks", kept)
        Client.AssertNoErrors()
    End Sub

    ' Report > Slider Options... sets the scale 0..10000; the colour selectors' blue and red colour
    ' the cells as the grid's owner-draw reads them (ends of the scale, a value between); Report > Reset
    ' Slider Colors ends the colouring.
    <Fact>
    Public Sub ColourSliderColoursCellsInRange()
        Dim g As OLAPGrid = NewSheet()
        Client.Answer(Of frmOLAPSlider)(Sub(f)
                                            f.txtMinimum.Text = "0"
                                            f.txtMaximum.Text = "10000"
                                            f.cmdOK.PerformClick()
                                        End Sub)
        Client.Click("Report", "Slider Options")
        Dim slider As ColorSlider = Client.Run(Function() CType(g.ConditionalColorer, OLAPFilterSlider).Slider)
        Client.Run(Sub()
                       slider.MinColor = Color.Blue
                       slider.MaxColor = Color.Red
                   End Sub)
        Dim drawn = Function(v As Double) Client.Run(Function()
                                                        Dim c As Color
                                                        If Not OLAPGrid.GetConditionalColor(g.ConditionalColorer, v, c) Then Return Color.Empty
                                                        Return c
                                                    End Function)
        Assert.Equal(Color.Blue.ToArgb(), drawn(0).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), drawn(20000).ToArgb())
        Dim mid As Color = drawn(CDbl(Row(g, "Unit Sales")(0)))
        Assert.True(mid.R > 0 And mid.B > 0 And mid.G = 0, mid.ToString())
        Client.Click("Report", "Reset Slider Colors")
        Assert.Equal(Color.Empty, drawn(0))
        Client.AssertNoErrors()
    End Sub

    ' A member dragged to the Member Names frame and renamed "Drinks", added through its context
    ' menu to the selected report, replaces Drink in the grid header; Report > Member Properties... with a
    ' property ticked shows it in the report.
    <Fact>
    Public Sub MemberNameAliasAndMemberPropertyShowInTheGrid()
        Dim g As OLAPGrid = NewSheet()
        AddMemberNameFromTree("Drinks", "[Product].[All Products].[Drink]", "Add Member Name To Selected Report")
        Dim ticked As String = Nothing
        Client.Answer(Of Brinolin.frmMemberProperty)(Sub(f)
                                                         f.cmbDimensions.SelectedItem = f.cmbDimensions.Items.Cast(Of DimensionGroup)().First(Function(d) d.Dimension = "Product")
                                                         Dim prop As TreeNode = f.treevwLevels.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).FirstOrDefault()
                                                         If prop Is Nothing Then f.Close() : Return
                                                         ticked = prop.Text
                                                         prop.Checked = True
                                                         f.cmdOK.PerformClick()
                                                     End Sub)
        Client.Click("Report", "Member Properties")
        Client.Click("Report", "Retrieve Data")
        Client.AssertNoErrors()
        Assert.Equal(New String() {"All Products", "Drinks", "Food", "Non-Consumable"}, Client.Run(Function() Enumerable.Range(g.Cols.Fixed, 4).Select(Function(c) CStr(g.GetData(1, c)).Trim()).ToArray()))
        Assert.Equal("Brand", ticked)
        Assert.NotNull(Row(g, "Brand"))
    End Sub

    ' Calculation > Remove Function From Report... with the function picked and the question answered.
    Private Shared Sub RemoveFunction(ByVal name As String, ByVal answer As DialogResult)
        Client.Answer(Of Brinolin.GUI.Controls.frmItemCollection)(Sub(f)
                                                                     f.cmbItems.SelectedItem = name
                                                                     f.cmdOK.PerformClick()
                                                                 End Sub)
        Client.AnswerMessageBox(answer)
        Client.Click("Calculation", "Remove Function From Report...")
    End Sub

    ' Remove Function From Report... on a function that another one uses: No leaves the report as it was,
    ' its sort on the function included; Yes removes both, and a sort on an unrelated function stays.
    <Fact>
    Public Sub RemovedFunctionTakesItsDependentsAndOnlyTheirSort()
        Dim g As OLAPGrid = NewSheet()
        For Each f As String() In {New String() {"Margin", "[Measures].[Store Sales]", "[Measures].[Store Cost]"},
                                   New String() {"Net", "[Measures].[Margin]", "[Measures].[Store Cost]"},
                                   New String() {"Spread", "[Measures].[Store Sales]", "[Measures].[Unit Sales]"}}
            Client.Answer(Of frmAddFormula)(Sub(a) Client.FillFormula(a, f(0), "Measures", f(1), f(2)))
            Client.Click("Calculation", "Subtract")
            Client.WaitClosed(Of frmAddFormula)()
        Next
        Dim od As Brinolin.OLAP.Data.OLAPData = Client.Run(Function() g.OLAPData)
        Dim names As Func(Of String()) = Function() Client.Run(Function() od.FormulaList.Cast(Of Brinolin.OLAP.Data.Formula).Select(Function(f) f.FormulaName).ToArray())
        Client.Run(Sub()
                       od.SortTuple = "[Measures].[Margin]"
                       od.SortDir = Brinolin.OLAP.Data.OLAPData.SortDirection.DESC
                   End Sub)
        RemoveFunction("Margin", DialogResult.No)
        Assert.Equal({"Margin", "Net", "Spread"}, names())
        Assert.Equal(Brinolin.OLAP.Data.OLAPData.SortDirection.DESC, Client.Run(Function() od.SortDir))
        Client.Run(Sub() od.SortTuple = "[Measures].[Spread]")
        RemoveFunction("Margin", DialogResult.Yes)
        Assert.Equal({"Spread"}, names())
        Assert.Equal(Brinolin.OLAP.Data.OLAPData.SortDirection.DESC, Client.Run(Function() od.SortDir))
        Client.AssertNoErrors()
    End Sub

    ' Calculation > Subtract with its two members clicked in the Measures explorer, as the dimension manager
    ' fills the open function editor: OK adds the function with Store Sales - Store Cost.
    <Fact>
    Public Sub SubtractFilledFromTheDimensionManagerIsAdded()
        Dim g As OLAPGrid = NewSheet()
        Client.Click("Dimension Manager", "Maximize Dimensions")
        Dim measures As DimensionMemberContainer = Client.Run(Function() Client.Main._frmProject._DimensionManager.GetDimension("Measures", String.Empty))
        Client.Click("Calculation", "Subtract")
        Dim f As frmAddFormula = Client.Run(Function() Application.OpenForms.OfType(Of frmAddFormula)().First())
        Client.Run(Sub()
                       f.cmbDimensions.SelectedItem = f.cmbDimensions.Items.Cast(Of DimensionGroup)().First(Function(d) d.Dimension = "Measures")
                       f.txtFomulaName.Text = "Gap"
                       f.flxVariables.Select(1, 1)
                   End Sub)
        MemberJobsTests.ClickRow(measures, "Store Sales")
        MemberJobsTests.ClickRow(measures, "Store Cost")
        Client.Run(Sub() f.cmdOK.PerformClick())
        Client.AssertNoErrors()
        Assert.Empty(Client.TakeMessages())
        Assert.Equal("Measures", Client.Run(Function() g.OLAPData.FormulaList.FindByFormulaName("Gap").Dimension))
    End Sub

End Class
