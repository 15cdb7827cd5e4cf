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
    Private Shared Sub ClickRow(ByVal ex As DimensionMemberContainer, ByVal text As String, Optional ByVal clicks As Integer = 1)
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

End Class
