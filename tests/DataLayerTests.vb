Imports System.IO
Imports System.Globalization
Imports System.Xml.Serialization
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Constants

' The data layer as the program joins it: an OLAPData built as a new report builds it, turned into MDX
' by MDXBuilder and run against the sample cube of the OLAP stand-in. Expected figures are summed here
' straight from the facts in the cube file.
Public Class DataLayerTests

    Private Shared ReadOnly CubeFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleCube", "Sample.cub")

    ' One fact row: the member names of each dimension from the top level down, and the measures.
    Private Class FactRow
        Public Time, Product, Store As String()
        Public Units, Sales, Cost As Double
    End Class

    Private Shared _facts As List(Of FactRow)

    Private Shared Function Facts() As List(Of FactRow)
        If _facts Is Nothing Then
            Dim doc As New XmlDocument
            doc.Load(CubeFile)
            Dim cube As XmlNode = doc.SelectSingleNode("//Cube[@name='Sales']")
            Dim paths As New Dictionary(Of String, Dictionary(Of String, String()))
            For Each d As XmlElement In cube.SelectNodes("Dimension")
                Dim byKey As New Dictionary(Of String, String())
                For Each leaf As XmlElement In d.SelectNodes(".//M[not(M)]")
                    Dim names As New List(Of String)
                    Dim m As XmlElement = leaf
                    Do While m.Name = "M"
                        names.Insert(0, m.GetAttribute("name"))
                        m = CType(m.ParentNode, XmlElement)
                    Loop
                    byKey(If(leaf.HasAttribute("key"), leaf.GetAttribute("key"), leaf.GetAttribute("name"))) = names.ToArray()
                Next
                paths(d.GetAttribute("name")) = byKey
            Next
            _facts = New List(Of FactRow)
            For Each line As String In cube.SelectSingleNode("Facts").InnerText.Split(ChrW(10))
                Dim f() As String = line.Trim().Split(";"c)
                If f.Length <> 7 Then Continue For
                _facts.Add(New FactRow With {.Time = paths("Time")(f(0)), .Product = paths("Product")(f(1)), .Store = paths("Store")(f(2)),
                    .Units = Double.Parse(f(4), CultureInfo.InvariantCulture), .Sales = Double.Parse(f(5), CultureInfo.InvariantCulture),
                    .Cost = Double.Parse(f(6), CultureInfo.InvariantCulture)})
            Next
        End If
        Return _facts
    End Function

    ' Unit sales of 1997 (Time has no All member, so 1997 is its default) that pass the test.
    Private Shared Function Units(ByVal where As Func(Of FactRow, Boolean)) As Double
        Return Facts().Where(Function(f) f.Time(0) = "1997" AndAlso where(f)).Sum(Function(f) f.Units)
    End Function

    ' A report as New Report makes it: server, database and cube, plus a clone of the server's connection.
    Private Shared Function NewReport() As OLAPData
        Dim server As New Connection
        server.ConnType = Connection.ConnectionType.Server
        server.Server = "localhost"
        server.Provider = "MSOLAP"
        Dim od As New OLAPData
        od.Server = "localhost"
        od.Database = "FoodMart 2000"
        od.Cube = "Sales"
        od.Conn = CType(server.Clone, Connection)
        Return od
    End Function

    ' The layout manager's DimensionAdded: columns become axis 0, rows axis 1 (frmProject.3).
    Private Shared Function ProductByMeasures() As OLAPData
        Dim od As OLAPData = NewReport()
        od.DimensionList.Add("Product", "", DimensionContainer.DimensionType.Col)
        od.DimensionList.Add("Measures", "", DimensionContainer.DimensionType.Row)
        Return od
    End Function

    Private Shared Sub SelectMember(ByVal od As OLAPData, ByVal dimension As String, ByVal uniqueName As String)
        od.AddSet(dimension, "", uniqueName, uniqueName, OLAPData.DrillAction.NoDrill, 0)
    End Sub

    Private Shared Function Captions(ByVal cs As ADOMD.Cellset, ByVal axis As Integer) As String()
        Return (From p As ADOMD.Position In cs.Axes(axis).Positions Select String.Join("|", (From m As ADOMD.Member In p.Members Select m.Caption))).ToArray()
    End Function

    ' The cell at the axis 0 position named rowCaption and the axis 1 position named colCaption.
    Private Shared Function Cell(ByVal cs As ADOMD.Cellset, ByVal rowCaption As String, ByVal colCaption As String) As Double
        Return Convert.ToDouble(cs(Array.IndexOf(Captions(cs, 0), rowCaption), Array.IndexOf(Captions(cs, 1), colCaption)).Value)
    End Function

    <Fact>
    Public Sub DimensionByMeasuresSumsTheFacts()
        Dim od As OLAPData = ProductByMeasures()
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        ' A dimension without a selection shows its top level and the children of it.
        Assert.Equal({"All Products", "Drink", "Food", "Non-Consumable"}, Captions(cs, 0))
        Assert.Contains("Unit Sales", Captions(cs, 1))
        Assert.Contains("Profit", Captions(cs, 1))
        Assert.Equal(Units(Function(f) True), Cell(cs, "All Products", "Unit Sales"), 6)
        For Each family In {"Drink", "Food", "Non-Consumable"}
            Assert.Equal(Units(Function(f) f.Product(0) = family), Cell(cs, family, "Unit Sales"), 6)
            Dim sales = Facts().Where(Function(f) f.Time(0) = "1997" AndAlso f.Product(0) = family)
            Assert.Equal(sales.Sum(Function(f) f.Sales), Cell(cs, family, "Store Sales"), 6)
            Assert.Equal(sales.Sum(Function(f) f.Sales - f.Cost), Cell(cs, family, "Profit"), 6)
        Next
        Assert.Equal(od.MDX, MDXBuilder.GetMDX(od, False))
    End Sub

    ' Expand mode (the default): drilling adds the member's children; drilling up collapses them again.
    <Fact>
    Public Sub DrillDownAddsChildrenAndDrillUpRemovesThem()
        Dim od As OLAPData = ProductByMeasures()
        MDXBuilder.GETOLAPData(od, False)
        od.DrillDown("Product", "", "[Product].[All Products].[Drink]", 1)
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        Assert.Equal({"All Products", "Drink", "Beverages", "Alcoholic Beverages", "Food", "Non-Consumable"}, Captions(cs, 0))
        Assert.Equal(Units(Function(f) f.Product(1) = "Beverages"), Cell(cs, "Beverages", "Unit Sales"), 6)
        od.DrillUp("Product", "", "[Product].[All Products].[Drink]", 1)
        Assert.Equal({"All Products", "Drink", "Food", "Non-Consumable"}, Captions(MDXBuilder.GETOLAPData(od, False), 0))
    End Sub

    <Fact>
    Public Sub SlicerRestrictsEveryCell()
        Dim od As OLAPData = ProductByMeasures()
        ' A selection in a dimension that is on no axis makes it a slicer.
        SelectMember(od, "Time", "[Time].[1998].[Q1]")
        SelectMember(od, "Store", "[Store].[All Stores].[USA]")
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        For Each family In {"Drink", "Food", "Non-Consumable"}
            Dim expected = Facts().Where(Function(f) f.Time(0) = "1998" AndAlso f.Time(1) = "Q1" AndAlso f.Store(0) = "USA" AndAlso f.Product(0) = family).Sum(Function(f) f.Units)
            Assert.Equal(expected, Cell(cs, family, "Unit Sales"), 6)
        Next
    End Sub

    ' A Formula of the function dialog: plain variable names stand for the members clicked.
    <Fact>
    Public Sub FormulaAddsACalculatedMember()
        Dim od As OLAPData = ProductByMeasures()
        SelectMember(od, "Measures", "[Measures].[Unit Sales]")
        Dim f As New Formula
        f.Dimension = "Measures"
        f.Hierarchy = ""
        f.FormulaName = "Margin"
        f.Formula = "Sales-Cost"
        f.AddVariable("[Measures].[Store Sales]", "Sales")
        f.AddVariable("[Measures].[Store Cost]", "Cost")
        od.FormulaList.Add(f)
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        Assert.Equal({"Unit Sales", "Margin"}, Captions(cs, 1))
        Dim food = Facts().Where(Function(r) r.Time(0) = "1997" AndAlso r.Product(0) = "Food")
        Assert.Equal(food.Sum(Function(r) r.Sales - r.Cost), Cell(cs, "Food", "Margin"), 6)
    End Sub

    ' Client sets are defined in the query, server sets are only named.
    <Fact>
    Public Sub NamedSetsShowTheirMembers()
        Dim od As OLAPData = ProductByMeasures()
        od.NamedSetList.Add(New NamedSet("Best", NamedSet.NamedSetLocation.Client, "Product", "", "{[Product].[Drink],[Product].[Food].[Dairy]}"))
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        Assert.Equal({"Drink", "Dairy"}, Captions(cs, 0))
        Assert.Equal(Units(Function(f) f.Product(1) = "Dairy"), Cell(cs, "Dairy", "Unit Sales"), 6)
        od.NamedSetList.Clear()
        od.NamedSetList.Add(New NamedSet("Top Sellers", NamedSet.NamedSetLocation.Server, "Product", "", ""))
        Assert.Equal({"Cola", "Lemonade", "Mineral Water"}, Captions(MDXBuilder.GETOLAPData(od, False), 0))
    End Sub

    ' Add Series runs the text of GetMDX: a server set is only named there, and the quotes of a client set are doubled.
    <Fact>
    Public Sub AddSeriesQueryShowsTheNamedSetsMembers()
        Dim od As OLAPData = ProductByMeasures()
        od.NamedSetList.Add(New NamedSet("Top Sellers", NamedSet.NamedSetLocation.Server, "Product", "", ""))
        Assert.Equal({"Cola", "Lemonade", "Mineral Water"}, Captions(MDXBuilder.GetCellSet(od, MDXBuilder.GetMDX(od, False)), 0))
        od.NamedSetList.Clear()
        od.NamedSetList.Add(New NamedSet("Meadow", NamedSet.NamedSetLocation.Client, "Product", "", "Filter([Product].[Food].[Dairy].Children, [Product].CurrentMember.Properties('Brand') = 'Meadow Farm')"))
        Assert.Equal({"Milk", "Cheese"}, Captions(MDXBuilder.GetCellSet(od, MDXBuilder.GetMDX(od, False)), 0))
    End Sub

    ' A named set chosen for the Measures slicer picks the measure, also when another slicer follows it.
    <Fact>
    Public Sub MeasureNamedSetInTheSlicerPicksTheMeasure()
        Dim od As OLAPData = NewReport()
        od.DimensionList.Add("Product", "", DimensionContainer.DimensionType.Col)
        od.DimensionList.Add("Measures", "", DimensionContainer.DimensionType.Slicer)
        od.DimensionList.Add("Time", "", DimensionContainer.DimensionType.Slicer)
        SelectMember(od, "Time", "[Time].[1997]")
        od.NamedSetList.Add(New NamedSet("Sales", NamedSet.NamedSetLocation.Client, "Measures", "", "{[Measures].[Store Sales]}"))
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        Dim drink = Facts().Where(Function(f) f.Time(0) = "1997" AndAlso f.Product(0) = "Drink")
        Assert.Equal(drink.Sum(Function(f) f.Sales), Convert.ToDouble(cs(Array.IndexOf(Captions(cs, 0), "Drink")).Value), 6)
    End Sub

    ' The layout panel's remove and the member browser's clear: the views re-query once per change.
    <Fact>
    Public Sub RemovingADimensionAnnouncesTheChangeOnce()
        Dim od As OLAPData = ProductByMeasures()
        od.DimensionList.Add("Store", "", DimensionContainer.DimensionType.Slicer)
        Dim before, after As Integer
        AddHandler od.BeforeOLAPDataChanged, Sub(s, e) before += 1
        AddHandler od.OLAPDataChanged, Sub(s, e) after += 1
        od.DimensionList.Remove("Product", "", False)
        Assert.Equal({1, 1}, {before, after})
        od.DimensionList.RemoveSlicer("Store", "")
        Assert.Equal({2, 2}, {before, after})
    End Sub

    ' The Product departments of 1997 by unit sales, largest first.
    Private Shared Function DepartmentsBySales() As String()
        Return (From f In Facts() Where f.Time(0) = "1997" Group By d = f.Product(1) Into u = Sum(f.Units) Order By u Descending Select d).ToArray()
    End Function

    Private Shared Function Departments() As OLAPData
        Dim od As OLAPData = ProductByMeasures()
        od.AddAllMembersInLevel("Product", "", 2)
        Return od
    End Function

    ' The filter slider: tuple, value, then the mode (frmProject.4).
    <Fact>
    Public Sub TopCountKeepsTheLargest()
        Dim od As OLAPData = Departments()
        od.FilterTuple = "[Measures].[Unit Sales]"
        od.FilterLowerValue = 3
        od.FilterType = OLAPData.FilterMode.TopCount
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        Assert.Equal(DepartmentsBySales().Take(3).OrderBy(Function(d) d), Captions(cs, 0).OrderBy(Function(d) d))
    End Sub

    <Fact>
    Public Sub SortOrdersTheRowsByTheMeasure()
        Dim od As OLAPData = Departments()
        od.SortTuple = "[Measures].[Unit Sales]"
        od.SortDir = OLAPData.SortDirection.BDESC
        Assert.Equal(DepartmentsBySales(), Captions(MDXBuilder.GETOLAPData(od, False), 0))
    End Sub

    ' Project.Save writes the report's OLAPData with XmlSerializer; Open reads the node back the same way.
    <Fact>
    Public Sub XmlRoundTripKeepsTheQuery()
        Dim od As OLAPData = ProductByMeasures()
        od.DrillDown("Product", "", "[Product].[All Products].[Food]", 1)
        SelectMember(od, "Time", "[Time].[1998]")
        od.NamedSetList.Add(New NamedSet("Best", NamedSet.NamedSetLocation.Client, "Store", "", "{[Store].[USA]}"))
        od.DimensionList.Add("Store", "", DimensionContainer.DimensionType.Row)
        od.SortTuple = "[Measures].[Unit Sales]"
        od.SortDir = OLAPData.SortDirection.DESC
        od.FilterTuple = "[Measures].[Unit Sales]"
        od.FilterLowerValue = 100
        od.FilterType = OLAPData.FilterMode.Above
        Dim before As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)

        Dim ms As New MemoryStream
        Dim xs As New XmlSerializer(GetType(OLAPData))
        xs.Serialize(ms, od)
        Dim saved As New XmlDocument
        saved.LoadXml(System.Text.Encoding.UTF8.GetString(ms.ToArray()))
        Dim node As New XmlDocument
        node.AppendChild(node.ImportNode(saved.SelectSingleNode("OLAPData"), True))
        Dim copy As OLAPData = CType(xs.Deserialize(New StringReader(node.OuterXml)), OLAPData)

        Dim after As ADOMD.Cellset = MDXBuilder.GETOLAPData(copy, False)
        Assert.Equal(od.MDX, copy.MDX)
        Assert.Equal(Captions(before, 0), Captions(after, 0))
        Assert.Equal(before(0, 0).Value, after(0, 0).Value)
    End Sub

    ' Report > Reset Report: back to an empty definition on the same cube, announced to the views.
    <Fact>
    Public Sub ResetGoesBackToANewReport()
        Dim od As OLAPData = Departments()
        od.FilterType = OLAPData.FilterMode.TopCount
        Dim changed As Integer
        AddHandler od.OLAPDataChanged, Sub(s, e) changed += 1
        od.Reset()
        Assert.Equal(1, changed)
        Assert.Equal(0, od.DimensionList.Count)
        Assert.Equal(OLAPData.FilterMode.None, od.FilterType)
        Assert.Equal("Sales", od.Cube)
    End Sub

    ' The grid's cell editor accepts an expression and writes its value.
    <Fact>
    Public Sub CalculatedValueEvaluatesThroughTheCube()
        Dim value As Double
        Assert.True(MDXBuilder.GetCalculatedValue(NewReport(), value, "10.5*2"))
        Assert.Equal(21.0, value)
        Assert.False(MDXBuilder.GetCalculatedValue(NewReport(), value, "10.5*"))
        Assert.Equal(21.0, value)
    End Sub

    ' Acceptance queries 2-4 and 8 of the stand-in (olap-server.md 4.8), through the small builders.
    <Fact>
    Public Sub MemberBuildersAnswerFromTheCube()
        Dim od As OLAPData = NewReport()
        Dim measures As ADOMD.Cellset = MDXBuilder.GetMembersInLevel(od, "Measures", "", 0)
        Assert.Equal({"Unit Sales", "Store Sales", "Store Cost", "Sales Count", "Profit"}, Captions(measures, 0))
        Assert.Equal(Units(Function(f) True), Convert.ToDouble(measures(0).Value), 6)
        Assert.Equal({"Drink", "Food", "Non-Consumable"}, Captions(MDXBuilder.GetChildren(od, "[Product].[All Products]"), 0))
        Assert.Equal("[Product].[All Products].[Drink]", MDXBuilder.GetParentUniqueName(od, "[Product].[All Products].[Drink].[Beverages]"))
        Assert.Equal(3.0, Convert.ToDouble(MDXBuilder.GetCount(od, "Product", "", "[Product].[All Products].Children")(0).Value))
    End Sub

    ' Acceptance query 7 (INSTR finds a match at any position, the first included) and 11: SearchForPropertyValues closes its connection first.
    <Fact>
    Public Sub SearchesFilterByNameAndProperty()
        Dim od As OLAPData = NewReport()
        Dim doc As New XmlDocument
        doc.Load(CubeFile)
        Dim names As New List(Of String) From {"All Products"}
        names.AddRange(From m As XmlElement In doc.SelectNodes("//Dimension[@name='Product']//M") Select m.GetAttribute("name"))
        Assert.Equal(names.Where(Function(n) n.StartsWith("Ba")), Captions(MDXBuilder.SearchForMembers(od, "Product", "", "Ba", Constant.SearchMode.Left), 0))
        Assert.Equal(names.Where(Function(n) n.EndsWith("es")), Captions(MDXBuilder.SearchForMembers(od, "Product", "", "es", Constant.SearchMode.Right), 0))
        Assert.Equal(names.Where(Function(n) InStr(n, "B", CompareMethod.Text) > 0), Captions(MDXBuilder.SearchForMembers(od, "Product", "", "B", Constant.SearchMode.InStr), 0))
        Assert.Equal({"Valley Foods", "Maple Corner"}, Captions(MDXBuilder.SearchForPropertyValues(od, "Store", "", "Store Name", "Store Type", "Small", Constant.SearchMode.Left), 0))
    End Sub

    ' Worked examples of olap-server.md 2.5, each built the way the program builds it.
    <Fact>
    Public Sub SlicedSortedReportWithoutEmptyRows()
        Dim od As OLAPData = ProductByMeasures()
        SelectMember(od, "Measures", "[Measures].[Unit Sales]")
        SelectMember(od, "Measures", "[Measures].[Store Sales]")
        SelectMember(od, "Time", "[Time].[1997]")
        od.RemoveEmptyRows = True
        od.SortTuple = "[Measures].[Unit Sales]"
        od.SortDir = OLAPData.SortDirection.DESC
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        Dim families = (From f In {"Drink", "Food", "Non-Consumable"} Order By Units(Function(r) r.Product(0) = f) Descending).ToList()
        families.Insert(0, "All Products")
        Assert.Equal(families, Captions(cs, 0))
        Assert.Equal({"Unit Sales", "Store Sales"}, Captions(cs, 1))
    End Sub

    <Fact>
    Public Sub TwoDimensionsOnOneAxisCrossJoin()
        Dim od As OLAPData = ProductByMeasures()
        SelectMember(od, "Product", "[Product].[Drink]")
        od.DimensionList.Add("Store", "", DimensionContainer.DimensionType.Col)
        od.AddSet("Store", "", "[Store].[USA]", "[Store].[USA].CHILDREN", OLAPData.DrillAction.DrillDown, 1)
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        Assert.Equal({"Drink|CA", "Drink|WA"}, Captions(cs, 0))
        Assert.Equal(Units(Function(f) f.Product(0) = "Drink" AndAlso f.Store(1) = "WA"), Cell(cs, "Drink|WA", "Unit Sales"), 6)
    End Sub

    ' A member property becomes a measure; filtering on it looks only at the property's level.
    <Fact>
    Public Sub BetweenFilterOnAPropertyMeasure()
        Dim od As OLAPData = NewReport()
        od.DimensionList.Add("Store", "", DimensionContainer.DimensionType.Col)
        od.DimensionList.Add("Measures", "", DimensionContainer.DimensionType.Row)
        od.AddAllMembersInLevel("Store", "", 3)
        od.PropertyList.Add(New _Property("Store", "", "Store Name", "Store Sqft"))
        od.FilterTuple = "[Measures].[Store Sqft]"
        od.FilterLowerValue = 10000
        od.FilterUpperValue = 25000
        od.FilterType = OLAPData.FilterMode.Between
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        Assert.Equal({"Harbor Market", "Rainier Mart", "Plaza Fresca"}, Captions(cs, 0))
        Assert.Equal(21000.0, Cell(cs, "Rainier Mart", "Store Sqft"))
    End Sub

    <Fact>
    Public Sub PercentageOfParentIsOneAtTheTop()
        Dim od As OLAPData = ProductByMeasures()
        SelectMember(od, "Measures", "[Measures].[Unit Sales]")
        od.PercentageCalc = OLAPData.PercentageCalculation.Column
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        Assert.Equal({"Ratio"}, Captions(cs, 1))
        Assert.Equal(1.0, Cell(cs, "All Products", "Ratio"))
        Assert.Equal(Units(Function(f) f.Product(0) = "Food") / Units(Function(f) True), Cell(cs, "Food", "Ratio"), 9)
    End Sub

    ' Divide by and decimals go through the [Aggregation] member of each slicer dimension.
    <Fact>
    Public Sub DivideByWithDecimals()
        Dim od As OLAPData = ProductByMeasures()
        SelectMember(od, "Measures", "[Measures].[Unit Sales]")
        od.DimensionList.Add("Store", "", DimensionContainer.DimensionType.Slicer)
        od.DivideByEnabled = True
        od.DivideByNumber = 1000
        od.NoOfDecimals = 2
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        Dim drink As Double = Units(Function(f) f.Product(0) = "Drink")
        Assert.Equal(drink / 1000, Cell(cs, "Drink", "Unit Sales"), 9)
        Assert.Equal((drink / 1000).ToString("0.00", CultureInfo.InvariantCulture), cs(1, 0).FormattedValue)
    End Sub

    <Fact>
    Public Sub EliminatedMembersNamedSetAndFormulaTogether()
        Dim od As OLAPData = ProductByMeasures()
        SelectMember(od, "Measures", "[Measures].[Unit Sales]")
        od.NamedSetList.Add(New NamedSet("Best", NamedSet.NamedSetLocation.Client, "Product", "", "{[Product].[Drink],[Product].[Food].[Dairy],[Product].[Non-Consumable]}"))
        od.AddExceptSet("Product", "", "[Product].[All Products].[Non-Consumable]", "[Product].[All Products].[Non-Consumable]", OLAPData.DrillAction.NoDrill, 1)
        Dim f As New Formula
        f.Dimension = "Measures"
        f.Hierarchy = ""
        f.FormulaName = "Double"
        f.Formula = "U*2"
        f.AddVariable("[Measures].[Unit Sales]", "U")
        f.SolveOrder = True
        f.SolveOrderString = "1"
        od.FormulaList.Add(f)
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False)
        Assert.Equal({"Drink", "Dairy"}, Captions(cs, 0))
        Assert.Equal(2 * Units(Function(r) r.Product(1) = "Dairy"), Cell(cs, "Dairy", "Double"), 6)
    End Sub

    ' The member browser (DimensionMemberContainer): one dimension, drilled member by member.
    <Fact>
    Public Sub MemberBrowserMarksDrilledMembers()
        Dim od As OLAPData = NewReport()
        od.DimensionList.Add(New DimensionContainer("Product", "", DimensionContainer.DimensionType.Col))
        MDXBuilder.GETOLAPData(od, True)
        od.DrillDown("Product", "", "[Product].[All Products].[Drink]", 1)
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, True)
        Dim drilled = From p As ADOMD.Position In cs.Axes(0).Positions Where p.Members(0).DrilledDown Select p.Members(0).Caption
        Assert.Equal({"All Products", "Drink"}, drilled)
        Assert.Equal(2, cs.Axes(0).Positions(1).Members(0).ChildCount)
        od.DrillUp("Product", "", "[Product].[All Products]", 0)
        Assert.Equal({"All Products"}, Captions(MDXBuilder.GETOLAPData(od, True), 0))
    End Sub

    ' Data marking: visual totals, and the axis cut down to the members shown in the browser.
    <Fact>
    Public Sub VisualTotalsWithIntersect()
        Dim od As OLAPData = ProductByMeasures()
        od.VisualTotals = True
        Dim cs As ADOMD.Cellset = MDXBuilder.GETOLAPData(od, False, "{[Product].[Drink],[Product].[Food]}", "Product", "")
        Assert.Equal({"Drink", "Food"}, Captions(cs, 0))
        Assert.Equal(Units(Function(f) f.Product(0) = "Food"), Cell(cs, "Food", "Unit Sales"), 6)
    End Sub

    ' A member picked after one of its children is added to the selection too, and shows in the report.
    <Fact>
    Public Sub ParentPickedAfterItsChildIsAddedToo()
        Dim od As OLAPData = ProductByMeasures()
        SelectMember(od, "Product", "[Product].[Drink].[Beverages]")
        SelectMember(od, "Product", "[Product].[Drink]")
        Assert.Equal(2, od.DimensionList.GetDimension("Product", "").MDXList.Count)
        Assert.Contains("Drink", Captions(MDXBuilder.GETOLAPData(od, False), 0))
    End Sub

    ' The intersect of IntelliSelect drops every formula but those of its own dimension and hierarchy.
    <Fact>
    Public Sub FormulasOutsideADimensionAreRemoved()
        Dim list As New FormulaList
        For Each f As String() In {New String() {"A", "Time", ""}, New String() {"B", "Time", "Fiscal"}, New String() {"C", "Product", ""}, New String() {"D", "Product", "Fiscal"}}
            list.Add(New Formula With {.FormulaName = f(0), .Dimension = f(1), .Hierarchy = f(2)})
        Next
        list.Remove("Time", "", False)
        Assert.Equal({"A"}, list.Cast(Of Formula).Select(Function(f) f.FormulaName).ToArray())
    End Sub

    ' The dimension and named set lists keep their items through a binary copy.
    <Fact>
    Public Sub DimensionAndNamedSetListsSurviveABinaryCopy()
        Dim od As OLAPData = ProductByMeasures()
        od.NamedSetList.Add(New NamedSet("Best", NamedSet.NamedSetLocation.Client, "Product", "", "{[Product].[Drink]}"))
        od.NamedSetList.Add(New NamedSet("Top Sellers", NamedSet.NamedSetLocation.Server, "Product", "", ""))
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim ms As New MemoryStream
        bf.Serialize(ms, od.DimensionList)
        bf.Serialize(ms, od.NamedSetList)
        ms.Position = 0
        Dim dims As DimensionList = CType(bf.Deserialize(ms), DimensionList)
        Dim sets As NamedSetList = CType(bf.Deserialize(ms), NamedSetList)
        Assert.Equal({"Product", "Measures"}, dims.Cast(Of DimensionContainer).Select(Function(d) d.Dimension).ToArray())
        Assert.Equal({"Best", "Top Sellers"}, sets.Cast(Of NamedSet).Select(Function(n) n.Name).ToArray())
    End Sub

End Class
