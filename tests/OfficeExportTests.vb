Imports System.IO
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Constants
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Office2
Imports Microsoft.Office.Interop

' Tools > Export To Office as the program drives it: spreadsheet reports of a report container on the sample
' cube, chosen in frmOfficeExport and written through the Excel and PowerPoint stand-ins. They run on the
' client's UI thread (Client.Run): Mono's libgdiplus is not safe for forms drawn on two threads at once.
Public Class OfficeExportTests

    Shared Sub New()
        Environment.SetEnvironmentVariable("BRINOLIN_OLAP_SERVERS", "localhost=" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleCube", "Sample.cub"))
    End Sub

    ' Unit Sales of 1997 by Product, fetched as Retrieve Data does.
    Private Shared Function AddReport(ByVal container As ReportContainer, ByVal name As String) As Report
        Dim od As New OLAPData
        od.Server = "localhost"
        od.Database = "FoodMart 2000"
        od.Cube = "Sales"
        od.Conn = New Connection With {.ConnType = Connection.ConnectionType.Server, .Server = "localhost", .Provider = "MSOLAP"}
        od.DimensionList.Add("Product", "", DimensionContainer.DimensionType.Col)
        od.DimensionList.Add("Measures", "", DimensionContainer.DimensionType.Row)
        od.AddSet("Measures", "", "[Measures].[Unit Sales]", "[Measures].[Unit Sales]", OLAPData.DrillAction.NoDrill, 0)
        Dim rpt As Report = container.AddReport(name, od, OLAPConstants.OLAPContent.Spreadsheet)
        rpt.OlapDataContainer.Content.GetOLAPData()
        Return rpt
    End Function

    ' Sheet 2, row 3, column 2 of an existing workbook: the measure caption above, the product captions to the
    ' left, the values with the report's divide-by and decimals, whether the grid or the query's slicer
    ' member applies them.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub ExcelExportWritesTheReportWhereTheDefinitionSays(ByVal withSlicer As Boolean)
        Client.Run(Sub()
                       Dim container As New ReportContainer
                       Dim rpt As Report = AddReport(container, "Units")
                       Dim od As OLAPData = rpt.OlapDataContainer.Content.OLAPData
                       If withSlicer Then od.DimensionList.Add("Store", "", DimensionContainer.DimensionType.Slicer)
                       od.DivideByEnabled = True
                       od.DivideByNumber = 1000
                       od.NoOfDecimals = 2
                       rpt.OlapDataContainer.Content.GetOLAPData()
                       Dim file As String = Path.GetTempFileName()
                       Dim book As Excel._Workbook = New Excel._Application().Workbooks.Add()
                       book.SaveAs(file)
                       Dim form As New frmOfficeExport(New OfficeExportFactory, container.GetReports())
                       form.SetOfficeApp("Excel")
                       form.GetOfficeGrid().SetExportData(New ExcelExport With {.Report = rpt.Text, .Sheet = 2, .Row = 3, .Col = 2})
                       form.optExistingFile.Checked = True
                       form.txtFile.Text = file
                       form.ExportToOffice()

                       Dim sheet As Excel.Worksheet = CType(New Excel._Application().Workbooks.Open(file).Sheets(2), Excel.Worksheet)
                       Assert.Equal("Unit Sales", sheet.Cells(3, 3).Value)
                       Assert.Equal({"All Products", "Drink", "Food", "Non-Consumable"}, (From r In {4, 5, 6, 7} Select CStr(sheet.Cells(r, 2).Value)).ToArray())
                       Assert.Equal({3.359, 1.073, 1.637, 0.649}, (From r In {4, 5, 6, 7} Select Math.Round(CDbl(sheet.Cells(r, 3).Value), 9)).ToArray())
                       Assert.Equal("0.00", sheet.Cells(5, 3).NumberFormat)
                   End Sub)
    End Sub

    ' The second report goes to slide 3: one picture of each chosen report, placed on its slide.
    <Fact>
    Public Sub PowerpointExportTakesOnePicturePerChosenReport()
        Client.Run(Sub()
                       Dim container As New ReportContainer
                       Dim first As Report = AddReport(container, "First")
                       Dim second As Report = AddReport(container, "Second")
                       Dim form As New frmOfficeExport(New OfficeExportFactory, container.GetReports())
                       form.SetOfficeApp("Powerpoint")
                       form.GetOfficeGrid().SetSlide(second.Text, 3)
                       Dim list As OfficeExportList = form.GetOfficeExportList()
                       Assert.Equal({first.Text, second.Text}, (From p As PowerpointExport In list Select p.Report).ToArray())
                       Assert.Equal({1, 3}, (From p As PowerpointExport In list Select p.Slide).ToArray())
                       For Each p As PowerpointExport In list
                           Using picture As Image = Image.FromFile(p.ImagePath)
                               Assert.True(picture.Width > 1)
                           End Using
                       Next
                       OfficeExportHelper.ExportToOffice(list)
                       ' The presentation the export shows, saved to read back how many pictures each slide holds.
                       Dim saved As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
                       Call New PowerPoint.ApplicationClass().ActivePresentation.SaveAs(saved)
                       Dim pictures As New List(Of Integer)
                       For Each line As String In File.ReadAllLines(saved)
                           If line.StartsWith("slide") Then pictures.Add(0)
                           If line.StartsWith("picture") Then pictures(pictures.Count - 1) += 1
                       Next
                       Assert.Equal({1, 0, 1}, pictures.ToArray())
                   End Sub)
    End Sub

    ' Export Powerpoint Presentation As Images: one image a slide, in a folder named as the chosen file.
    <Fact>
    Public Sub PresentationExportsOneImagePerSlide()
        Client.Run(Sub()
                       Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
                       Directory.CreateDirectory(folder)
                       Dim deck As PowerPoint._Presentation = New PowerPoint.ApplicationClass().Presentations.Add()
                       deck.Slides.Add(1, PowerPoint.PpSlideLayout.ppLayoutBlank)
                       deck.Slides.Add(2, PowerPoint.PpSlideLayout.ppLayoutBlank)
                       deck.SaveAs(Path.Combine(folder, "Deck.ppt"))
                       PowerpointHelper.ExportPresentationImages(Path.Combine(folder, "Deck.ppt"), Path.Combine(folder, "Images.png"))
                       Assert.Equal({"Slide1.png", "Slide2.png"}, Directory.GetFiles(Path.Combine(folder, "Images")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
                   End Sub)
    End Sub

    ' Save as a named export, then into the project file: Project.SaveOfficeExport writes the factory, and the
    ' loop of Project.OpenOfficeExport (which fills the open project's factory) reads it back through
    ' Project.SetProperties. Choosing the export in the dialog again restores the choices.
    <Fact>
    Public Sub NamedExportRoundTripsThroughTheProjectXml()
        Client.Run(Sub()
                       Dim container As New ReportContainer
                       Dim rpt As Report = AddReport(container, "Units")
                       Dim factory As New OfficeExportFactory
                       Dim form As New frmOfficeExport(factory, container.GetReports())
                       form.GetOfficeGrid().SetExportData(New ExcelExport With {.Report = rpt.Text, .Sheet = 2, .Row = 5, .Col = 3})
                       form.optExistingFile.Checked = True
                       form.txtFile.Text = "Book.xls"
                       Dim list As OfficeExportList = form.GetOfficeExportList()
                       list.NamedExport = "Monthly"
                       factory.AddNamedExport(list)

                       Dim doc As New XmlDocument
                       ProjectMethod("SaveOfficeExport").Invoke(Nothing, New Object() {doc.AppendChild(doc.CreateElement("Project")), factory})
                       Dim loaded As New OfficeExportFactory
                       For Each listNode As XmlElement In doc.SelectNodes("Project/OfficeFactory/OfficeExportList")
                           Dim read As New OfficeExportList
                           loaded.Add(read)
                           ProjectMethod("SetProperties").Invoke(Nothing, New Object() {doc, listNode, read, GetType(OfficeExportList)})
                           For Each itemNode As XmlElement In listNode.SelectNodes("ExcelExport")
                               Dim item As New ExcelExport
                               read.Add(item)
                               ProjectMethod("SetProperties").Invoke(Nothing, New Object() {doc, itemNode, item, GetType(ExcelExport)})
                           Next
                       Next

                       Dim again As New frmOfficeExport(loaded, container.GetReports())
                       again.cmbNamedExports.SelectedItem = "Monthly"
                       Dim grid As OfficeExportGrid = again.GetOfficeGrid()
                       Assert.Equal({True, rpt.Text, 2, 5, 3}, {grid.GetData(1, 0), grid.GetData(1, 1), CInt(grid.GetData(1, 3)), CInt(grid.GetData(1, 4)), CInt(grid.GetData(1, 5))})
                       Assert.True(again.optExistingFile.Checked)
                       Assert.Equal("Book.xls", again.txtFile.Text)
                   End Sub)
    End Sub

    Private Shared Function ProjectMethod(ByVal name As String) As Reflection.MethodInfo
        Return GetType(Brinolin.OLAP.Client.Project).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
    End Function

End Class
