Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Data

' Formatting, charts, gauges, presentation, copy and print, as a user runs them from the main menu on
' reports of the demo cube.
Public Class PresentationJobsTests

    ' Report > New <kind> on the Sales cube, Product on the columns and Measures on the rows of its layout
    ' manager, the product families and the given measures chosen, then Report > Retrieve Data.
    Private Shared Function NewReport(ByVal menu As String, ByVal ParamArray measures() As String) As Report
        AddReport(menu)
        Client.Run(Sub()
                       Client.Main._frmProject._layoutManager.AddDimension(OLAPConstants.Axis.Column, "Product", "")
                       Client.Main._frmProject._layoutManager.AddDimension(OLAPConstants.Axis.Row, "Measures", "")
                       Dim od As OLAPData = Selected().OlapDataContainer.Content.selectedItem.OLAPData
                       od.AddChildren("Product", "", "[Product].[All Products]", 0, False)
                       For Each m As String In measures
                           od.AddSet("Measures", "", m, m, OLAPData.DrillAction.NoDrill, 0)
                       Next
                   End Sub)
        Assert.True(Client.Run(Function() CBool(Client.Main.IsSelectedReportOlapDataConsumer())), "Retrieve Data is disabled")
        Client.Click("Report", "Retrieve Data")
        Assert.True(Client.Run(Function() CBool(Selected().OlapDataContainer.Content.DataFetched)), "No data was retrieved")
        Return Selected()
    End Function

    ' Report > New <kind> on the Sales cube, without dimensions or data.
    Private Shared Sub AddReport(ByVal menu As String)
        Client.ConnectDemoCube()
        Client.Answer(Of Brinolin.frmNewReport)(Sub(f)
                                                    For r As Integer = 1 To f.flxCubes.Rows.Count - 1
                                                        If CStr(f.flxCubes.GetData(r, 0)) = "Sales" Then f.flxCubes.Select(r, 0)
                                                    Next
                                                    f.cmdOK.PerformClick()
                                                End Sub)
        Client.Click("Report", menu)
    End Sub

    Private Shared Function Selected() As Report
        Return Client.Main._frmProject.reportContainer.SelectedReport
    End Function

    ' Each dialog opens under Mono as the program opens it, without a missing-resource error.
    <Fact>
    Public Sub DialogsOpenAsTheProgramOpensThem()
        Dim opened As New List(Of String)
        Dim close As Action(Of Form) = Sub(f)
                                           opened.Add(f.GetType().Name)
                                           f.Close()
                                       End Sub
        Dim grid As OLAPGrid = NewReport("New Spreadsheet", "[Measures].[Unit Sales]").OlapDataContainer.Content
        Client.Answer(Of frmCellProperties)(close)
        Client.Run(Sub()
                       grid.Select(grid.Rows.Fixed, grid.Cols.Fixed)
                       grid.ShowCellProperties()
                   End Sub)
        Client.Answer(Of frmMDX)(close)
        Client.Click("Tools", "MDX Editor")
        Client.Answer(Of frmPresentationImage)(close)
        Client.Click("Tools", "Presentation Images")
        Client.Answer(Of frmAddServer)(close)
        Client.Click("File", "Connect To Olap Server")
        NewReport("New Chart", "[Measures].[Unit Sales]")
        Client.Answer(Of frmChartOptions)(close)
        Client.Click("Chart", "Chart Options")
        NewReport("New Gauge", "[Measures].[Unit Sales]")
        Client.Answer(Of Brinolin.frmGaugeOptions)(close)
        Client.Click("Gauge", "Gauge Options")
        Client.AssertNoErrors()
        Assert.Equal({"frmCellProperties", "frmMDX", "frmPresentationImage", "frmAddServer", "frmChartOptions", "frmGaugeOptions"}, opened.ToArray())
    End Sub

    ' Report > Set Heading renames the report; Spreadsheet > Show Bar Chart draws bars in the cells.
    <Fact>
    Public Sub SetHeadingAndShowBarChartChangeTheSpreadsheet()
        Dim rpt As Report = NewReport("New Spreadsheet", "[Measures].[Unit Sales]")
        Client.Answer(Of Brinolin.GUI.Controls.frmInputbox)(Sub(f)
                                                                f.txtName.Text = "Units by product"
                                                                f.cmdOK.PerformClick()
                                                            End Sub)
        Client.Click("Report", "Set Heading")
        Assert.Equal("Units by product", Client.Run(Function() rpt.Text))
        Dim grid As OLAPGrid = rpt.OlapDataContainer.Content
        Dim before As Boolean = Client.Run(Function() grid.DrawBarChartInGrid)
        Client.Click("Spreadsheet", "Show Bar Chart")
        Assert.NotEqual(before, Client.Run(Function() grid.DrawBarChartInGrid))
        Client.AssertNoErrors()
    End Sub

    ' Chart > Chart Type > Bar Chart turns the series into bars; Chart Options OK keeps them.
    <Fact>
    Public Sub ChartTypeMenuSetsTheSeriesType()
        Dim chart As OLAPChart = NewReport("New Chart", "[Measures].[Unit Sales]").OlapDataContainer.Content
        Assert.Equal(1073, Client.Run(Function() chart.Series(0).Points(0).YValues(0)), 6) ' Unit Sales of Drink in 1997
        Client.Click("Chart", "Chart Type", "Bar Chart")
        Assert.Equal("Bar", Client.Run(Function() chart.Series(0).Type.ToString()))
        Client.Answer(Of frmChartOptions)(Sub(f) f.cmdOK.PerformClick())
        Client.Click("Chart", "Chart Options")
        Assert.Equal("Bar", Client.Run(Function() chart.Series(0).Type.ToString()))
        Client.AssertNoErrors()
    End Sub

    ' Perspective Chart > Add Correlation Line adds the line, Remove Correlation Line takes it away,
    ' Transpose Chart swaps X and Y.
    <Fact>
    Public Sub PerspectiveCorrelationAndTranspose()
        Dim pc As PerspectiveChart = NewReport("New Perspective Chart", "[Measures].[Unit Sales]", "[Measures].[Store Sales]").OlapDataContainer.Content
        Dim x As Double = Client.Run(Function() pc.Series(0).Points(0).XValue)
        Dim y As Double = Client.Run(Function() pc.Series(0).Points(0).YValues(0))
        Assert.Equal(1073, x, 6) ' Unit Sales of Drink in 1997
        Client.Click("Perspective Chart", "Add Correlation Line")
        Assert.Equal(2, Client.Run(Function() pc.Series.Count))
        Client.Click("Perspective Chart", "Remove Correlation Line")
        Assert.Equal(1, Client.Run(Function() pc.Series.Count))
        Client.Click("Perspective Chart", "Transpose Chart")
        Assert.Equal(y, Client.Run(Function() pc.Series(0).Points(0).XValue), 6)
        Assert.Equal(x, Client.Run(Function() pc.Series(0).Points(0).YValues(0)), 6)
        Client.AssertNoErrors()
    End Sub

    ' Add Correlation Line draws the chart again at once, with the line and its coefficient.
    <Fact>
    Public Sub CorrelationLineIsDrawnOnceAdded()
        Dim pc As PerspectiveChart = NewReport("New Perspective Chart", "[Measures].[Unit Sales]", "[Measures].[Store Sales]").OlapDataContainer.Content
        Dim drawn As Integer = 0
        Client.Run(Sub() AddHandler pc.PostPaint, Sub(s, e) drawn = pc.Series.Count)
        Client.Click("Perspective Chart", "Add Correlation Line")
        Assert.Equal(2, drawn)
        Client.AssertNoErrors()
    End Sub

    ' Gauge Options with a custom minimum and maximum of 0 and 2000 and a pointer width of 12 puts the gauges on that
    ' scale, their pointers at the cube's figures; every gauge keeps the options through Retrieve Data, and
    ' the options show them again when opened anew.
    <Fact>
    Public Sub GaugeOptionsAreAppliedAndShownAgain()
        Dim gauge As OLAPGauge = NewReport("New Gauge", "[Measures].[Unit Sales]").OlapDataContainer.Content
        Client.Answer(Of Brinolin.frmGaugeOptions)(Sub(f)
                                                       f.chkScaleCustomMinMax.Checked = True
                                                       f.numScaleMin.Value = 0
                                                       f.numScaleMax.Value = 2000
                                                       f.numPointerWidth.Value = 12
                                                       f.cmdOK.PerformClick()
                                                   End Sub)
        Client.Click("Gauge", "Gauge Options")
        Client.Click("Report", "Retrieve Data")
        Dim units() As Double = {1073, 1637, 649} ' Unit Sales of Drink, Food and Non-Consumable in 1997
        For i As Integer = 0 To 2
            Dim g As Dundas.Gauges.WinControl.CircularGauge = Client.Run(Function() gauge.CircularGauges(i))
            Assert.Equal({0, 2000, 12}, Client.Run(Function() {g.Scales(0).Minimum, g.Scales(0).Maximum, g.Pointers(0).Width}))
            Assert.Equal(units(i), Client.Run(Function() g.Pointers(0).Value), 6)
        Next
        Dim shown() As Decimal = Nothing
        Client.Answer(Of Brinolin.frmGaugeOptions)(Sub(f)
                                                       shown = {If(f.chkScaleCustomMinMax.Checked, 1, 0), f.numScaleMin.Value, f.numScaleMax.Value, f.numPointerWidth.Value}
                                                       f.Close()
                                                   End Sub)
        Client.Click("Gauge", "Gauge Options")
        Assert.Equal({1D, 0D, 2000D, 12D}, shown)
        Client.AssertNoErrors()
    End Sub

    ' A gauge report given a calculated member below zero, Calculation > Subtract of Store Sales from Store Cost: every
    ' gauge, circular and then linear, gets a scale from below its figure to above it, its pointer on the scale.
    <Fact>
    Public Sub GaugeScalesTakeInFiguresBelowZero()
        Dim gauge As OLAPGauge = NewReport("New Gauge", "[Measures].[Store Cost]").OlapDataContainer.Content
        Client.Answer(Of frmAddFormula)(Sub(f) Client.FillFormula(f, "Loss", "Measures", "[Measures].[Store Cost]", "[Measures].[Store Sales]"))
        Client.Click("Calculation", "Subtract")
        Client.WaitClosed(Of frmAddFormula)()
        Client.AssertNoErrors()
        Dim onScale As Action(Of Double()()) = Sub(scales)
                                                   Assert.Equal(6, scales.Length) ' Store Cost and Loss of Drink, Food and Non-Consumable
                                                   Assert.Contains(scales, Function(s) s(1) < 0)
                                                   Assert.All(scales, Sub(s) Assert.True(s(0) < s(1) And s(1) < s(2), String.Join(" ", s)))
                                               End Sub
        onScale(Client.Run(Function() gauge.CircularGauges.Cast(Of Dundas.Gauges.WinControl.CircularGauge)().Select(Function(g) {g.Scales(0).Minimum, g.Pointers(0).Value, g.Scales(0).Maximum}).ToArray()))
        Client.Answer(Of Brinolin.frmGaugeOptions)(Sub(f)
                                                       f.cmbGaugeType.SelectedItem = "Linear"
                                                       f.cmdOK.PerformClick()
                                                   End Sub)
        Client.Click("Gauge", "Gauge Options")
        onScale(Client.Run(Function() gauge.LinearGauges.Cast(Of Dundas.Gauges.WinControl.LinearGauge)().Select(Function(g) {g.Scales(0).Minimum, g.Pointers(0).Value, g.Scales(0).Maximum}).ToArray()))
        Client.AssertNoErrors()
    End Sub

    ' A new gauge report has no gauges until Retrieve Data: opening the Gauge menu leaves Gauge Options disabled
    ' until then, as Chart Options is, instead of letting the options read a first gauge that is not there (index out of range).
    <Fact>
    Public Sub GaugeOptionsWaitForRetrievedData()
        AddReport("New Gauge")
        Dim options As MenuItem = Client.MenuItem("Gauge", "Gauge Options")
        Dim openGauge As Action = Sub() Client.Run(Sub() GetType(MenuItem).GetMethod("OnPopup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(options.Parent, {EventArgs.Empty}))
        openGauge()
        Assert.False(Client.Run(Function() options.Enabled))
        NewReport("New Gauge", "[Measures].[Unit Sales]")
        openGauge()
        Assert.True(Client.Run(Function() options.Enabled))
        Client.AssertNoErrors()
    End Sub

    ' Gauge > Gauge Options, type Linear: the report shows linear gauges, with their pointers, instead of
    ' circular ones.
    <Fact>
    Public Sub GaugeOptionsSwitchToLinearGauges()
        Dim gauge As OLAPGauge = NewReport("New Gauge", "[Measures].[Unit Sales]").OlapDataContainer.Content
        Assert.Equal(1073, Client.Run(Function() gauge.CircularGauges(0).Pointers(0).Value), 6) ' Unit Sales of Drink in 1997
        Client.Answer(Of Brinolin.frmGaugeOptions)(Sub(f)
                                                       f.cmbGaugeType.SelectedItem = "Linear"
                                                       f.cmdOK.PerformClick()
                                                   End Sub)
        Client.Click("Gauge", "Gauge Options")
        Assert.True(Client.Run(Function() gauge.LinearGauges.Count) > 0)
        Assert.Equal(0, Client.Run(Function() gauge.CircularGauges.Count))
        ' The linear pointers are drawn, at the cube's figures.
        Assert.True(Client.Run(Function() gauge.LinearGauges(0).Pointers(0).Width) > 0, "The linear pointer has no width")
        Assert.Equal(1073, Client.Run(Function() gauge.LinearGauges(0).Pointers(0).Value), 6)
        Client.AssertNoErrors()
    End Sub

    ' View > Dashboard View tiles the reports; Tools > View Presentation enters and leaves presentation mode.
    <Fact>
    Public Sub DashboardAndPresentationModeToggle()
        NewReport("New Spreadsheet", "[Measures].[Unit Sales]")
        Dim before As ReportContainer.LayoutMode = Client.Run(Function() Client.Main._frmProject.reportContainer.LayoutType)
        Client.Click("View", "Dashboard View")
        Assert.NotEqual(before, Client.Run(Function() Client.Main._frmProject.reportContainer.LayoutType))
        Client.Click("View", "Dashboard View")
        Assert.Equal(before, Client.Run(Function() Client.Main._frmProject.reportContainer.LayoutType))
        Client.Click("Tools", "View Presentation")
        Assert.True(Client.Run(Function() Client.Main.IsPresentationModeActivated()))
        Client.Run(Sub() Client.Main.ViewPresentation())
        Assert.False(Client.Run(Function() Client.Main.IsPresentationModeActivated()))
        Client.AssertNoErrors()
    End Sub

    ' Tools > View Presentation shows the sheet's reports over the screen, with the keys going to
    ' them; choosing it again gives the normal view back, with the main window's menu, toolbar and size.
    <Fact>
    Public Sub PresentationModeShowsTheReportsFullScreen()
        NewReport("New Spreadsheet", "[Measures].[Unit Sales]")
        Dim chart As Report = NewReport("New Chart", "[Measures].[Unit Sales]")
        Dim area As Brinolin.OLAP.Client.UserForm = Client.Run(Function() Client.Main._frmProject.usrfrmReportContainer)
        Dim before As Rectangle = Client.Run(Function() Client.Main.Bounds)
        Dim rc As ReportContainer = Client.Run(Function() Client.Main._frmProject.reportContainer)
        ' The middle of the part of the chart that its report container shows.
        Dim middle As Func(Of Point) = Function() Client.Run(Function()
                                                                 Dim r As Rectangle = Rectangle.Intersect(chart.RectangleToScreen(chart.ClientRectangle), rc.RectangleToScreen(rc.ClientRectangle))
                                                                 Return New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)
                                                             End Function)
        Client.Click("Tools", "View Presentation")
        Assert.Equal(Client.Run(Function() Screen.PrimaryScreen.WorkingArea), Client.Run(Function() area.Bounds))
        Dim shown As Control = Client.ControlAt(middle())
        Assert.True(Client.Run(Function() shown IsNot Nothing AndAlso chart.Contains(shown)), "The chart is not shown")
        Assert.True(Client.Run(Function() area.ContainsFocus), "The keys do not go to the reports")
        Client.Click("Tools", "View Presentation")
        Assert.Same(Client.Main._frmProject.pnlReports, Client.Run(Function() area.Parent))
        shown = Client.ControlAt(middle())
        Assert.True(Client.Run(Function() shown IsNot Nothing AndAlso chart.Contains(shown)), "The chart is not shown in the report area")
        Assert.Same(Client.Main, Client.Run(Function() Client.Main.mnuMain.GetForm()))
        Assert.Same(Client.Main, Client.Run(Function() Client.Main._tbMain.Parent))
        Assert.Equal(before, Client.Run(Function() Client.Main.Bounds))
        Client.AssertNoErrors()
    End Sub

    ' Edit > Copy Report as comma-separated text puts member captions and values on the clipboard.
    <Fact>
    Public Sub CopyReportPutsCsvOnTheClipboard()
        Dim grid As OLAPGrid = NewReport("New Spreadsheet", "[Measures].[Unit Sales]").OlapDataContainer.Content
        Client.Answer(Of frmCopy)(Sub(f)
                                      f.cmbCopyAs.SelectedItem = "Comma Separated"
                                      f.chkCopyEntire.Checked = True
                                      f.cmdOK.PerformClick()
                                      f.Close()
                                  End Sub)
        Client.Click("Edit", "Copy Report")
        Dim text As String = Client.Run(Function() Clipboard.GetText())
        Assert.Contains("Unit Sales", text)
        Assert.Contains(Client.Run(Function() grid.GetCellText(grid.Rows.Fixed, grid.Cols.Fixed)).Replace(",", ""), text.Replace("""", "").Replace(",", ""))
        Client.AssertNoErrors()
    End Sub

    ' File > Print Preview shows the report's pages.
    <Fact>
    Public Sub PrintPreviewShowsPages()
        NewReport("New Spreadsheet", "[Measures].[Unit Sales]")
        Dim pages As Integer = -1
        Client.Answer(Of Brinolin.frmReportPreview)(Sub(f)
                                                        pages = f.C1PrintPreview1.NavigationBar.ThumbnailsView.Items.Count
                                                        f.Close()
                                                    End Sub)
        Client.Click("File", "Print Preview")
        Assert.True(pages > 0, "The preview showed no pages")
        Client.AssertNoErrors()
    End Sub

    ' The colour lists of Chart Sum Styles, Chart Options and IntelliSelect name each colour once.
    <Fact>
    Public Sub ColourListsNameEachColourOnce()
        NewReport("New Chart", "[Measures].[Unit Sales]")
        Dim opened As Integer, repeating As New List(Of String)
        Dim check As Action(Of Form, ComboBox()) = Sub(f, lists)
                                                        opened += 1
                                                        repeating.AddRange(From c In lists Where c.Items.Count <> c.Items.Cast(Of Object).Distinct().Count() Select c.Name)
                                                        f.Close()
                                                    End Sub
        Client.Answer(Of Brinolin.frmChartSumStyle)(Sub(f) check(f, {f.cmbBorderColor, f.cmbBackColor}))
        Client.Click("Chart", "Chart Sum Styles")
        Client.Answer(Of frmChartOptions)(Sub(f) check(f, {f.cmbChartAppearanceColor1, f.cmbChartAreaAppearanceColor1, f.cmbChartAreaAppearanceColor2}))
        Client.Click("Chart", "Chart Options")
        Client.Answer(Of Brinolin.frmIntelliSelect)(Sub(f) check(f, {f.cmbColor}))
        Client.Click("Dimension Manager", "IntelliSelect")
        Assert.Equal(3, opened)
        Assert.Empty(repeating)
        Client.AssertNoErrors()
    End Sub

    ' Chart Options on a chart with a secondary Y axis shows that axis's format in the Y box and keeps
    ' the X format in the X box.
    <Fact>
    Public Sub ChartOptionsShowTheSecondaryYFormatUnderY()
        Dim chart As OLAPChart = NewReport("New Chart", "[Measures].[Unit Sales]").OlapDataContainer.Content
        Client.Run(Sub()
                       chart.GetChartArea.AxisX.LabelStyle.Format = "N0"
                       chart.GetChartArea.AxisY2.Enabled = Dundas.Charting.WinControl.AxisEnabled.True
                       chart.GetChartArea.AxisY2.LabelStyle.Format = "P"
                   End Sub)
        Dim shown() As String = Nothing
        Client.Answer(Of frmChartOptions)(Sub(f)
                                              shown = {f.cmbXAxisFormat.Text, f.cmbYAxisFormat.Text}
                                              f.Close()
                                          End Sub)
        Client.Click("Chart", "Chart Options")
        Assert.Equal({"N0", "P"}, shown)
        Client.AssertNoErrors()
    End Sub

End Class
