' Saves the whole OLAP project workspace to an XmlDocument and rebuilds it from one. The saved
' state covers panel visibility, floating-panel geometry, office export definitions, chart summary
' styles, presentation images and the shared IntelliChart. For each tab page it also covers every
' report with its layout, filter slider, links, dimensions, chart, grid or gauge state and
' serialized OLAPData. SaveImpl reads the live forms reached through Main._frmMain and writes
' elements under XML/Project, and Open(XmlDocument) reads the same names back, so a name changed
' on one side must change on the other. Plain objects go through the mirrored GetProperties and
' SetProperties helpers, while charts, gauges and OLAPData are embedded as XML from their own
' serializers. Open restores every report first and resolves report links in a second pass once
' all reports exist.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.ComponentModel
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Color
Imports Brinolin.GUI.Controls.C1Tree
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Controls
Imports System.Windows.Forms
Imports System.IO
Imports Brinolin.General.Attributes
Imports Brinolin.OLAP.Office2
Imports Dundas.Charting.WinControl
Imports Brinolin.OLAP.Office
Imports Brinolin.OLAP.Helper
Imports System.Text
Imports Dundas.Gauges.WinControl
Imports Brinolin.OLAP.Data2

''' <summary>
''' Has only shared members and keeps no state of its own. Everything it reads and writes lives on
''' Main._frmMain and its _frmProject form, so every call assumes both forms are already built and
''' populated.
''' </summary>
Public Class Project

    ''' <summary>
    ''' Builds the project XML in memory without writing a file. The information panel is hidden for
    ''' the duration, and its earlier visibility is put back in the Finally block even when SaveImpl
    ''' throws.
    ''' </summary>
    Public Shared Function Save() As XmlDocument
        Dim bState As Boolean
        Try
            ' The current visibility is captured before hiding, so the Finally block restores what
            ' the user had rather than forcing the panel on.
            bState = Main._frmMain.InformationPanel.Visible
            Main._frmMain.InformationPanel.Visible = False
            Dim xmlDoc As XmlDocument = SaveImpl()
            Return xmlDoc
        Catch exp As Exception
            ' Rewrapping keeps the original message and carries the original exception as
            ' InnerException. The same pattern is used throughout the class, so callers always see
            ' a plain Exception at this level.
            Throw New Exception(exp.Message, exp)
        Finally
            Main._frmMain.InformationPanel.Visible = bState
        End Try

    End Function
    ''' <summary>
    ''' Replaces the project's presentation image list with the PresentationImage children of
    ''' PresentationImageList. Each child must carry both Sheet and ImagePath attributes. A missing
    ''' list element or attribute ends in a null dereference, which surfaces as the wrapped
    ''' exception.
    ''' </summary>
    Private Shared Function OpenPresentationImages(ByVal nodeProject As XmlNode)
        Try
            ' The list is cleared before reading, so images from a previously open project never
            ' survive a load. If the XML then fails part way, the list holds only the entries read
            ' so far.
            Main._frmMain._frmProject._presentationImage.Clear()

            ' SelectSingleNode returns Nothing when the element is absent. The following
            ' SelectNodes call then throws, so a project file without this element cannot finish
            ' loading here.
            Dim nodePresentationImageList As XmlNode = nodeProject.SelectSingleNode("./PresentationImageList")
            Dim nodList As XmlNodeList = nodePresentationImageList.SelectNodes("./PresentationImage")

            Dim nodePresentationImage As XmlNode
            Dim attr As XmlAttribute
            Dim imagePath, sheet As String

            For Each nodePresentationImage In nodList
                ' GetNamedItem returns Nothing for a missing attribute, and reading InnerText from
                ' it throws. Both attributes are therefore required on every PresentationImage
                ' element.
                attr = nodePresentationImage.Attributes.GetNamedItem("Sheet")
                sheet = attr.InnerText

                attr = nodePresentationImage.Attributes.GetNamedItem("ImagePath")
                imagePath = attr.InnerText

                ' Entries are added in document order, which is the same order
                ' SavePresentationImages wrote them in, so the list order round-trips.
                Main._frmMain._frmProject._presentationImage.Add(New PresentationImage(sheet, imagePath))
            Next
        Catch exp As Exception
            Throw New Exception(exp.Message, exp)
        End Try
    End Function
    ''' <summary>
    ''' Writes the mirror image of OpenPresentationImages. A PresentationImageList element is always
    ''' appended, even when the list is empty, because Open expects that element to exist.
    ''' </summary>
    Private Shared Function SavePresentationImages(ByVal nodeProject As XmlNode)
        Try
            ' The list element is appended before it is filled. XmlNode allows adding children
            ' afterwards, so the order only matters for where the list sits among the Project
            ' children.
            Dim nodePresentationImageList As XmlNode = nodeProject.OwnerDocument.CreateElement("PresentationImageList")
            nodeProject.AppendChild(nodePresentationImageList)

            Dim nodePresentationImage As XmlNode
            Dim pi As PresentationImage
            Dim attr As XmlAttribute

            For Each pi In Main._frmMain._frmProject._presentationImage
                nodePresentationImage = nodePresentationImageList.OwnerDocument.CreateElement("PresentationImage")
                nodePresentationImageList.AppendChild(nodePresentationImage)

                ' Attributes are created from the project node's owner document. That is the same
                ' document as the list element's, so appending them is valid.
                attr = nodeProject.OwnerDocument.CreateAttribute("Sheet")
                attr.InnerText = pi.Sheet
                nodePresentationImage.Attributes.Append(attr)

                attr = nodeProject.OwnerDocument.CreateAttribute("ImagePath")
                attr.InnerText = pi.imagePath
                nodePresentationImage.Attributes.Append(attr)
            Next
        Catch exp As Exception
            Throw New Exception(exp.Message, exp)
        End Try
    End Function
    ''' <summary>
    ''' Produces the full project document. Project-level settings are attached first, then the
    ''' floating-panel geometry, then one element per tab page containing one element per report.
    ''' The progress bar advances once per report. Its Finally block hides and resets the progress
    ''' UI whether or not serialization succeeds.
    ''' </summary>
    Private Shared Function SaveImpl() As XmlDocument
        Try
            ' The progress maximum is the number of reports in the container, and PerformStep runs
            ' once per report written in the nested loop. With 3 reports the bar reaches 3 of 3
            ' when saving completes.
            Dim i As Integer = Main._frmMain._frmProject.reportContainer.GetReports.Count
            Main._frmMain.prgBar.Maximum = i
            Main._frmMain.lblSaving.Visible = Main._frmMain.StatusBar
            Main._frmMain.lblSaving.Text = "Saving Project..."
            Main._frmMain.prgBar.Visible = Main._frmMain.StatusBar
            ' Lets the status label and progress bar paint before the long, synchronous
            ' serialization begins on the UI thread.
            Application.DoEvents()

            Dim xmlDoc As New XmlDocument
            Dim attr As XmlAttribute

            ' The document root is XML with a single Project child. Open locates the project with
            ' the path XML/Project, so these two names must not change independently.
            Dim nodeXML As XmlNode = xmlDoc.CreateElement("XML")
            xmlDoc.AppendChild(nodeXML)

            '   Project
            Dim nodeProject As XmlNode = xmlDoc.CreateElement("Project")
            nodeXML.AppendChild(nodeProject)

            ' Office export definitions and project-wide chart summary styles become the first
            ' child elements of Project. OpenOfficeExport and OpenChartSumStyles later look them
            ' up by element name.
            SaveOfficeExport(nodeProject, Main._frmMain._frmProject._officeExportFactory)
            SaveChartSumStyles(nodeProject, Main._frmMain._frmProject)
            ' Layout Type
            attr = xmlDoc.CreateAttribute("LayoutType")
            ' LayoutType is stored as the enum member name. Open feeds it to Enum.Parse, so
            ' renaming a LayoutMode member breaks loading of older files.
            attr.InnerText = Main._frmMain._frmProject.reportContainer.LayoutType.ToString
            nodeProject.Attributes.Append(attr)

            SavePresentationImages(nodeProject)

            ' LayoutManager
            attr = xmlDoc.CreateAttribute("LayoutManager")
            ' These visibility flags are written as Boolean.ToString, "True" or "False", because
            ' Open reads each one back with Boolean.Parse.
            attr.InnerText = Main._frmMain.LayoutManager.ToString
            nodeProject.Attributes.Append(attr)

            ' DatabaseExplorer
            attr = xmlDoc.CreateAttribute("DatabaseExplorer")
            attr.InnerText = Main._frmMain.DatabaseExplorer.ToString
            nodeProject.Attributes.Append(attr)

            ' Explorer
            attr = xmlDoc.CreateAttribute("Browser")
            attr.InnerText = Main._frmMain.Explorer.ToString
            nodeProject.Attributes.Append(attr)

            ' Tools
            attr = xmlDoc.CreateAttribute("Tools")
            attr.InnerText = Main._frmMain.Tools.ToString
            nodeProject.Attributes.Append(attr)

            ' DimensionManager
            attr = xmlDoc.CreateAttribute("DimensionManager")
            attr.InnerText = Main._frmMain.DimensionManager.ToString
            nodeProject.Attributes.Append(attr)

            '   IntelliChart
            Dim nodeIntelliChart As XmlNode = xmlDoc.CreateElement("IntelliChart")
            nodeProject.AppendChild(nodeIntelliChart)

            ' Visible
            attr = xmlDoc.CreateAttribute("Visible")
            attr.InnerText = Main._frmMain.IntelliChart.ToString
            nodeIntelliChart.Attributes.Append(attr)

            ' Height
            attr = xmlDoc.CreateAttribute("Height")
            ' Integer and Boolean values are assigned to InnerText through implicit string
            ' conversion. Open parses them back with Integer.Parse and Boolean.Parse.
            attr.InnerText = Main._frmMain._frmProject.pnlIntelliChart.Height
            nodeIntelliChart.Attributes.Append(attr)

            ' Locked
            attr = xmlDoc.CreateAttribute("Locked")
            ' This lock flag is restored onto the project form by Open, independently of whether
            ' the IntelliChart is visible.
            attr.InnerText = Main._frmMain._frmProject._bLockIntelliChart
            nodeIntelliChart.Attributes.Append(attr)

            ' IntelliChart OlapChart
            Try
                Dim ms As New MemoryStream
                Dim xmlDoc2 As New XmlDocument
                Dim chart As OLAPChart = Main._frmMain._frmProject._intelliChart
                chart.Serializer.Save(ms)
                Dim s As String = System.Text.Encoding.UTF8.GetString(ms.ToArray)
                xmlDoc2.LoadXml(s)
                Dim nodeChart As XmlNode = xmlDoc2.SelectSingleNode("OLAPChart")
                ' ImportNode with deep copy is required because a node owned by another
                ' XmlDocument cannot be appended directly. Passing True copies the whole chart
                ' subtree.
                nodeIntelliChart.AppendChild(xmlDoc.ImportNode(nodeChart, True))
            Catch exp As Exception
            End Try
            Dim node As XmlNode
            ' LayoutManager Released
            node = xmlDoc.CreateElement("LayoutManagerReleased")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmLayoutManager.GetReleased.ToString

            ' LayoutManager Released Top
            node = xmlDoc.CreateElement("LayoutManagerReleasedTop")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmLayoutManager.Top.ToString

            ' LayoutManager Released Left
            node = xmlDoc.CreateElement("LayoutManagerReleasedLeft")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmLayoutManager.Left.ToString

            ' LayoutManager Released Width
            node = xmlDoc.CreateElement("LayoutManagerReleasedWidth")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmLayoutManager.WidthRelease

            ' LayoutManager Released Height
            node = xmlDoc.CreateElement("LayoutManagerReleasedHeight")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmLayoutManager.HeightRelease

            ' IntelliChart Released
            node = xmlDoc.CreateElement("IntelliChartReleased")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmIntelliChart.GetReleased.ToString

            ' IntelliChart Released Top
            node = xmlDoc.CreateElement("IntelliChartReleasedTop")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmIntelliChart.Top.ToString

            ' IntelliChart Released Left
            node = xmlDoc.CreateElement("IntelliChartReleasedLeft")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmIntelliChart.Left.ToString

            ' IntelliChart Released Width
            node = xmlDoc.CreateElement("IntelliChartReleasedWidth")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmIntelliChart.WidthRelease

            ' IntelliChart Released Height
            node = xmlDoc.CreateElement("IntelliChartReleasedHeight")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmIntelliChart.HeightRelease

            ' DatabaseExplorer Released
            node = xmlDoc.CreateElement("DatabaseExplorerReleased")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmDatabaseExplorer.GetReleased.ToString

            ' DatabaseExplorer Released Top
            node = xmlDoc.CreateElement("DatabaseExplorerReleasedTop")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmDatabaseExplorer.Top.ToString

            ' DatabaseExplorer Released Left
            node = xmlDoc.CreateElement("DatabaseExplorerReleasedLeft")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmDatabaseExplorer.Left.ToString

            ' DatabaseExplorer Released Width
            node = xmlDoc.CreateElement("DatabaseExplorerReleasedWidth")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmDatabaseExplorer.WidthRelease

            ' DatabaseExplorer Released Height
            node = xmlDoc.CreateElement("DatabaseExplorerReleasedHeight")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmDatabaseExplorer.HeightRelease

            ' SearchPanel Released
            node = xmlDoc.CreateElement("SearchPanelReleased")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmSearchPanel.GetReleased.ToString

            ' SearchPanel Released Top
            node = xmlDoc.CreateElement("SearchPanelReleasedTop")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmSearchPanel.Top.ToString

            ' SearchPanel Released Left
            node = xmlDoc.CreateElement("SearchPanelReleasedLeft")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmSearchPanel.Left.ToString


            ' DimensionManager Released
            node = xmlDoc.CreateElement("DimensionManagerReleased")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmDimensionManager.GetReleased.ToString

            ' DimensionManager Released Top
            node = xmlDoc.CreateElement("DimensionManagerReleasedTop")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmDimensionManager.Top.ToString

            ' DimensionManager Released Left
            node = xmlDoc.CreateElement("DimensionManagerReleasedLeft")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmDimensionManager.Left.ToString

            ' DimensionManager Released Width
            node = xmlDoc.CreateElement("DimensionManagerReleasedWidth")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmDimensionManager.WidthRelease

            ' DimensionManager Released Height
            node = xmlDoc.CreateElement("DimensionManagerReleasedHeight")
            nodeProject.AppendChild(node)
            node.InnerText = Main._frmMain._frmProject.usrfrmDimensionManager.HeightRelease

            Dim page As GUI.OLAPControls.Tabpage
            Dim tType As Type
            Dim nodeType As XmlNode

            Dim reports As ArrayList
            Dim rpt As Report
            Dim nodeReport As XmlNode

            ' Tab pages are written in tab order and reports are grouped under their page through
            ' the relations object. On load the first page reuses the existing first tab and later
            ' pages are appended, so this order becomes the new tab order.
            For Each page In Main._frmMain._frmProject.tabSheets.Tabpages
                tType = page.GetType
                ' The element name comes from the runtime type name of the page. Open only reads
                ' elements named Tabpage, so an instance of a differently named subclass would be
                ' saved but not reloaded.
                nodeType = xmlDoc.CreateElement(tType.Name)
                nodeProject.AppendChild(nodeType)
                GetProperties(xmlDoc, nodeType, page, tType)

                ' The relations object maps each page to its reports. A report not related to any
                ' page is therefore never written.
                reports = Main._frmMain._frmProject._relations.GetReports(page)


                For Each rpt In reports
                    nodeReport = xmlDoc.CreateElement(rpt.GetType.Name)
                    nodeType.AppendChild(nodeReport)
                    ' The report element is likewise named after its runtime type. Open reads
                    ' ./Report children, and counts //Report nodes for progress, so only reports
                    ' whose type is named Report round-trip.
                    GetProperties(xmlDoc, nodeReport, rpt, rpt.GetType)

                    ' OLAPFilterSlider Min
                    node = xmlDoc.CreateElement("FilterLowerValue")
                    ' These filter-slider values come from the single shared slider on the project
                    ' form, not from the report. Every report in the file therefore receives the
                    ' slider's current values, its lock flags and its colours at the moment of
                    ' saving.
                    node.InnerText = Main._frmMain._frmProject.olapFilterSlider.clSlider.GetMinValue
                    nodeReport.AppendChild(node)


                    ' OLAPFilterSlider Max 
                    node = xmlDoc.CreateElement("FilterUpperValue")
                    node.InnerText = Main._frmMain._frmProject.olapFilterSlider.clSlider.GetMaxValue
                    nodeReport.AppendChild(node)

                    ' filterLowerValue locked
                    node = xmlDoc.CreateElement("FilterLowerValueLocked")
                    node.InnerText = Main._frmMain._frmProject.olapFilterSlider.clSlider.LockedMin
                    nodeReport.AppendChild(node)

                    ' filterUpperValue locked
                    node = xmlDoc.CreateElement("FilterUpperValueLocked")
                    node.InnerText = Main._frmMain._frmProject.olapFilterSlider.clSlider.LockedMax
                    nodeReport.AppendChild(node)

                    ' FilterLowerColorGreen
                    node = xmlDoc.CreateElement("FilterLowerColorGreen")
                    ' Colour channels are stored as separate byte elements in G, B, R order. Open
                    ' reads them by name, so element order is irrelevant, but all six elements
                    ' must be present for each report.
                    node.InnerText = Main._frmMain._frmProject.olapFilterSlider.clSlider.MinColor.G
                    nodeReport.AppendChild(node)

                    ' FilterLowerColorBlue
                    node = xmlDoc.CreateElement("FilterLowerColorBlue")
                    node.InnerText = Main._frmMain._frmProject.olapFilterSlider.clSlider.MinColor.B
                    nodeReport.AppendChild(node)

                    ' FilterLowerColorRed
                    node = xmlDoc.CreateElement("FilterLowerColorRed")
                    node.InnerText = Main._frmMain._frmProject.olapFilterSlider.clSlider.MinColor.R
                    nodeReport.AppendChild(node)

                    ' FilterUpperColorGreen
                    node = xmlDoc.CreateElement("FilterUpperColorGreen")
                    node.InnerText = Main._frmMain._frmProject.olapFilterSlider.clSlider.MaxColor.G
                    nodeReport.AppendChild(node)

                    ' FilterUpperColorBlue
                    node = xmlDoc.CreateElement("FilterUpperColorBlue")
                    node.InnerText = Main._frmMain._frmProject.olapFilterSlider.clSlider.MaxColor.B
                    nodeReport.AppendChild(node)

                    ' FilterUpperColorRed
                    node = xmlDoc.CreateElement("FilterUpperColorRed")
                    node.InnerText = Main._frmMain._frmProject.olapFilterSlider.clSlider.MaxColor.R
                    nodeReport.AppendChild(node)

                    ' Linked reports are recorded by report name only. Open resolves those names
                    ' back to report objects after every report has been created.
                    SaveLinkedReports(nodeReport, rpt.OlapDataContainer.Content.LinkedReports)

                    ' DimensionContainer 
                    Dim nodeDimension, nodeDimensions As XmlNode
                    Dim dimMgr As DimensionManager
                    Dim dim1 As DimensionMemberContainer

                    ' The Dimensions height comes from the single dimension panel, so every report
                    ' stores the same value. Open keeps the last one it reads and applies it after
                    ' all reports are loaded.
                    nodeDimensions = xmlDoc.CreateElement("Dimensions")
                    nodeReport.AppendChild(nodeDimensions)
                    attr = xmlDoc.CreateAttribute("Height")
                    attr.InnerText = Main._frmMain._frmProject.pnlDimensions.Height.ToString
                    nodeDimensions.Attributes.Append(attr)
                    ' The content object's SaveAttribute properties are written onto the report
                    ' element itself, alongside the report's own properties. For a spreadsheet,
                    ' Open reads them back from the same element with SetProperties.
                    GetProperties(xmlDoc, nodeReport, rpt.OlapDataContainer.Content, rpt.OlapDataContainer.Content.GetType)

                    ' Each report has its own dimension manager. Its dimension list, explorer
                    ' order, visibility and named sets are written here, and its IntelliSelect
                    ' settings are written further down.
                    dimMgr = Main._frmMain._frmProject.GetDimensionManager(rpt)


                    ' One Dimension element is written per dimension and hierarchy pair. On load
                    ' the pair is the key used to find or add the dimension in the shared manager.
                    For Each dim1 In dimMgr.GetDimensions()
                        nodeDimension = xmlDoc.CreateElement("Dimension")
                        nodeDimensions.AppendChild(nodeDimension)

                        attr = xmlDoc.CreateAttribute("Dimension")
                        attr.InnerText = dim1.Dimension
                        nodeDimension.Attributes.Append(attr)

                        attr = xmlDoc.CreateAttribute("Hierarchy")
                        attr.InnerText = dim1.Hierarchy
                        nodeDimension.Attributes.Append(attr)

                        attr = xmlDoc.CreateAttribute("Maximized")
                        attr.InnerText = dim1.Maximized.ToString
                        nodeDimension.Attributes.Append(attr)

                        attr = xmlDoc.CreateAttribute("Index")
                        ' Index is the dimension's position in the explorer. Open passes it to
                        ' MoveDimension to rebuild the same order, ignoring any move that throws.
                        attr.InnerText = dimMgr.GetExplorerIndex(dim1.Dimension, dim1.Hierarchy).ToString
                        nodeDimension.Attributes.Append(attr)

                        attr = xmlDoc.CreateAttribute("Visible")
                        attr.InnerText = dim1.Visible.ToString
                        nodeDimension.Attributes.Append(attr)

                        Dim nodeNamedSetList, nodeNamedSet As XmlNode

                        nodeNamedSetList = xmlDoc.CreateElement("NamedSetList")
                        nodeDimension.AppendChild(nodeNamedSetList)
                        Dim ns As GUI.OLAPControls.NamedSet
                        ' Named sets are written through GetProperties. Open reads back only the
                        ' IsExpanded, MDX, Name, Location and IsError child elements by name, so
                        ' those properties must be saved as Node-type elements with exactly these
                        ' names.
                        For Each ns In CType(dim1.NamedSetList, ArrayList)
                            nodeNamedSet = xmlDoc.CreateElement("NamedSet")
                            GetProperties(xmlDoc, nodeNamedSet, ns, ns.GetType)
                            nodeNamedSetList.AppendChild(nodeNamedSet)
                        Next
                    Next

                    Dim tmpNode As XmlNode
                    Dim ms As MemoryStream
                    Dim xmlDoc2 As XmlDocument
                    ' Only one content-specific block runs per report, chosen by content type.
                    ' Chart and perspective chart embed their serializer XML. Spreadsheet writes
                    ' user-set column widths. Gauge embeds its core XML plus its gauge type. Other
                    ' content types add nothing here.
                    If rpt.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.CHART Then
                        ms = New MemoryStream
                        xmlDoc2 = New XmlDocument
                        Dim chart As OLAPChart = rpt.OlapDataContainer.Content
                        ' Chart Background 
                        tmpNode = xmlDoc.CreateElement("ChartImage")
                        nodeReport.AppendChild(tmpNode)
                        ' The background image path is stored in its own ChartImage element. This
                        ' lets Open check that the file still exists before assigning it.
                        tmpNode.InnerText = chart.BackImage
                        ' The path is cleared before the chart serializer runs, so the embedded
                        ' chart XML carries no background image. It is put back from the
                        ' ChartImage node once serialization finishes.
                        chart.BackImage = String.Empty

                        chart = rpt.OlapDataContainer.Content
                        chart.Serializer.Save(ms)
                        Dim s As String = System.Text.Encoding.UTF8.GetString(ms.ToArray)
                        xmlDoc2.LoadXml(s)
                        Dim nodeChart As XmlNode = xmlDoc2.SelectSingleNode("OLAPChart")
                        nodeReport.AppendChild(xmlDoc.ImportNode(nodeChart, True))
                        SaveChartSumStyles(nodeReport, chart)

                        ' Restores the live chart's background from the text just saved, so saving
                        ' leaves the on-screen chart unchanged. If serialization throws first,
                        ' this line is skipped and the chart keeps an empty path.
                        chart.BackImage = tmpNode.InnerText
                    ElseIf rpt.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.PERSPECTIVECHART Then
                        ' The perspective chart follows the same memory-stream, UTF-8 and
                        ' ImportNode path as the standard chart. Its embedded root element is
                        ' PerspectiveChart.
                        ms = New MemoryStream
                        xmlDoc2 = New XmlDocument
                        Dim perspective As PerspectiveChart = rpt.OlapDataContainer.Content
                        perspective.Serializer.Save(ms)
                        Dim s As String = System.Text.Encoding.UTF8.GetString(ms.ToArray)
                        xmlDoc2.LoadXml(s)

                        Dim nodeChart As XmlNode = xmlDoc2.SelectSingleNode("PerspectiveChart")
                        nodeReport.AppendChild(xmlDoc.ImportNode(nodeChart, True))

                        ' CorrelationLineAdded
                        Dim correlAdded As XmlNode
                        ' The correlation-line flag is not part of the serializer output, so it is
                        ' written separately. Open applies it only after the report has fetched
                        ' its data.
                        correlAdded = xmlDoc.CreateElement("CorrelationLineAdded")
                        correlAdded.InnerText = perspective.CorrelationAdded.ToString
                        nodeReport.AppendChild(correlAdded)
                    ElseIf rpt.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.Spreadsheet Then
                        ' Grid ColWidthList
                        Dim widthList As ArrayList
                        Dim cwItem As ColWidth
                        Dim nodeColWidthList, nodeColWidth As XmlNode
                        nodeColWidthList = xmlDoc.CreateElement("ColWidthList")
                        nodeReport.AppendChild(nodeColWidthList)

                        ' The grid's column widths are filtered so that only entries with UserSet
                        ' true are written. Columns sized automatically are recomputed on load
                        ' rather than stored.
                        widthList = CType(CType(rpt.OlapDataContainer.Content, OLAPGrid).ColWidthList, ArrayList)
                        For Each cwItem In widthList
                            ' UserSet is always True for written items, but it is still stored
                            ' because Open passes it into the ColWidth constructor.
                            If cwItem.UserSet = True Then
                                nodeColWidth = xmlDoc.CreateElement("ColWidthItem")
                                nodeColWidthList.AppendChild(nodeColWidth)

                                attr = xmlDoc.CreateAttribute("ColIndex")
                                attr.InnerText = cwItem.Col.ToString
                                nodeColWidth.Attributes.Append(attr)

                                attr = xmlDoc.CreateAttribute("ColWidth")
                                attr.InnerText = cwItem.Width.ToString
                                nodeColWidth.Attributes.Append(attr)

                                attr = xmlDoc.CreateAttribute("UserSet")
                                attr.InnerText = cwItem.UserSet.ToString
                                nodeColWidth.Attributes.Append(attr)
                            End If
                        Next
                    ElseIf rpt.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.GAUGE Then
                        ' The gauge serializer output is embedded by its GaugeCore root element.
                        ' Open reads that exact name.
                        ms = New MemoryStream
                        xmlDoc2 = New XmlDocument
                        Dim gauge As OLAPGauge = rpt.OlapDataContainer.Content
                        gauge.Serializer.Save(ms)
                        Dim s As String = System.Text.Encoding.UTF8.GetString(ms.ToArray)
                        xmlDoc2.LoadXml(s)

                        Dim nodeGauge As XmlNode = xmlDoc2.SelectSingleNode("GaugeCore")
                        nodeReport.AppendChild(xmlDoc.ImportNode(nodeGauge, True))

                        ' GaugeType holds the enum name of the gauge control. Open parses it and
                        ' assigns GaugeControl before loading the core XML.
                        Dim nodeGaugeType As XmlNode = xmlDoc.CreateElement("GaugeType")
                        nodeGaugeType.InnerText = gauge.GaugeControl.ToString
                        nodeReport.AppendChild(nodeGaugeType)
                    End If

                    ' The report's OLAPData is serialized with XmlSerializer, decoded as UTF-8 and
                    ' embedded by its OLAPData root. Open deserializes it with a serializer built
                    ' for the same type, so the two must agree on OLAPData's public shape.
                    Dim reportData As OLAPData = rpt.OlapDataContainer.Content.olapdata
                    Dim xml As New XmlSerializer(GetType(OLAPData))
                    ms = New MemoryStream
                    xml.Serialize(ms, reportData)
                    Dim sXml As String = System.Text.Encoding.UTF8.GetString(ms.ToArray)
                    Dim xmlData As New XmlDocument
                    xmlData.LoadXml(sXml)
                    tmpNode = xmlData.SelectSingleNode("OLAPData")
                    nodeReport.AppendChild(xmlDoc.ImportNode(tmpNode, True))

                    'MarkMembersWithData
                    Dim bData As Boolean = dimMgr.MarkMembersWithData
                    ' These four IntelliSelect settings come from the report's own dimension
                    ' manager. Open applies them to the shared dimension manager after each
                    ' report, so the last successfully loaded report's values are the ones left in
                    ' effect.
                    Dim bKeep As Boolean = dimMgr.KeepMembersWithData
                    Dim memberColor As System.Drawing.Color = dimMgr.ColorMemberWithData
                    Dim measure As String = dimMgr.IntelliSelectMeasure

                    ' IntelliSelectMarkMembers
                    tmpNode = xmlDoc.CreateElement("IntelliSelectMarkMembers")
                    tmpNode.InnerText = bData
                    nodeReport.AppendChild(tmpNode)

                    ' IntelliSelectKeepMembers
                    tmpNode = xmlDoc.CreateElement("IntelliSelectKeepMembers")
                    tmpNode.InnerText = bKeep
                    nodeReport.AppendChild(tmpNode)

                    ' IntelliSelectColorMembers
                    tmpNode = xmlDoc.CreateElement("IntelliSelectColorMembers")
                    ' The colour is stored by Color.Name, and Open rebuilds it with
                    ' Color.FromName.
                    tmpNode.InnerText = memberColor.Name
                    nodeReport.AppendChild(tmpNode)

                    ' IntelliSelectMeasureFilter
                    tmpNode = xmlDoc.CreateElement("IntelliSelectMeasureFilter")
                    tmpNode.InnerText = measure
                    nodeReport.AppendChild(tmpNode)

                    ' Advances the bar once per report written, matching the maximum set from the
                    ' report count at the start.
                    Main._frmMain.prgBar.PerformStep()
                Next
            Next

            Return xmlDoc
        Catch exp As Exception
            Throw New Exception(exp.Message, exp)
        Finally
            ' The progress UI is reset in Finally, so a failed save does not leave the bar or the
            ' saving label visible.
            Main._frmMain.prgBar.Value = 0
            Main._frmMain.lblSaving.Visible = False
            Main._frmMain.prgBar.Visible = False
        End Try
    End Function
    ''' <summary>
    ''' Writes a LinkedReports element, even when the list is empty, because OpenLinkedReports
    ''' expects to find it. It then adds one LinkedReport child per linked report, holding only the
    ''' report's name.
    ''' </summary>
    Private Shared Sub SaveLinkedReports(ByVal parentNode As XmlNode, ByVal linkedReports As ArrayList)
        Try
            Dim xmlDoc As XmlDocument = parentNode.OwnerDocument
            Dim lrList As XmlNode = xmlDoc.CreateElement("LinkedReports")
            parentNode.AppendChild(lrList)
            Dim rpt As Report
            Dim lr As XmlNode
            Dim attr As XmlAttribute
            ' Every entry in linkedReports is treated as a Report. An entry of another type makes
            ' the loop's cast throw, and that surfaces as the wrapped exception.
            For Each rpt In linkedReports
                lr = xmlDoc.CreateElement("LinkedReport")
                lrList.AppendChild(lr)

                attr = xmlDoc.CreateAttribute("Report")
                attr.InnerText = rpt.ReportName
                lr.Attributes.Append(attr)
            Next
        Catch exp As Exception
            Throw New Exception(exp.Message, exp)
        End Try
    End Sub
    ''' <summary>
    ''' Resolves saved link names into report objects and appends them to the given report's
    ''' LinkedReports list. Open calls it only after every report is created, so links to reports on
    ''' later tabs can be found.
    ''' </summary>
    Private Shared Sub OpenLinkedReports(ByVal parentNode As XmlNode, ByVal rpt As Report)
        Try
            Dim xmlDoc As XmlDocument = parentNode.OwnerDocument

            ' The LinkedReports element is required. Without it, SelectNodes on Nothing throws.
            Dim lrList As XmlNode = parentNode.SelectSingleNode("LinkedReports")
            Dim lrs As XmlNodeList = lrList.SelectNodes("./LinkedReport")

            Dim node As XmlNode
            Dim attr As XmlAttribute
            Dim rptLink As Report
            For Each node In lrs
                attr = node.Attributes.GetNamedItem("Report")
                ' Links are matched by report name through FindReport. A name with no matching
                ' report, such as a report skipped because its cube no longer exists, is silently
                ' dropped.
                rptLink = Main._frmMain._frmProject.reportContainer.FindReport(attr.InnerText)
                If Not rptLink Is Nothing Then
                    rpt.OlapDataContainer.Content.LinkedReports.Add(rptLink)
                End If
            Next
        Catch exp As Exception
            Throw New Exception(exp.Message, exp)
        End Try
    End Sub
    ''' <summary>
    ''' Writes every office export list, with its own properties and its child exports. Excel lists
    ''' get ExcelExport children and PowerPoint lists get PowerpointExport children. Any other
    ''' OfficeApp value produces a list element with no children.
    ''' </summary>
    Private Shared Sub SaveOfficeExport(ByVal parentNode As XmlNode, ByVal officeFactory As OfficeExportFactory)
        Try
            Dim xmlDoc As XmlDocument = parentNode.OwnerDocument

            Dim nodeOfficeFactory As XmlNode = xmlDoc.CreateElement("OfficeFactory")
            parentNode.AppendChild(nodeOfficeFactory)

            Dim exportList As OfficeExportList
            Dim nodeExportList As XmlNode

            ' Properties are written through the declared types OfficeExportList, ExcelExport and
            ' PowerpointExport. Only properties visible on those types, and marked with
            ' SaveAttribute, are stored.
            For Each exportList In officeFactory
                nodeExportList = xmlDoc.CreateElement("OfficeExportList")
                nodeOfficeFactory.AppendChild(nodeExportList)
                GetProperties(xmlDoc, nodeExportList, exportList, GetType(OfficeExportList))
                ' EXCEL
                If exportList.OfficeApp = OfficeExportHelper.OfficeApp.EXCEL Then
                    ' The same OfficeApp test decides on load which child element name to look
                    ' for, so the child names here and in OpenOfficeExport must match.
                    Dim excelItem As ExcelExport
                    Dim excelNode As XmlNode
                    For Each excelItem In exportList
                        excelNode = xmlDoc.CreateElement("ExcelExport")
                        nodeExportList.AppendChild(excelNode)
                        GetProperties(xmlDoc, excelNode, excelItem, GetType(ExcelExport))
                    Next
                ElseIf exportList.OfficeApp = OfficeExportHelper.OfficeApp.POWERPOINT Then
                    Dim pptExport As PowerpointExport
                    Dim pptNode As XmlNode
                    For Each pptExport In exportList
                        pptNode = xmlDoc.CreateElement("PowerpointExport")
                        nodeExportList.AppendChild(pptNode)
                        GetProperties(xmlDoc, pptNode, pptExport, GetType(PowerpointExport))
                    Next
                End If
            Next
        Catch exp As Exception
            Throw New Exception(exp.Message, exp)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the project's office export factory with a new one rebuilt from the file. Any
    ''' failure leaves the new factory only partly filled.
    ''' </summary>
    Private Shared Sub OpenOfficeExport(ByVal parentNode As XmlNode)
        Try
            Dim xmlDoc As XmlDocument = parentNode.OwnerDocument
            ' The new factory is assigned before parsing starts, so the previous definitions are
            ' dropped even if the file turns out to be unreadable.
            Main._frmMain._frmProject._officeExportFactory = New OfficeExportFactory
            ' The lookup uses an absolute path from the owner document, so it finds
            ' XML/Project/OfficeFactory regardless of which node was passed in. A missing element
            ' is reported as a FieldAccessException, which the Catch block rewraps.
            Dim nodeOfficeFactory As XmlNode = xmlDoc.SelectSingleNode("XML/Project/OfficeFactory")
            If nodeOfficeFactory Is Nothing Then Throw New FieldAccessException("Field nodeOfficeFactory cannot be null")

            Dim nodList As XmlNodeList = nodeOfficeFactory.SelectNodes("./OfficeExportList")

            Dim exportList As OfficeExportList
            Dim excelItem As ExcelExport
            Dim pptExport As PowerpointExport
            Dim nodeExport, excelNode, pptNode As XmlNode
            Dim sValue As String
            For Each nodeExport In nodList
                exportList = New OfficeExportList
                Main._frmMain._frmProject._officeExportFactory.Add(exportList)
                ' NamedExport and OfficeApp are read explicitly and are required. OfficeApp must
                ' be set before SetProperties because it decides below which child elements are
                ' read.
                sValue = nodeExport.Attributes.GetNamedItem("NamedExport").InnerText
                exportList.NamedExport = sValue
                sValue = nodeExport.Attributes.GetNamedItem("OfficeApp").InnerText
                ' Enum.Parse is case-sensitive by default, so the stored text must match an
                ' OfficeApp member name exactly, for example EXCEL, as written by ToString on
                ' save.
                exportList.OfficeApp = CType(System.Enum.Parse(GetType(OfficeExportHelper.OfficeApp), sValue), OfficeExportHelper.OfficeApp)
                SetProperties(xmlDoc, nodeExport, exportList, GetType(OfficeExportList))

                If exportList.OfficeApp = OfficeExportHelper.OfficeApp.EXCEL Then
                    ' Reassigning nodList inside the loop does not disturb the outer For Each.
                    ' That loop keeps enumerating the list it obtained when it started.
                    nodList = nodeExport.SelectNodes("./ExcelExport")
                    For Each excelNode In nodList
                        excelItem = New ExcelExport
                        exportList.Add(excelItem)
                        SetProperties(xmlDoc, excelNode, excelItem, GetType(ExcelExport))
                    Next
                ElseIf exportList.OfficeApp = OfficeExportHelper.OfficeApp.POWERPOINT Then
                    ' This path has no ./ prefix, but SelectNodes resolves a relative name against
                    ' the context node anyway, so it also selects direct PowerpointExport
                    ' children.
                    nodList = nodeExport.SelectNodes("PowerpointExport")
                    For Each pptNode In nodList
                        pptExport = New PowerpointExport
                        exportList.Add(pptExport)
                        SetProperties(xmlDoc, pptNode, pptExport, GetType(PowerpointExport))
                    Next
                End If
            Next
        Catch exp As Exception
            Throw New Exception(exp.Message, exp)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the chart summary styles of any object that exposes GetChartSumStyleList. The call is
    ''' late-bound, so both the project form and individual OLAPChart instances are accepted. A
    ''' ChartSumStyleList element is always written.
    ''' </summary>
    Private Shared Sub SaveChartSumStyles(ByVal parentNode As XmlNode, ByVal obj As Object)
        Try
            Dim xmlDoc As XmlDocument = parentNode.OwnerDocument
            Dim node, nodeStyleList As XmlNode

            nodeStyleList = xmlDoc.CreateElement("ChartSumStyleList")
            parentNode.AppendChild(nodeStyleList)
            Dim style As ChartSumStyle
            ' Late binding means an object without GetChartSumStyleList fails only at run time,
            ' and that failure surfaces as the wrapped exception.
            For Each style In obj.GetChartSumStyleList
                node = xmlDoc.CreateElement("ChartSumStyle")
                nodeStyleList.AppendChild(node)
                GetProperties(xmlDoc, node, style, GetType(ChartSumStyle))
            Next
        Catch exp As Exception
            Throw New Exception(exp.Message, exp)
        End Try
    End Sub
    ''' <summary>
    ''' Gives the object a fresh ChartSumStyleList and fills it from the ChartSumStyle children of
    ''' the given node. Styles previously held by the object are replaced.
    ''' </summary>
    Private Shared Sub OpenChartSumStyles(ByVal parentnode As XmlNode, ByVal obj As Object)
        Try
            Dim xmlDoc As XmlDocument = parentnode.OwnerDocument
            Dim list As New ChartSumStyleList
            Dim nodeStyleList, node As XmlNode
            Dim style As ChartSumStyle
            nodeStyleList = parentnode.SelectSingleNode("ChartSumStyleList")
            ' The new, still empty list is handed to the object before it is filled. Each style is
            ' then created, added and populated in document order.
            obj.SetChartSumStyleList(list)
            For Each node In nodeStyleList.SelectNodes("./ChartSumStyle")
                style = New ChartSumStyle
                list.Add(style)
                SetProperties(xmlDoc, node, style, GetType(ChartSumStyle))
            Next
        Catch exp As Exception
            Throw New Exception(exp.Message, exp)
        End Try
        
    End Sub

#Region " Properties "
    ''' <summary>
    ''' Serializes an OfficeExportFactory with XmlSerializer and appends the node matched by xPath
    ''' under nodeAppendTo, importing it into that node's document. The serializer is built for
    ''' OfficeExportFactory no matter which Type is passed.
    ''' </summary>
    Public Shared Sub AddSerializedObject(ByVal nodeAppendTo As XmlNode, _
                                ByVal obj As OfficeExportFactory, ByVal t As Type, ByVal xPath As String)
        Dim stream As MemoryStream
        Dim xmlDoc As XmlDocument
        Dim s As String
        Dim node As XmlNode

        Try

            ' Constructing an XmlSerializer for a type generates serialization code for it, so the
            ' type must have a public parameterless constructor and serializable public members.
            Dim xml As New XmlSerializer(GetType(OfficeExportFactory))

            stream = New MemoryStream
            xml.Serialize(stream, obj)
            s = System.Text.Encoding.UTF8.GetString(stream.ToArray)

            xmlDoc = New XmlDocument
            xmlDoc.LoadXml(s)

            ' The xPath is evaluated against the serializer's output document. For example,
            ' passing OfficeExportFactory selects its root element when that is the root name the
            ' serializer wrote.
            node = xmlDoc.SelectSingleNode(xPath)
            nodeAppendTo.AppendChild(nodeAppendTo.OwnerDocument.ImportNode(node, True))
        Catch exp As Exception
            Throw New Exception(exp.Message, exp)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the project to a file path. Only after the file is written are the saved flag, file
    ''' path, window caption and dirty flag updated. Any failure is rethrown as an
    ''' ApplicationException, and the project state is left as it was.
    ''' </summary>
    Public Shared Sub Save(ByVal file As String)
        Dim bState As Boolean
        Try
            bState = Main._frmMain.InformationPanel.Visible
            Main._frmMain.InformationPanel.Visible = False
            Application.DoEvents()
            ' SaveImpl returns its own document, so the instance created on this line is replaced
            ' straight away.
            Dim xml As New XmlDocument
            ' Save UI Controls
            xml = SaveImpl()
            ' XmlDocument.Save overwrites an existing file at this path.
            xml.Save(file)
            Main._frmMain._frmProject.HasBeenSaved = True
            Main._frmMain._frmProject.File = file
            Main._frmMain._frmProject.Text = file
            Main._frmMain._frmProject.IsDirty = False
        Catch exp As Exception
            ' Unlike the other members, this one rethrows as ApplicationException. Callers
            ' catching by type must account for the difference.
            Throw New ApplicationException(exp.Message, exp)
        Finally
            Main._frmMain.prgBar.Value = 0
            Main._frmMain.lblSaving.Visible = False
            Main._frmMain.InformationPanel.Visible = bState
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the project from a loaded document. It reads project flags, office exports and
    ''' chart styles, then recreates tab pages and their reports from the saved OLAPData. After that
    ''' it resolves report links and restores selection, toolbars, IntelliChart, layout and floating
    ''' panels. A report whose cube cannot be found is skipped after a message box. A report whose
    ''' server is not connected aborts the whole load.
    ''' </summary>
    Public Shared Function Open(ByVal xmlDoc As XmlDocument) As XmlDocument

        Dim bBrowser, bDatabaseExplorer, bLayoutManager, bTools, bDimensionManager, bSelected As Boolean
        Dim bChartAdded, bUserSet As Boolean
        Dim h, w, wr, hr As Integer
        Dim reportLeft, reportTop As Integer
        Dim cw As ColWidth
        Dim fLower, fUpper, x1, y1 As Double
        Dim dim1 As DimensionMemberContainer
        Dim val1, val2, val3, rptName, stateText As String
        Dim projectLayout As ReportContainer.LayoutMode
        Dim reportContent As OLAPConstants.OLAPContent
        Dim state As Report.ReportState
        Dim gauge As OLAPGauge
        Dim r, g, b, rr, gr, br As Byte
        Dim jLevel, iheight As Integer
        Dim fontsize As Single
        Dim reportWidth As Integer
        Dim SelectedReport As Report
        Dim SelectedTabpage As GUI.OLAPControls.Tabpage
        Dim rc As RelationCollection
        Dim rpt As Report
        Dim nodeReport, nodeChart, nodeOLAPData As XmlNode
        Dim nodeDoc As XmlDocument
        Dim strReader As StringReader
        Dim attr As XmlAttribute

        Try
            ' The progress maximum counts every Report element anywhere in the document. Skipped
            ' reports still step the bar, so it always ends full.
            reportWidth = xmlDoc.SelectNodes("//Report").Count
            Main._frmMain.prgBar.Maximum = reportWidth
            Main._frmMain.prgBar.Visible = Main._frmMain.StatusBar
            Main._frmMain.lblSaving.Text = "Opening Project..."
            Main._frmMain.lblSaving.Visible = Main._frmMain.StatusBar
            Application.DoEvents()
            ' A document without XML/Project, or without its LayoutType attribute, is rejected as
            ' not valid before any project state is touched.
            Dim nodeProject As XmlNode = xmlDoc.SelectSingleNode("XML/Project")
            If nodeProject Is Nothing Then Throw New ArgumentNullException("nodeProject", "The file is not valid.")
            ' Layout Type
            Dim nodeAttr1 As XmlAttribute = CType(nodeProject.Attributes.GetNamedItem("LayoutType"), XmlAttribute)
            If nodeAttr1 Is Nothing Then Throw New ArgumentNullException("nodeProject", "The file is not valid.")

            ' Office exports and project-level chart summary styles are restored before any tab or
            ' report is created.
            OpenOfficeExport(nodeProject)
            OpenChartSumStyles(nodeProject, Main._frmMain._frmProject)

            'Set Layout Type
            val1 = nodeAttr1.InnerText
            ' The layout mode is parsed now but applied only near the end, after all reports
            ' exist, so that SetLayoutType and PositionReports act on the complete set.
            projectLayout = CType(CType(System.Enum.Parse(GetType(ReportContainer.LayoutMode), val1), ReportContainer.LayoutMode), ReportContainer.LayoutMode)

            ' Browser
            bBrowser = Boolean.Parse(nodeProject.Attributes.GetNamedItem("Browser").InnerText)
            ' LayoutManager
            bLayoutManager = Boolean.Parse(nodeProject.Attributes.GetNamedItem("LayoutManager").InnerText)
            ' DatabaseExplorer
            bDatabaseExplorer = Boolean.Parse(nodeProject.Attributes.GetNamedItem("DatabaseExplorer").InnerText)
            ' Tools
            bTools = Boolean.Parse(nodeProject.Attributes.GetNamedItem("Tools").InnerText)
            ' DimensionManager
            bDimensionManager = Boolean.Parse(nodeProject.Attributes.GetNamedItem("DimensionManager").InnerText)
            ' Open Tabs 
            Main._frmMain._frmProject.tabSheets.RemoveTabExt(2)
            ' Tabs are removed at index 2 and then index 1, highest first, so the first removal
            ' does not shift the second index. Index 0 is kept and reused for the first saved
            ' page.
            Main._frmMain._frmProject.tabSheets.RemoveTabExt(1)

            ' The counter distinguishes the first saved page, which reuses and if needed renames
            ' the existing tab at index 0, from later pages, which are added as new tabs.
            Dim tabsPageCounter As Integer = 0
            Dim selTabpage As GUI.OLAPControls.Tabpage
            Dim nodeTabpage As XmlNode
            Dim text As String
            For Each nodeTabpage In xmlDoc.SelectNodes("XML/Project/Tabpage")
                text = CType(nodeTabpage.Attributes.GetNamedItem("Text"), XmlAttribute).InnerText
                bSelected = Boolean.Parse(CType(nodeTabpage.Attributes.GetNamedItem("Selected"), XmlAttribute).InnerText)
                If tabsPageCounter = 0 Then
                    selTabpage = Main._frmMain._frmProject.tabSheets.GetTabpage(tabsPageCounter)
                    Main._frmMain._frmProject.tabSheets.SelectTabpage(selTabpage)
                    If selTabpage.Text <> text Then
                        Main._frmMain._frmProject.tabSheets.RenameTabExt(tabsPageCounter, text)
                    End If
                Else
                    selTabpage = Main._frmMain._frmProject.tabSheets.AddTabExt(text)
                End If

                ' When several pages are flagged as selected, the last one read wins. If none is
                ' flagged, SelectedTabpage stays Nothing.
                If bSelected Then
                    SelectedTabpage = selTabpage
                End If

                Dim container As XmlDocument

                ' Every attribute and child element read below must exist. A missing one throws
                ' and ends the whole open, which the file-based Open handles by starting a new
                ' project.
                For Each nodeReport In nodeTabpage.SelectNodes("./Report")

                    container = New XmlDocument

                    ' Attribute text is converted to Integer, Double and Boolean through implicit
                    ' conversion, so a malformed number or flag throws here.
                    reportLeft = CType(nodeReport.Attributes.GetNamedItem("Left"), XmlAttribute).InnerText
                    reportTop = CType(nodeReport.Attributes.GetNamedItem("Top"), XmlAttribute).InnerText
                    w = CType(nodeReport.Attributes.GetNamedItem("Width"), XmlAttribute).InnerText
                    h = CType(nodeReport.Attributes.GetNamedItem("Height"), XmlAttribute).InnerText
                    hr = CType(nodeReport.Attributes.GetNamedItem("RestoreHeight"), XmlAttribute).InnerText
                    wr = CType(nodeReport.Attributes.GetNamedItem("RestoreWidth"), XmlAttribute).InnerText
                    x1 = CType(nodeReport.Attributes.GetNamedItem("HeightInPercent"), XmlAttribute).InnerText
                    y1 = CType(nodeReport.Attributes.GetNamedItem("WidthInPercent"), XmlAttribute).InnerText
                    bSelected = CType(nodeReport.Attributes.GetNamedItem("Selected"), XmlAttribute).InnerText
                    val1 = CType(nodeReport.Attributes.GetNamedItem("Note"), XmlAttribute).InnerText
                    val2 = CType(nodeReport.Attributes.GetNamedItem("ReportNoteFontName"), XmlAttribute).InnerText
                    fontsize = CType(nodeReport.Attributes.GetNamedItem("ReportNoteFontSize"), XmlAttribute).InnerText
                    val3 = CType(nodeReport.Attributes.GetNamedItem("ReportNoteFontStyle"), XmlAttribute).InnerText
                    ' OLAPFilterSlider 
                    fLower = CType(nodeReport.SelectSingleNode("./FilterLowerValue").InnerText, Double)
                    ' These slider values are held until the report is created and then pushed
                    ' into the shared filter slider. The last report processed leaves its values
                    ' on the slider.
                    fUpper = CType(nodeReport.SelectSingleNode("./FilterUpperValue").InnerText, Double)

                    ' filterLowerValue locked
                    Dim loc1 As Boolean = CType(nodeReport.SelectSingleNode("./FilterLowerValueLocked").InnerText, Boolean)

                    ' filterUpperValue locked
                    Dim loc2 As Boolean = CType(nodeReport.SelectSingleNode("./FilterUpperValueLocked").InnerText, Boolean)

                    ' FilterLowerColor
                    r = CType(nodeReport.SelectSingleNode("./FilterLowerColorRed").InnerText, Byte)
                    g = CType(nodeReport.SelectSingleNode("./FilterLowerColorGreen").InnerText, Byte)
                    b = CType(nodeReport.SelectSingleNode("./FilterLowerColorBlue").InnerText, Byte)

                    ' FilterUpperColor
                    rr = CType(nodeReport.SelectSingleNode("./FilterUpperColorRed").InnerText, Byte)
                    gr = CType(nodeReport.SelectSingleNode("./FilterUpperColorGreen").InnerText, Byte)
                    br = CType(nodeReport.SelectSingleNode("./FilterUpperColorBlue").InnerText, Byte)
                    ' ReportState and Content are stored as enum member names and parsed
                    ' case-sensitively.
                    stateText = CType(nodeReport.Attributes.GetNamedItem("ReportState"), XmlAttribute).InnerText
                    state = CType(CType(System.Enum.Parse(GetType(Report.ReportState), stateText), Report.ReportState), Report.ReportState)
                    rptName = CType(nodeReport.Attributes.GetNamedItem("Name"), XmlAttribute).InnerText

                    reportContent = CType(CType(System.Enum.Parse(GetType(OLAPConstants.OLAPContent), CType(nodeReport.Attributes.GetNamedItem("Content"), XmlAttribute).InnerText), OLAPConstants.OLAPContent), OLAPConstants.OLAPContent)

                    'Select OLAPData Node

                    nodeOLAPData = nodeReport.SelectSingleNode("./OLAPData")
                    ' The OLAPData element is copied into its own document so that its OuterXml is
                    ' a complete XML text that XmlSerializer can deserialize.
                    container.AppendChild(container.ImportNode(nodeOLAPData, True))
                    Dim xmlData As New XmlSerializer(GetType(OLAPData))
                    strReader = New StringReader(container.OuterXml)

                    ' This first deserialized copy is used only to check that the server is
                    ' connected and the cube exists. A second copy, deserialized further down, is
                    ' the one attached to the report.
                    Dim reportData As OLAPData = CType(xmlData.Deserialize(strReader), OLAPData)
                    ' A missing server connection throws and aborts the entire load. The earlier
                    ' reports and tabs already created stay in place until the caller resets the
                    ' project.
                    If Not Main._frmMain._frmProject.olapBrowser.ExistsServer(reportData.Server) Then
                        Throw New Exception("The file could not be opened since you have not connected to server '" & reportData.Server & "'.")
                    End If

                    ' A missing cube is reported with a message box and the report is skipped.
                    ' Nothing is created for it, and none of its other saved settings are applied.
                    If Main._frmMain._frmProject.olapBrowser.GetCube(reportData.Server, reportData.Database, reportData.Cube) Is Nothing Then
                        MessageBox.Show("Cube '" & reportData.Cube & "' in database '" & reportData.Database & "' in server '" & reportData.Server & "' does not exist.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                    ' The container creates the report with the saved name, connection coordinates
                    ' and content type. Everything else is restored on the returned instance.
                    If Not Main._frmMain._frmProject.olapBrowser.GetCube(reportData.Server, reportData.Database, reportData.Cube) Is Nothing Then
                        Dim newReport As Report = Main._frmMain._frmProject.reportContainer.AddReport(rptName, reportData.Server, _
                                                                                reportData.Database, reportData.Cube, reportContent)

                        newReport.ReportName = rptName
                        newReport.Note = val1

                        ' A report becomes the one to select only when it is flagged Selected and
                        ' its tab page is currently selected.
                        If bSelected And selTabpage.Selected Then
                            SelectedReport = newReport
                        End If

                        ' A restored report gets its state first and then its saved bounds. Any
                        ' other state has docking cleared before the state is set, and the saved
                        ' Left, Top, Width and Height are not applied.
                        If state = Report.ReportState.Restored Then
                            newReport.SetReportState(state)
                            newReport.Left = reportLeft
                            newReport.Top = reportTop
                            newReport.Width = w
                            newReport.Height = h
                        Else
                            newReport.Dock = DockStyle.None
                            newReport.SetReportState(state)
                        End If

                        ' Restore dimensions and percentage sizes are applied for every state, so
                        ' a report not restored now still gets its saved restored size when it is
                        ' restored later.
                        newReport.RestoreWidth = wr
                        newReport.RestoreHeight = hr
                        newReport.HeightInPercent = x1
                        newReport.WidthInPercent = y1

                        ' Each note font setting is applied in its own empty Try. An invalid
                        ' style, name or size leaves that one setting at its default without
                        ' affecting the others.
                        Try
                            newReport.ReportNoteFontStyle = val3
                        Catch exp As Exception
                        End Try
                        Try
                            newReport.ReportNoteFontName = val2
                        Catch exp As Exception
                        End Try
                        Try
                            newReport.ReportNoteSize = fontsize
                        Catch exp As Exception
                        End Try
                        newReport.ReportName = rptName
                        ' Assign olap data to the report
                        newReport.OlapDataContainer.Content.olapdata = reportData
                        ' Filter values and lock flags are written to the shared slider, so after
                        ' loading it shows the values from the last report whose cube exists.
                        Main._frmMain._frmProject.olapFilterSlider.clSlider.SetMinValue(fLower)
                        Main._frmMain._frmProject.olapFilterSlider.clSlider.SetMaxValue(fUpper)
                        Main._frmMain._frmProject.olapFilterSlider.clSlider.LockedMin = loc1
                        Main._frmMain._frmProject.olapFilterSlider.clSlider.LockedMax = loc2

                        ' Pure white, 255 for all three channels, is treated as unset and leaves
                        ' the slider's current colour. For example, 255,255,255 is skipped, while
                        ' 255,255,254 is applied as the minimum colour.
                        If Not (r = 255 And g = 255 And b = 255) Then
                            Main._frmMain._frmProject.olapFilterSlider.clSlider.MinColor = System.Drawing.Color.FromArgb(r, g, b)
                        End If
                        If Not (rr = 255 And gr = 255 And br = 255) Then
                            Main._frmMain._frmProject.olapFilterSlider.clSlider.MaxColor = System.Drawing.Color.FromArgb(rr, gr, br)
                        End If

                        ' When the report's OLAPData carries a filter mode, the slider is switched
                        ' to that mode by name and its handles are taken from OLAPData. This
                        ' overrides the lower and upper values read from the separate filter
                        ' elements. BETWEEN sets both handles and any other mode sets only the
                        ' lower one.
                        If reportData.GetFilterMode <> OLAPData.FilterMode.NONE Then

                            fLower = reportData.FilterLowerValue
                            fUpper = reportData.FilterUpperValue
                            Main._frmMain._frmProject.olapFilterSlider.SetFilter(reportData.GetFilterMode.ToString)
                            If reportData.GetFilterMode = OLAPData.FilterMode.BETWEEN Then
                                Main._frmMain._frmProject.olapFilterSlider.clSlider.SetSliderMinValue(CDec(fLower))
                                Main._frmMain._frmProject.olapFilterSlider.clSlider.SetSliderMaxValue(CDec(fUpper))
                            Else
                                Main._frmMain._frmProject.olapFilterSlider.clSlider.SetSliderMinValue(CDec(fLower))
                            End If
                        End If

                        ' For a spreadsheet, the grid's properties are read from the report
                        ' element, where SaveImpl wrote them. Saved user-set column widths are
                        ' then appended to the grid's width list and applied after data is
                        ' fetched.
                        If reportContent = OLAPConstants.OLAPContent.Spreadsheet Then
                            SetProperties(container, nodeReport, newReport.OlapDataContainer.Content, newReport.OlapDataContainer.Content.GetType)
                            Dim nodeColWidthList As XmlNode = nodeReport.SelectSingleNode("./ColWidthList")
                            Dim nodeColWidthItem As XmlNode
                            Dim colIndex As Integer
                            Dim widthValue As Double
                            For Each nodeColWidthItem In nodeColWidthList.SelectNodes("./ColWidthItem")
                                attr = CType(nodeColWidthItem.Attributes.GetNamedItem("ColIndex"), XmlAttribute)
                                colIndex = Integer.Parse(attr.InnerText)
                                attr = CType(nodeColWidthItem.Attributes.GetNamedItem("ColWidth"), XmlAttribute)
                                widthValue = Double.Parse(attr.InnerText)
                                attr = CType(nodeColWidthItem.Attributes.GetNamedItem("UserSet"), XmlAttribute)
                                bUserSet = Boolean.Parse(attr.InnerText)

                                ' The stored width is parsed as Double and converted with CInt,
                                ' which uses banker's rounding. For example, 12.5 becomes 12 and
                                ' 13.5 becomes 14.
                                cw = New ColWidth(colIndex, CInt(widthValue), bUserSet)
                                CType(CType(newReport.OlapDataContainer.Content, OLAPGrid).ColWidthList, ArrayList).Add(cw)
                            Next
                        End If
                        ' For these content types the information panel is shown whenever the
                        ' status bar is enabled.
                        Select Case reportContent
                            Case OLAPConstants.OLAPContent.Spreadsheet, OLAPConstants.OLAPContent.CHART, OLAPConstants.OLAPContent.EXPLORER, OLAPConstants.OLAPContent.GAUGE
                                Main._frmMain.InformationPanel.Visible = Main._frmMain.StatusBar
                        End Select

                        ' The shared dimension manager is pointed at the first deserialized copy
                        ' for now and then switched to the second copy further down.
                        Main._frmMain._frmProject._DimensionManager.OLAPData = reportData

                        Dim node As XmlNode
                        ' Chart, perspective chart and gauge content is restored by copying the
                        ' embedded element into its own document and loading it through the
                        ' control's serializer. IgnoreUnknownXmlAttributes is set so that
                        ' attributes the serializer does not recognise are skipped.
                        If reportContent = OLAPConstants.OLAPContent.CHART Then
                            nodeChart = nodeReport.SelectSingleNode("./OLAPChart")
                            nodeDoc = New XmlDocument
                            nodeDoc.AppendChild(nodeDoc.ImportNode(nodeChart, True))
                            nodeOLAPData = nodeChart.SelectSingleNode("./OLAPData")
                            nodeChart.RemoveChild(nodeOLAPData)
                            strReader = New StringReader(nodeDoc.OuterXml)
                            CType(newReport.OlapDataContainer.Content, OLAPChart).Serializer.IgnoreUnknownXmlAttributes = True
                            CType(newReport.OlapDataContainer.Content, OLAPChart).Serializer.Load(strReader)
                            CType(newReport.OlapDataContainer.Content, OLAPChart).DrillDownEnabled = True
                            ' ChartImage is required for charts. An empty path, or a path to a
                            ' file that no longer exists, leaves the chart's background unchanged.
                            node = nodeReport.SelectSingleNode("./ChartImage")
                            ' The image is opened once and disposed immediately, only to test that
                            ' the file loads. If Image.FromFile throws, the background path is
                            ' cleared instead of being assigned.
                            If node.InnerText.Length <> 0 Then
                                If System.IO.File.Exists(node.InnerText) Then
                                    Try
                                        Dim img As Image = Image.FromFile(node.InnerText)
                                        img.Dispose()
                                        CType(newReport.OlapDataContainer.Content, OLAPChart).BackImage = node.InnerText
                                    Catch exp As Exception
                                        CType(newReport.OlapDataContainer.Content, OLAPChart).BackImage = String.Empty
                                    End Try
                                End If
                            End If
                            ' Chart summary styles for this chart are read from the report
                            ' element, where SaveChartSumStyles placed them during save.
                            OpenChartSumStyles(nodeReport, CType(newReport.OlapDataContainer.Content, OLAPChart))
                        ElseIf reportContent = OLAPConstants.OLAPContent.PERSPECTIVECHART Then
                            nodeChart = nodeReport.SelectSingleNode("./PerspectiveChart")
                            nodeDoc = New XmlDocument
                            nodeDoc.AppendChild(nodeDoc.ImportNode(nodeChart, True))
                            nodeOLAPData = nodeChart.SelectSingleNode("./OLAPData")
                            nodeChart.RemoveChild(nodeOLAPData)
                            strReader = New StringReader(nodeDoc.OuterXml)
                            CType(newReport.OlapDataContainer.Content, PerspectiveChart).Serializer.IgnoreUnknownXmlAttributes = True
                            CType(newReport.OlapDataContainer.Content, PerspectiveChart).Serializer.Load(strReader)

                            ' The correlation flag is parsed now but applied only after
                            ' getolapdata runs.
                            node = nodeReport.SelectSingleNode("./CorrelationLineAdded")
                            bChartAdded = Boolean.Parse(node.InnerText)
                        ElseIf reportContent = OLAPConstants.OLAPContent.GAUGE Then
                            Dim nodeGaugeType, nodeGauge As XmlNode
                            ' GaugeControl is assigned from GaugeType before the GaugeCore XML is
                            ' loaded into the gauge's serializer.
                            nodeGaugeType = nodeReport.SelectSingleNode("GaugeType")
                            gauge = CType(newReport.OlapDataContainer.Content, OLAPGauge)
                            gauge.GaugeControl = CType(CType(System.Enum.Parse(GetType(OLAPGauge.GaugeType), nodeGaugeType.InnerText), OLAPGauge.GaugeType), OLAPGauge.GaugeType)

                            nodeGauge = nodeReport.SelectSingleNode("./GaugeCore")
                            nodeDoc = New XmlDocument
                            nodeDoc.AppendChild(nodeDoc.ImportNode(nodeGauge, True))
                            strReader = New StringReader(nodeDoc.OuterXml)
                            CType(newReport.OlapDataContainer.Content, OLAPGauge).Serializer.IgnoreUnknownXmlAttributes = True
                            CType(newReport.OlapDataContainer.Content, OLAPGauge).Serializer.Load(strReader)

                        End If

                        ' A second, independent OLAPData instance is deserialized from the same
                        ' element. This is the copy that receives a connection and becomes the
                        ' report's data source.
                        nodeDoc = New XmlDocument
                        nodeOLAPData = nodeReport.SelectSingleNode("./OLAPData")
                        nodeDoc.AppendChild(nodeDoc.ImportNode(nodeOLAPData, True))

                        xmlData = New XmlSerializer(GetType(OLAPData))
                        strReader = New StringReader(nodeDoc.OuterXml)
                        reportData = CType(xmlData.Deserialize(strReader), OLAPData)

                        Dim connPort As OLAPNode = Main._frmMain._frmProject.olapBrowser.GetServer(reportData.Server)

                        ' The report's connection is taken from Clone on the server node's
                        ' connection object. GetServer is expected to succeed here because
                        ' ExistsServer was checked above.
                        reportData.Conn = CType(connPort.Conn.Clone, Connection)

                        ' UserMDX is captured before the layout manager rebuilds the axes and
                        ' written back afterwards, so whatever the AddDimension calls do to it is
                        ' undone.
                        Dim userMDX As Boolean = reportData.UserMDX

                        newReport.OlapDataContainer.Content.olapdata = reportData
                        Main._frmMain._frmProject._DimensionManager.OLAPData = reportData
                        ' Layout manager events are suppressed while row and column dimensions are
                        ' re-added, then re-enabled once the loop ends.
                        Main._frmMain._frmProject._layoutManager.SuppressEvents = True
                        Dim dim2 As DimensionContainer
                        ' Only dimensions the shared manager already knows are placed. ROW goes to
                        ' the row axis and Col to the column axis, and other dimension types are
                        ' not placed on an axis.
                        For Each dim2 In CType(reportData.DimensionList, ArrayList)
                            dim1 = Main._frmMain._frmProject._DimensionManager.GetDimension(dim2.Dimension, dim2.Hierarchy)
                            If Not dim1 Is Nothing Then

                                If dim2.GetDimensionType = DimensionContainer.DimensionType.ROW Then
                                    Main._frmMain._frmProject._layoutManager.AddDimension(OLAPConstants.Axis.Row, dim2.Dimension, dim2.Hierarchy)
                                ElseIf dim2.GetDimensionType = DimensionContainer.DimensionType.Col Then
                                    Main._frmMain._frmProject._layoutManager.AddDimension(OLAPConstants.Axis.Column, dim2.Dimension, dim2.Hierarchy)
                                End If
                            End If
                        Next

                        ' Events are re-enabled only on the normal path. If the loop throws, the
                        ' wrapped exception leaves SuppressEvents True.
                        Main._frmMain._frmProject._layoutManager.SuppressEvents = False

                        reportData.UserMDX = userMDX

                        ' DimensionManager
                        Dim nodeDimensions As XmlNode = nodeReport.SelectSingleNode("./Dimensions")
                        Dim bMax, bVisible As Boolean
                        Dim nodeDimension As XmlNode

                        ' The dimension panel height is kept per report, but only the last value
                        ' read is applied once all reports have loaded.
                        attr = CType(nodeDimensions.Attributes.GetNamedItem("Height"), XmlAttribute)
                        iheight = Integer.Parse(attr.InnerText)

                        For Each nodeDimension In nodeReport.SelectNodes("./Dimensions/Dimension")
                            attr = CType(nodeDimension.Attributes.GetNamedItem("Dimension"), XmlAttribute)
                            val1 = attr.InnerText
                            attr = CType(nodeDimension.Attributes.GetNamedItem("Hierarchy"), XmlAttribute)
                            val2 = attr.InnerText

                            ' A saved dimension that the manager does not have is added. If it
                            ' still cannot be found afterwards, it is removed from the report's
                            ' dimension list so the query no longer refers to it.
                            dim1 = Main._frmMain._frmProject._DimensionManager.GetDimension(val1, val2)
                            If dim1 Is Nothing Then
                                Main._frmMain._frmProject._DimensionManager.AddDimension(val1, val2)
                            End If
                            dim1 = Main._frmMain._frmProject._DimensionManager.GetDimension(val1, val2)

                            If dim1 Is Nothing Then
                                CType(newReport.OlapDataContainer.Content.olapdata, OLAPData).DimensionList.Remove(val1, val2, False)

                            End If

                            If Not dim1 Is Nothing Then
                                attr = CType(nodeDimension.Attributes.GetNamedItem("Maximized"), XmlAttribute)
                                bMax = Boolean.Parse(attr.InnerText)
                                dim1.Maximized = bMax
                                attr = CType(nodeDimension.Attributes.GetNamedItem("Visible"), XmlAttribute)
                                bVisible = Boolean.Parse(attr.InnerText)
                                attr = CType(nodeDimension.Attributes.GetNamedItem("Index"), XmlAttribute)
                                jLevel = Integer.Parse(attr.InnerText)

                                ' A failed move is ignored, which leaves the dimension wherever
                                ' AddDimension placed it.
                                Try
                                    Main._frmMain._frmProject._DimensionManager.MoveDimension(dim1.Dimension, dim1.Hierarchy, jLevel)
                                Catch exp As Exception
                                End Try

                                dim1.Visible = bVisible

                                Dim nsItem As GUI.OLAPControls.NamedSet
                                Dim nodeNamedSet As XmlNode

                                ' Named sets are added to the dimension's list and then filled
                                ' field by field. A missing child element leaves that field at the
                                ' default of a new NamedSet.
                                For Each nodeNamedSet In nodeDimension.SelectNodes("./NamedSetList/NamedSet")
                                    nsItem = New GUI.OLAPControls.NamedSet
                                    dim1.NamedSetList.Add(nsItem)

                                    Dim node1 As XmlNode
                                    node1 = nodeNamedSet.SelectSingleNode("IsExpanded")
                                    If Not node1 Is Nothing Then
                                        nsItem.IsExpanded = Boolean.Parse(node1.InnerText)
                                    End If

                                    node1 = nodeNamedSet.SelectSingleNode("MDX")
                                    If Not node1 Is Nothing Then
                                        nsItem.MDX = node1.InnerText
                                    End If

                                    node1 = nodeNamedSet.SelectSingleNode("Name")
                                    If Not node1 Is Nothing Then
                                        nsItem.Name = node1.InnerText
                                    End If

                                    node1 = nodeNamedSet.SelectSingleNode("Location")
                                    If Not node1 Is Nothing Then
                                        nsItem.Location = CType(CType(System.Enum.Parse(GetType(GUI.OLAPControls.NamedSet.NamedSetLocation), node1.InnerText), GUI.OLAPControls.NamedSet.NamedSetLocation), GUI.OLAPControls.NamedSet.NamedSetLocation)
                                    End If

                                    node1 = nodeNamedSet.SelectSingleNode("IsError")
                                    If Not node1 Is Nothing Then
                                        nsItem.IsError = Boolean.Parse(node1.InnerText)
                                    End If

                                Next
                                ' After its named sets are restored, the dimension rebuilds its
                                ' rows.
                                dim1.SetRows()
                            End If
                        Next

                        ' Data is fetched only after data source, axes, dimensions and named sets
                        ' are all in place. The grid column resize and the correlation flag below
                        ' depend on that fetched state.
                        newReport.OlapDataContainer.Content.getolapdata()

                        ' Column widths are resized after the fetch, so the restored user widths
                        ' are applied to the grid's populated columns.
                        If newReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.Spreadsheet Then
                            CType(newReport.OlapDataContainer.Content, OLAPGrid).ColWidthList.ResizeCols(CType(newReport.OlapDataContainer.Content, OLAPGrid))
                        End If

                        If newReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.PERSPECTIVECHART Then
                            CType(newReport.OlapDataContainer.Content, PerspectiveChart).CorrelationAdded = bChartAdded
                        End If
                    End If

                    ' IntelliSelect settings are applied to the shared dimension manager only when
                    ' the cube exists. Each such report overwrites the previous report's settings.
                    If Not Main._frmMain._frmProject.olapBrowser.GetCube(reportData.Server, reportData.Database, reportData.Cube) Is Nothing Then
                        Dim bIntelliSelect As Boolean = Boolean.Parse(nodeReport.SelectSingleNode("./IntelliSelectMarkMembers").InnerText)
                        Dim bKeepMembers As Boolean = Boolean.Parse(nodeReport.SelectSingleNode("./IntelliSelectKeepMembers").InnerText)
                        Dim colorMembers As System.Drawing.Color = System.Drawing.Color.FromName(nodeReport.SelectSingleNode("./IntelliSelectColorMembers").InnerText)
                        Dim strMeasure As String = nodeReport.SelectSingleNode("./IntelliSelectMeasureFilter").InnerText

                        With Main._frmMain._frmProject._DimensionManager
                            .KeepMembersWithData = bKeepMembers
                            .MarkMembersWithData = bIntelliSelect
                            .ColorMemberWithData = colorMembers
                            .IntelliSelectMeasure = strMeasure
                        End With
                    End If

                    Main._frmMain.prgBar.PerformStep()
                Next

                tabsPageCounter = tabsPageCounter + 1
            Next

            ' Second pass over the same reports. Links are resolved only now, when every report
            ' that could be a link target has been created.
            For Each nodeTabpage In xmlDoc.SelectNodes("XML/Project/Tabpage")
                For Each nodeReport In nodeTabpage.SelectNodes("./Report")
                    val1 = CType(nodeReport.Attributes.GetNamedItem("Name"), XmlAttribute).InnerText
                    rpt = Main._frmMain._frmProject.reportContainer.FindReport(val1)
                    If Not rpt Is Nothing Then
                        OpenLinkedReports(nodeReport, rpt)
                    End If
                Next
            Next
            ' Selection, toolbar flags, IntelliChart, layout and floating-panel geometry are
            ' restored only when at least one report was created. Otherwise the current UI state
            ' is left as it is.
            If Main._frmMain._frmProject.reportContainer.GetReportCount <> 0 Then
                Main._frmMain._frmProject.pnlDimensions.Height = iheight

                ' When no report was flagged as selected, or its relation cannot be found, the
                ' first report in the container is used instead.
                rc = Main._frmMain._frmProject.Relations.FindRelationCollection(SelectedReport)
                If rc Is Nothing Then
                    SelectedReport = Main._frmMain._frmProject.reportContainer.Reports(0)
                    rc = Main._frmMain._frmProject.Relations.FindRelationCollection(SelectedReport)
                End If
                Main._frmMain._frmProject.tabSheets.SelectTabpage(SelectedTabpage)
                ' The report is selected only when it belongs to the tab page just selected, so
                ' selection stays consistent with the visible tab.
                If Not SelectedReport Is Nothing And rc.Tabpage Is SelectedTabpage Then
                    Main._frmMain._frmProject.reportContainer.SelectedReport = SelectedReport
                End If

                ' Toolbar and panel flags are assigned only now, after all reports exist.
                ' Assigning them fires the corresponding show or hide logic on the main form.
                Main._frmMain.LayoutManager = bLayoutManager

                Main._frmMain.DatabaseExplorer = bDatabaseExplorer

                Main._frmMain.Explorer = bBrowser

                Main._frmMain.Tools = bTools

                Main._frmMain.DimensionManager = bDimensionManager


                '   IntelliChart
                Dim nodeIntelliChart As XmlNode = nodeProject.SelectSingleNode("./IntelliChart")
                Dim bVisible As Boolean = Boolean.Parse(CType( _
                            nodeIntelliChart.Attributes.GetNamedItem("Visible"), XmlAttribute).InnerText)
                Main._frmMain.IntelliChart = bVisible

                Main._frmMain._frmProject._bLockIntelliChart = Boolean.Parse( _
                            CType(nodeIntelliChart.Attributes.GetNamedItem("Locked"), XmlAttribute).InnerText)

                Main._frmMain._frmProject.pnlIntelliChart.Height = Integer.Parse(CType( _
                            nodeIntelliChart.Attributes.GetNamedItem("Height"), XmlAttribute).InnerText)

                ' The layout mode is applied after all reports are created. Table layout then
                ' repositions every report.
                Main._frmMain._frmProject.reportContainer.SetLayoutType(projectLayout)

                If projectLayout = ReportContainer.LayoutMode.Table Then
                    Main._frmMain._frmProject.reportContainer.PositionReports()
                End If

                Dim bReleased As Boolean

                ' LayoutManager
                bReleased = Boolean.Parse(nodeProject.SelectSingleNode("./LayoutManagerReleased").InnerText)
                ' The release width and height are stored even when the panel is docked, so a
                ' later release uses the saved size.
                y1 = Double.Parse(nodeProject.SelectSingleNode("./LayoutManagerReleasedHeight").InnerText)
                x1 = Double.Parse(nodeProject.SelectSingleNode("./LayoutManagerReleasedWidth").InnerText)

                Main._frmMain._frmProject.usrfrmLayoutManager.HeightRelease = y1
                Main._frmMain._frmProject.usrfrmLayoutManager.WidthRelease = x1

                ' A released panel is released first and then positioned and sized. The Double
                ' values are converted to the Integer Height and Width, so a stored 250.5 becomes
                ' 250 by banker's rounding.
                If bReleased = True Then
                    Main._frmMain._frmProject.usrfrmLayoutManager.Release()
                    reportTop = Integer.Parse(nodeProject.SelectSingleNode("./LayoutManagerReleasedTop").InnerText)
                    Main._frmMain._frmProject.usrfrmLayoutManager.Top = reportTop
                    reportLeft = Integer.Parse(nodeProject.SelectSingleNode("./LayoutManagerReleasedLeft").InnerText)
                    Main._frmMain._frmProject.usrfrmLayoutManager.Left = reportLeft
                    Main._frmMain._frmProject.usrfrmLayoutManager.Height = y1
                    Main._frmMain._frmProject.usrfrmLayoutManager.Width = x1

                End If

                ' The IntelliChart's saved chart XML is loaded only when the IntelliChart is
                ' visible or the layout manager is released. Any failure, including a missing
                ' OLAPChart child, is swallowed.
                If Main._frmMain.IntelliChart = True Or Main._frmMain._frmProject.usrfrmLayoutManager.GetReleased Then

                    Try
                        nodeChart = nodeIntelliChart.SelectSingleNode("./OLAPChart")
                        nodeDoc = New XmlDocument
                        nodeDoc.AppendChild(nodeDoc.ImportNode(nodeChart, True))
                        nodeOLAPData = nodeChart.SelectSingleNode("./OLAPData")
                        nodeChart.RemoveChild(nodeOLAPData)
                        strReader = New StringReader(nodeDoc.OuterXml)
                        Main._frmMain._frmProject._intelliChart.Serializer.IgnoreUnknownXmlAttributes = True
                        Main._frmMain._frmProject._intelliChart.Serializer.Load(strReader)
                    Catch exp As Exception
                    End Try
                End If

                ' Presentation images are restored only inside this branch, that is, only when at
                ' least one report was created.
                OpenPresentationImages(nodeProject)

                ' DimensionManager
                bReleased = Boolean.Parse(nodeProject.SelectSingleNode("./DimensionManagerReleased").InnerText)
                y1 = Double.Parse(nodeProject.SelectSingleNode("./DimensionManagerReleasedHeight").InnerText)
                x1 = Double.Parse(nodeProject.SelectSingleNode("./DimensionManagerReleasedWidth").InnerText)

                Main._frmMain._frmProject.usrfrmDimensionManager.HeightRelease = y1
                Main._frmMain._frmProject.usrfrmDimensionManager.WidthRelease = x1

                If bReleased = True Then

                    Main._frmMain._frmProject.usrfrmDimensionManager.Release()
                    reportTop = Integer.Parse(nodeProject.SelectSingleNode("./DimensionManagerReleasedTop").InnerText)
                    Main._frmMain._frmProject.usrfrmDimensionManager.Top = reportTop
                    reportLeft = Integer.Parse(nodeProject.SelectSingleNode("./DimensionManagerReleasedLeft").InnerText)
                    Main._frmMain._frmProject.usrfrmDimensionManager.Left = reportLeft

                    Main._frmMain._frmProject.usrfrmDimensionManager.Height = y1
                    Main._frmMain._frmProject.usrfrmDimensionManager.Width = x1

                    ' SetHeight runs after Height and Width are set, so it acts on the restored
                    ' size.
                    Main._frmMain._frmProject.usrfrmDimensionManager.SetHeight()
                End If

                bReleased = Boolean.Parse(nodeProject.SelectSingleNode("./IntelliChartReleased").InnerText)
                y1 = Double.Parse(nodeProject.SelectSingleNode("./IntelliChartReleasedHeight").InnerText)
                x1 = Double.Parse(nodeProject.SelectSingleNode("./IntelliChartReleasedWidth").InnerText)

                Main._frmMain._frmProject.usrfrmIntelliChart.HeightRelease = y1
                Main._frmMain._frmProject.usrfrmIntelliChart.WidthRelease = x1

                If bReleased = True Then
                    Main._frmMain._frmProject.usrfrmIntelliChart.Release()
                    reportTop = Integer.Parse(nodeProject.SelectSingleNode("./IntelliChartReleasedTop").InnerText)
                    Main._frmMain._frmProject.usrfrmIntelliChart.Top = reportTop
                    reportLeft = Integer.Parse(nodeProject.SelectSingleNode("./IntelliChartReleasedLeft").InnerText)
                    Main._frmMain._frmProject.usrfrmIntelliChart.Left = reportLeft
                    Main._frmMain._frmProject.usrfrmIntelliChart.Height = y1
                    Main._frmMain._frmProject.usrfrmIntelliChart.Width = x1

                    Main._frmMain._frmProject.usrfrmIntelliChart.SetHeight()

                End If


                ' The search panel gets only its released state and position; it has no saved size
                ' to apply.
                bReleased = Boolean.Parse(nodeProject.SelectSingleNode("./SearchPanelReleased").InnerText)
                If bReleased = True Then
                    Main._frmMain._frmProject.usrfrmSearchPanel.Release()
                    reportTop = Integer.Parse(nodeProject.SelectSingleNode("./SearchPanelReleasedTop").InnerText)
                    Main._frmMain._frmProject.usrfrmSearchPanel.Top = reportTop
                    reportLeft = Integer.Parse(nodeProject.SelectSingleNode("./SearchPanelReleasedLeft").InnerText)
                    Main._frmMain._frmProject.usrfrmSearchPanel.Left = reportLeft

                End If
                ' Database Explorer
                bReleased = Boolean.Parse(nodeProject.SelectSingleNode("./DatabaseExplorerReleased").InnerText)
                y1 = Double.Parse(nodeProject.SelectSingleNode("./DatabaseExplorerReleasedHeight").InnerText)
                x1 = Double.Parse(nodeProject.SelectSingleNode("./DatabaseExplorerReleasedWidth").InnerText)

                Main._frmMain._frmProject.usrfrmDatabaseExplorer.HeightRelease = y1
                Main._frmMain._frmProject.usrfrmDatabaseExplorer.WidthRelease = x1

                If bReleased = True Then
                    Main._frmMain._frmProject.usrfrmDatabaseExplorer.Release()
                    reportTop = Integer.Parse(nodeProject.SelectSingleNode("./DatabaseExplorerReleasedTop").InnerText)
                    Main._frmMain._frmProject.usrfrmDatabaseExplorer.Top = reportTop
                    reportLeft = Integer.Parse(nodeProject.SelectSingleNode("./DatabaseExplorerReleasedLeft").InnerText)
                    Main._frmMain._frmProject.usrfrmDatabaseExplorer.Left = reportLeft
                    Main._frmMain._frmProject.usrfrmDatabaseExplorer.Height = y1
                    Main._frmMain._frmProject.usrfrmDatabaseExplorer.Width = x1
                End If
                ' Fix Layout Manager Toolbar
                If Main._frmMain._frmProject.usrfrmLayoutManager.GetReleased = True And Main._frmMain._frmProject.usrfrmDatabaseExplorer.GetReleased = False Then
                    Main._frmMain.LayoutManager = False
                ElseIf Main._frmMain._frmProject.usrfrmLayoutManager.GetReleased = True And Main._frmMain._frmProject.usrfrmDatabaseExplorer.GetReleased = False Then
                    Main._frmMain.Explorer = False
                ElseIf Main._frmMain._frmProject.usrfrmLayoutManager.GetReleased = False And Main._frmMain._frmProject.usrfrmDatabaseExplorer.GetReleased = True Then
                    Main._frmMain.DatabaseExplorer = False
                End If
            End If
        Catch exp As Exception
            ' Any failure, including the connected-server check, reaches the caller as a plain
            ' Exception with the original as InnerException.
            Throw New Exception(exp.Message, exp)
        Finally
            Main._frmMain.prgBar.Value = 0
            Main._frmMain.prgBar.Visible = False
            Main._frmMain.lblSaving.Visible = False
            ' The IntelliChart is hidden and marked as not fetched after every open, successful or
            ' not, so it must fetch again before it shows data.
            Main._frmMain._frmProject._intelliChart.Visible = False
            Main._frmMain._frmProject._intelliChart.DataFetched = False

        End Try
    End Function
    ''' <summary>
    ''' Loads a project file and applies it through Open(XmlDocument), then records it as saved with
    ''' its path and a clean state. If anything fails, the partly loaded project is closed and a new
    ''' project is created before the exception is rethrown. It returns True on success and never
    ''' returns False.
    ''' </summary>
    Public Shared Function Open(ByVal fileName As String) As Boolean
        Try
            Dim bState As Boolean = Main._frmMain.InformationPanel.Visible
            Main._frmMain.InformationPanel.Visible = False
            Application.DoEvents()
            Dim xmlDoc As New XmlDocument
            ' With no resolver, Load does not fetch external DTDs or entities referenced from the
            ' file.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(fileName)
            ' The document returned by Open is not used here; the project forms are updated as a
            ' side effect.
            Open(xmlDoc)
            ' The saved flag, file path, caption and clean state are set only after Open
            ' completes, so a failed load never associates the project with this file.
            Main._frmMain._frmProject.HasBeenSaved = True
            Main._frmMain._frmProject.File = fileName
            Main._frmMain._frmProject.Text = fileName
            Main._frmMain._frmProject.IsDirty = False

            ' Table layout is positioned again here even though Open already did it for Table
            ' mode.
            If Main._frmMain._frmProject.reportContainer.LayoutType = ReportContainer.LayoutMode.Table Then
                Main._frmMain._frmProject.reportContainer.PositionReports()
            End If
            Return True

        Catch exp As Exception
            ' The dirty flag is cleared before the partly loaded project is closed and replaced by
            ' a new one.
            Main._frmMain._frmProject.IsDirty = False
            Main._frmMain.CloseProject()
            Main._frmMain.NewProject()
            Throw New Exception(exp.Message, exp)
        Finally
            ' The information panel is shown again only when the selected report consumes OLAP
            ' data and the status bar is enabled.
            If Main._frmMain.IsSelectedReportOlapDataConsumer And Main._frmMain.StatusBar Then
                Main._frmMain.InformationPanel.Visible = True
            End If
        End Try
    End Function
    ''' <summary>
    ''' Mirror of GetProperties. For each public property of t carrying exactly one SaveAttribute
    ''' with Save set, it reads the child element or attribute named by the attribute and assigns
    ''' the parsed value through the property's setter. A missing element or attribute leaves the
    ''' property untouched, which matches GetProperties skipping Nothing values.
    ''' </summary>
    Private Shared Sub SetProperties(ByVal doc As XmlDocument, ByVal nodeParent As XmlNode, ByVal instance As Object, ByVal t As Type)
        Dim attr As SaveAttribute()
        Dim sa As SaveAttribute
        Dim bSave As Boolean
        Dim elemType As SaveAttribute.ElementType
        Dim node As XmlNode
        Dim attrValue As XmlAttribute
        Dim args(0) As Object
        Dim method As MethodInfo
        Dim property1 As PropertyInfo
        For Each property1 In t.GetProperties()
            ' The Inherit argument is False, so SaveAttribute is looked for only where each
            ' property is declared, not on base class definitions of an overridden property.
            attr = CType(property1.GetCustomAttributes(GetType(SaveAttribute), False), SaveAttribute())
            ' Properties with no SaveAttribute, or with more than one, are ignored.
            If attr.Length = 1 Then
                sa = attr(0)
                bSave = sa.Save
                elemType = sa.ElemType
                ' A SaveAttribute with Save false excludes the property while keeping the
                ' attribute on it.
                If bSave Then
                    method = property1.GetGetMethod()

                    If elemType = SaveAttribute.ElementType.Node Then
                        ' Node-typed values are read from the child element named by the
                        ' attribute. The name is used directly as an XPath expression, so it must
                        ' be a plain element name.
                        node = nodeParent.SelectSingleNode(sa.Name)

                        If Not node Is Nothing Then
                            ' Parsing is chosen by the getter's return type. Color goes through
                            ' FromName, and Boolean, Single and Integer through their Parse
                            ' methods. Any other type receives the raw text, so its setter must
                            ' accept a String.
                            If method.ReturnType Is GetType(System.Drawing.Color) Then
                                args(0) = System.Drawing.Color.FromName(node.InnerText)
                                property1.GetSetMethod().Invoke(instance, args)
                            ElseIf method.ReturnType Is GetType(Boolean) Then
                                args(0) = Boolean.Parse(node.InnerText)
                                property1.GetSetMethod().Invoke(instance, args)
                            ElseIf method.ReturnType Is GetType(Single) Then
                                args(0) = Single.Parse(node.InnerText)
                                property1.GetSetMethod().Invoke(instance, args)
                            ElseIf method.ReturnType Is GetType(Integer) Then
                                args(0) = Integer.Parse(node.InnerText)
                                property1.GetSetMethod().Invoke(instance, args)
                            Else
                                ' String properties, and any type not handled above, receive the
                                ' text unchanged. An empty element therefore assigns an empty
                                ' string.
                                args(0) = node.InnerText
                                property1.GetSetMethod().Invoke(instance, args)
                            End If
                        End If
                    Else ' ATTRIBUTE
                        ' Attribute-typed values are read from an attribute of nodeParent itself,
                        ' with the same type dispatch as the element case.
                        attrValue = CType(nodeParent.Attributes.GetNamedItem(sa.Name), XmlAttribute)
                        If Not attrValue Is Nothing Then
                            If method.ReturnType Is GetType(System.Drawing.Color) Then
                                args(0) = System.Drawing.Color.FromName(attrValue.InnerText)
                                property1.GetSetMethod().Invoke(instance, args)
                            ElseIf method.ReturnType Is GetType(Boolean) Then
                                args(0) = Boolean.Parse(attrValue.InnerText)
                                property1.GetSetMethod().Invoke(instance, args)
                            ElseIf method.ReturnType Is GetType(Single) Then
                                args(0) = Single.Parse(attrValue.InnerText)
                                property1.GetSetMethod().Invoke(instance, args)
                            ElseIf method.ReturnType Is GetType(Integer) Then
                                args(0) = Integer.Parse(attrValue.InnerText)
                                property1.GetSetMethod().Invoke(instance, args)
                            Else
                                args(0) = attrValue.InnerText
                                property1.GetSetMethod().Invoke(instance, args)
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes each public property of t that has exactly one SaveAttribute with Save set. The value
    ''' is stored either as a child element or as an attribute, named by the attribute. A Color is
    ''' stored by its Name and anything else by ToString. The properties come from the passed Type,
    ''' so passing a base type omits members declared only in a subclass.
    ''' </summary>
    Private Shared Sub GetProperties(ByVal doc As XmlDocument, ByVal nodeParent As XmlNode, ByVal instance As Object, ByVal t As Type)
        Dim attr As SaveAttribute()
        Dim sa As SaveAttribute
        Dim bSave As Boolean
        Dim elemType As SaveAttribute.ElementType
        Dim name As String
        Dim node As XmlNode
        Dim attrValue As XmlAttribute
        Dim o As Object
        Dim property1 As PropertyInfo
        For Each property1 In t.GetProperties()
            attr = CType(property1.GetCustomAttributes(GetType(SaveAttribute), False), SaveAttribute())
            If attr.Length = 1 Then
                sa = attr(0)
                bSave = sa.Save
                elemType = sa.ElemType
                If bSave Then
                    ' Each getter is invoked through reflection on the given instance, so instance
                    ' must be of type t or a subclass.
                    o = property1.GetGetMethod().Invoke(instance, Nothing)
                    ' Nothing values are skipped entirely. On load, the missing element or
                    ' attribute leaves the property at its default.
                    If Not o Is Nothing Then
                        name = sa.Name
                        ' Node-typed values are appended as child elements, while attribute-typed
                        ' values become attributes of nodeParent. Attributes end up alongside any
                        ' the caller added directly.
                        If elemType = SaveAttribute.ElementType.Node Then
                            node = doc.CreateElement(name)
                            ' A Color is written as its Name and rebuilt by SetProperties with
                            ' Color.FromName, so the round trip relies on that name being one
                            ' FromName recognises.
                            If o.GetType Is GetType(System.Drawing.Color) Then
                                node.InnerText = o.name
                            Else
                                node.InnerText = o.ToString
                            End If
                            nodeParent.AppendChild(node)
                        Else
                            attrValue = doc.CreateAttribute(name)
                            If o.GetType Is GetType(System.Drawing.Color) Then
                                attrValue.InnerText = o.name
                            Else
                                attrValue.InnerText = o.ToString
                            End If
                            nodeParent.Attributes.Append(attrValue)
                        End If
                    End If
                End If
            End If
        Next
    End Sub
#End Region

End Class
