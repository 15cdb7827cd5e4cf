Imports System.Globalization
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Statistics

' Reports show the sample cube's figures: each control is made by an OLAPDataContainer as a new report
' makes it, shown in a form, given the report's dimensions and run with GetOLAPData. All of it runs on the
' client's UI thread (Client.Run): Mono's libgdiplus is not safe for forms drawn on two threads at once.
Public Class ReportDisplayTests
    Implements IDisposable

    Private ReadOnly _form As Form = Client.Run(Function() New Form With {.Width = 640, .Height = 480})

    Private Const Families As String = "[Product].[All Products]"
    Private Shared ReadOnly FamilyNames() As String = {"Drink", "Food", "Non-Consumable"}

    ' A report of the given kind on FoodMart 2000 / Sales with the product families down the side
    ' (axis 0) and the measures across (axis 1).
    Private Function NewReport(ByVal content As OLAPConstants.OLAPContent, ByVal ParamArray measures() As String) As Object
        Dim container As New OLAPDataContainer With {.Dock = DockStyle.Fill}
        _form.Controls.Add(container)
        _form.Show()
        Dim report As Object = container.AddContent("localhost", "FoodMart 2000", "Sales", content)
        Dim od As OLAPData = report.OLAPData
        od.Conn = New Connection With {.ConnType = Connection.ConnectionType.Server, .Server = "localhost", .Provider = "MSOLAP"}
        od.DimensionList.Add("Product", String.Empty, DimensionContainer.DimensionType.Col)
        od.AddChildren("Product", String.Empty, Families, 0, False)
        od.DimensionList.Add("Measures", String.Empty, DimensionContainer.DimensionType.Row)
        For Each m As String In measures
            od.AddSet("Measures", String.Empty, m, m, OLAPData.DrillAction.NoDrill, 0)
        Next
        Return report
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Client.Run(Sub() _form.Dispose())
    End Sub

    ' A value as the cube computes it for 1997 (the default time member).
    Private Shared Function CubeValue(ByVal family As String, ByVal measure As String) As Double
        Dim cs As New ADOMD.Cellset
        cs.Open("SELECT {" & Families & ".[" & family & "]} on axis(0) FROM [Sales] WHERE (" & measure & ")", "Data Source=localhost;Initial Catalog=FoodMart 2000")
        Return CDbl(cs.Item(0).Value)
    End Function

    ' The data cell shows the cube's value divided by the report's divide-by number and with its
    ' decimals, whether the client formats it or the query's [Aggregation] member (Gender in the slicer) does.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub SpreadsheetCellShowsCubeValueWithDecimalsAndDivideBy(ByVal withSlicer As Boolean)
        Client.Run(Sub()
                       Dim saved As CultureInfo = CultureInfo.CurrentCulture
                       Try
                           System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
                           Dim grid As OLAPGrid = NewReport(OLAPConstants.OLAPContent.Spreadsheet, "[Measures].[Unit Sales]")
                           If withSlicer Then grid.OLAPData.DimensionList.Add("Gender", String.Empty, DimensionContainer.DimensionType.Slicer)
                           grid.OLAPData.NoOfDecimals = 2
                           grid.OLAPData.DivideByEnabled = True
                           grid.OLAPData.DivideByNumber = 1000
                           grid.GetOLAPData()
                           Assert.True(grid.DataFetched)
                           For i As Integer = 0 To 2
                               Dim expected As String = (CubeValue(FamilyNames(i), "[Measures].[Unit Sales]") / 1000).ToString("0.00")
                               Assert.Equal(expected, grid.GetCellText(grid.Rows.Fixed + i, grid.Cols.Fixed))
                           Next
                           Assert.NotNull(grid.CreateImage())
                       Finally
                           System.Threading.Thread.CurrentThread.CurrentCulture = saved
                       End Try
                   End Sub)
    End Sub

    ' One series per measure, with one point per row member holding the cube's value.
    <Fact>
    Public Sub ChartHasOnePointPerRowMemberWithCubeValues()
        Client.Run(Sub()
                       Dim chart As OLAPChart = NewReport(OLAPConstants.OLAPContent.Chart, "[Measures].[Unit Sales]")
                       chart.GetOLAPData()
                       Assert.True(chart.DataFetched)
                       Assert.Equal(1, chart.Series.Count)
                       Dim points = chart.Series(0).Points
                       Assert.Equal(3, points.Count)
                       For i As Integer = 0 To 2
                           Assert.Equal(FamilyNames(i), points(i).AxisLabel)
                           Assert.Equal(CubeValue(FamilyNames(i), "[Measures].[Unit Sales]"), points(i).YValues(0), 6)
                       Next
                   End Sub)
    End Sub

    ' Each point sits at (first measure, second measure); the correlation line is the least-squares
    ' line of 008 Statistics across the X axis.
    <Fact>
    Public Sub PerspectivePointsSitAtMeasuresAndCorrelationMatchesStatistics()
        Client.Run(Sub()
                       Dim pc As PerspectiveChart = NewReport(OLAPConstants.OLAPContent.PerspectiveChart, "[Measures].[Unit Sales]", "[Measures].[Store Sales]")
                       pc.GetOLAPData()
                       Assert.True(pc.DataFetched)
                       Dim xs(2), ys(2) As Double
                       For i As Integer = 0 To 2
                           xs(i) = CubeValue(FamilyNames(i), "[Measures].[Unit Sales]")
                           ys(i) = CubeValue(FamilyNames(i), "[Measures].[Store Sales]")
                           Assert.Equal(xs(i), pc.Series(0).Points(i).XValue, 6)
                           Assert.Equal(ys(i), pc.Series(0).Points(i).YValues(0), 6)
                       Next
                       pc.CorrelationAdded = True
                       Dim info = Statistics.GetCorrelationInfo(xs, ys)
                       Dim line = pc.Series(1).Points
                       For Each p In line
                           Assert.Equal(info.a + info.b * p.XValue, p.YValues(0), 6)
                       Next
                       Assert.True(line(0).XValue <= xs.Min() And line(1).XValue >= xs.Max())
                   End Sub)
    End Sub

    ' One gauge per cell, its pointer at the cell's value.
    <Fact>
    Public Sub GaugePointerHoldsItsCellValue()
        Client.Run(Sub()
                       Dim gauge As OLAPGauge = NewReport(OLAPConstants.OLAPContent.Gauge, "[Measures].[Unit Sales]", "[Measures].[Store Sales]")
                       gauge.GetOLAPData()
                       Assert.True(gauge.DataFetched)
                       Assert.Equal(6, gauge.CircularGauges.Count)
                       For i As Integer = 0 To 2
                           Assert.Equal(CubeValue(FamilyNames(i), "[Measures].[Unit Sales]"), gauge.CircularGauges(2 * i).Pointers(0).Value, 6)
                           Assert.Equal(CubeValue(FamilyNames(i), "[Measures].[Store Sales]"), gauge.CircularGauges(2 * i + 1).Pointers(0).Value, 6)
                       Next
                   End Sub)
    End Sub

End Class
