' Adds the main form's tools and dimension features: choosing which cube dimensions and
' hierarchies a report shows, building the Office, Tools and Data Mining menus, ordering
' presentation images to follow the sheet tabs, and syncing toolbar buttons with menu state.
' ManageDimensions reads dimension and hierarchy metadata through OLAPMetaData into a dialog whose
' AddDimensions event writes the checked rows back to the project's dimension manager. Menu items
' carry a reflected method of this form that decides whether they are enabled, and RefreshToolbar
' copies that status to toolbar buttons by matching text. SortPresentationImageArray runs before
' the presentation images dialog so the image list follows the tab order.
Imports Brinolin.OLAP.Controls
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Objects
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.CustomControls

Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports C1.Win.C1FlexGrid
Imports DundasWinChart




Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "




#End Region

    ''' <summary>
    ''' Fills a dimension dialog with one row per dimension/hierarchy pair of the selected report's
    ''' cube and shows it modally; it returns silently when no project is open or no report is
    ''' selected.
    ''' </summary>
    Public Sub ManageDimensions()
        Dim frmDimManager As frmDimensionManagerManager = Nothing
        Dim rs As ADODB.Recordset = Nothing
        Dim rs2 As ADODB.Recordset = Nothing
        Try
            If _frmProject Is Nothing Then Exit Sub
            If _frmProject.reportContainer.SelectedReport Is Nothing Then Exit Sub
            Dim isVisible As Boolean
            Dim olapInfo As OLAP.Data.OLAPData = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
            ' The connection is set on the OLAPMetaData type itself, so the GetDimensions and
            ' GetHierarchies calls below query the selected report's connection.
            Brinolin.GUI.OLAPControls.OLAPMetaData.ConnectionObj = olapInfo.Conn

            frmDimManager = New frmDimensionManagerManager
            ' The handler is attached before ShowDialog, so confirming in the dialog writes the
            ' choices back through AddDimensions while the dialog is still open.
            AddHandler frmDimManager.AddDimensions, AddressOf AddDimensions
            rs = Brinolin.GUI.OLAPControls.OLAPMetaData.GetDimensions(olapInfo.Server, olapInfo.Database, olapInfo.Cube, Nothing)
            While Not rs.EOF
                Dim DimName As String = Convert.ToString(rs.Fields("DIMENSION_NAME").Value)
                rs2 = Brinolin.GUI.OLAPControls.OLAPMetaData.GetHierarchies(olapInfo.Server, olapInfo.Database, olapInfo.Cube, DimName)
                ' RecordCount is used as a Boolean, so any nonzero value counts as true, including
                ' the -1 ADO reports when the count is unknown; the inner loop is then bounded by
                ' EOF.
                If rs2.RecordCount Then
                    While Not rs2.EOF
                        Dim HierName As String
                        ' A null hierarchy name becomes an empty string, the same key used below
                        ' for dimensions that return no hierarchy rows.
                        If Not IsDBNull(rs2.Fields("HIERARCHY_NAME").Value) Then HierName = CStr(rs2.Fields("HIERARCHY_NAME").Value) Else HierName = String.Empty
                        ' The current visibility in the project seeds the row's check state, so
                        ' reopening the dialog shows what is already displayed.
                        isVisible = _frmProject._DimensionManager.IsDimensionVisible(DimName, HierName)
                        frmDimManager._flxDimensionsManager.AddDimension(DimName, DimName, HierName, isVisible)
                        rs2.MoveNext()
                    End While

                    rs2.Close()
                Else
                    ' A dimension without hierarchy rows still gets one row with an empty
                    ' hierarchy name, so it can be toggled like the others.
                    Dim HierName As String = String.Empty
                    isVisible = _frmProject._DimensionManager.IsDimensionVisible(DimName, HierName)
                    frmDimManager._flxDimensionsManager.AddDimension(DimName, DimName, HierName, isVisible)
                    rs2.Close()
                End If
                rs.MoveNext()
            End While
            rs.Close()
            ' Blocks until the dialog closes; any AddDimensions event raised meanwhile has already
            ' updated the project.
            frmDimManager.ShowDialog()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            ' Only recordsets still open are closed, covering an exception in mid-loop; rs2 refers
            ' to the last hierarchy recordset, since earlier ones were closed inside the loop.
            If Not rs2 Is Nothing AndAlso rs2.State = CInt(ADODB.ObjectStateEnum.adStateOpen) Then rs2.Close()
            If Not rs Is Nothing AndAlso rs.State = CInt(ADODB.ObjectStateEnum.adStateOpen) Then rs.Close()
            If Not frmDimManager Is Nothing Then
                frmDimManager.Dispose()
            End If
        End Try
    End Sub

    Public Sub EducationMovie()

        Try

            ' The path is built from the application's startup folder, so the demo must sit in a
            ' Demo subfolder next to the executable.
            Dim EducationMoviePath As String = GetPath(Application.StartupPath) & "Demo\EducationMovie.exe"

            If File.Exists(EducationMoviePath) Then
                ' The demo starts as a separate process and this method does not wait for it.
                Process.Start(EducationMoviePath)
            Else
                MessageBox.Show(String.Concat("The file '", EducationMoviePath, "' does not exist."), "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the dialog's rows back to the project's dimension manager; the sender must be the
    ''' DimensionManagerManager grid, otherwise the cast throws and the error goes to the handler.
    ''' </summary>
    Private Sub AddDimensions(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dimensionsManager As Brinolin.GUI.OLAPControls.DimensionManagerManager = CType(sender, Brinolin.GUI.OLAPControls.DimensionManagerManager)
            Dim Dim1 As String
            Dim Dim2 As String
            Dim isMarked As Boolean

            ' Row 0 is skipped; for each later row, column 0 holds the check state and columns 3
            ' and 4 the dimension and hierarchy names.
            For j As Integer = 1 To dimensionsManager.Rows.Count - 1

                Dim1 = CStr(dimensionsManager.GetData(j, 3))
                Dim2 = CStr(dimensionsManager.GetData(j, 4))
                isMarked = CType(dimensionsManager.GetData(j, 0), Boolean)

                ' Checked rows make an existing entry visible or add a missing one; unchecked rows
                ' only hide an entry and never remove it.
                If isMarked Then

                    If _frmProject._DimensionManager.ExistsDimension(Dim1, Dim2) Then
                        _frmProject._DimensionManager.SetDimensionVisibility(Dim1, Dim2, isMarked)
                    Else
                        _frmProject._DimensionManager.AddDimension(Dim1, Dim2)
                        If _frmProject._DimensionManager.ExistsDimension(Dim1, Dim2) Then
                        End If
                    End If
                Else

                    _frmProject._DimensionManager.SetDimensionVisibility(Dim1, Dim2, isMarked)
                End If

            Next
            ' Layout is recalculated once, after every row has been applied.
            _frmProject._DimensionManager.PositionDimensions()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ' TOOLS

    Private Sub CreateOfficeMenu()
        Try
            Dim mnuItem As OLAPMenuitem
            Dim mnuOptions As OLAPMenuitem


            mnuOptions = New OLAPMenuitem("Office", False)
            mnuMain.MenuItems.Add(mnuOptions)
            ' The last argument is the MethodInfo of a public method of this form, looked up by
            ' name; it decides whether the item is enabled, and GetMethod yields Nothing if no
            ' public method has that name.
            mnuItem = New OLAPMenuitem("Excel Exporter..", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            mnuOptions.MenuItems.Add(mnuItem)


        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


    Private Sub CreateToolsMenu()
        Try
            Dim mnuItem As OLAPMenuitem
            Dim mnuOptions As OLAPMenuitem

            ' TOOLS ===========================================================
            mnuOptions = New OLAPMenuitem("&Tools", False)
            mnuMain.MenuItems.Add(mnuOptions)
            ' Toolbar buttons find their menu item by exact text through FindMenuItem, so renaming
            ' an item here also changes which button it controls.
            mnuItem = New OLAPMenuitem("Filter...", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem = New OLAPMenuitem("Sort...", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            mnuOptions.MenuItems.Add(mnuItem)
            ' A "-" caption adds a separator line between groups of items.
            mnuItem = New OLAPMenuitem("-", True)
            mnuOptions.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Export To Office...", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            mnuOptions.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Export Selected Report To Excel", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            mnuOptions.MenuItems.Add(mnuItem)
            ' The image is taken by position from imgList, so the index must exist in that list or
            ' the lookup throws.
            mnuItem.Image = imgList.Images(62)

            mnuItem = New OLAPMenuitem("Export Selected Report To Powerpoint", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem.Image = imgList.Images(63)

            mnuItem = New OLAPMenuitem("-", True)
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem = New OLAPMenuitem("View Presentation", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem.Image = imgList.Images(64)

            mnuItem = New OLAPMenuitem("Presentation Images...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            mnuOptions.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Export Powerpoint Presentation As Images...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            mnuOptions.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem = New OLAPMenuitem("Add Sheet...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem = New OLAPMenuitem("Delete Sheet", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem = New OLAPMenuitem("Move Sheet...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem = New OLAPMenuitem("Rename Sheet...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem = New OLAPMenuitem("-", True)
            mnuOptions.MenuItems.Add(mnuItem)

            ' Each item's enabling method is chosen by its needs: a selected report, an open
            ' project, or data already retrieved into the spreadsheet or chart.
            mnuItem = New OLAPMenuitem("IntelliMath", True, Me, Me.GetType.GetMethod("IsDataRetrievedInSpreadsheet"))
            mnuOptions.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem = New OLAPMenuitem("IntelliChart", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            mnuOptions.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("IntelliChart Options", True, Me, Me.GetType.GetMethod("IsDataRetrievedInIntelliChart"))
            mnuOptions.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("Lock IntelliChart", True, Me, Me.GetType.GetMethod("IsIntelliChartVisible"))
            mnuOptions.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem = New OLAPMenuitem("Export Dimension Members To Textfile...", True, Me, Me.GetType.GetMethod("IsSelectedReportNotReportDesigner"))
            mnuOptions.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem = New OLAPMenuitem("MDX Editor...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            ' Ctrl+M opens the MDX editor without going through the menu.
            mnuItem.Shortcut = Shortcut.CtrlM
            mnuOptions.MenuItems.Add(mnuItem)

            mnuItem = New OLAPMenuitem("-", True)
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem = New OLAPMenuitem("Options...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            mnuOptions.MenuItems.Add(mnuItem)
            mnuItem.Image = imgList.Images(53)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Points the shared metadata connection at the local server node, then queries named sets for
    ''' a fixed database and cube.
    ''' </summary>
    Public Sub NamedSets()
        Try
            Dim Server As OLAPNode = _frmProject.olapBrowser.GetServer("localhost")
            OLAPMetaData.ConnectionObj = Server.Conn
            Dim rs As ADODB.Recordset = OLAPMetaData.GetNamedSets("FoodMart 2000", "Sales")
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same local server connection and asks for dataset actions at cell level for a fixed
    ''' database and cube.
    ''' </summary>
    Public Sub Actions()
        Try
            Dim Server As OLAPNode = _frmProject.olapBrowser.GetServer("localhost")
            OLAPMetaData.ConnectionObj = Server.Conn
            Dim rs As ADODB.Recordset = OLAPMetaData.GetActions("FoodMart 2000", "Sales", Nothing, Brinolin.GUI.OLAPControls.OLAPMetaData.ACTION_TYPE.DATASET, "Sales", GUI.OLAPControls.OLAPMetaData.ACTION_COORDINATE.CELL)

        Catch ex As Exception
            ClientHelper.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Linear search returning the position of the first presentation image whose Sheet equals
    ''' name; it returns -1 when no image matches or no project is open.
    ''' </summary>
    Friend Function GetPresentationImageIndex(ByVal name As String) As Integer
        Dim psImage As PresentationImage
        Dim idx As Integer = -1

        Try
            If Not _frmProject Is Nothing Then

                For Each psImage In _frmProject._presentationImage
                    If psImage.Sheet = name Then
                        idx = _frmProject._presentationImage.IndexOf(psImage)
                        Exit For
                    End If

                Next

            End If


            Return idx
        Catch ex As Exception
            ClientHelper.HandleException(ex)

        End Try
    End Function


    ''' <summary>
    ''' Walks the tabs in display order and moves each tab's image to that tab's index, so the image
    ''' list follows the tab order.
    ''' </summary>
    Friend Sub SortPresentationImageArray()
        Dim idxImage As Integer = -1
        Dim idxTabSheets As Integer = -1
        Dim psImage As PresentationImage
        Dim sheetPage As Brinolin.GUI.OLAPControls.Tabpage

        Try

            If Not _frmProject Is Nothing Then

                For Each sheetPage In _frmProject.tabSheets.Tabpages

                    idxTabSheets = _frmProject.tabSheets.Tabpages.IndexOf(sheetPage)
                    ' Tabs are matched to images by caption, so a tab whose text differs from
                    ' every image's Sheet is skipped.
                    idxImage = GetPresentationImageIndex(sheetPage.Text)
                    If idxImage >= 0 Then
                        psImage = CType(_frmProject._presentationImage.Item(idxImage), PresentationImage)
                        _frmProject._presentationImage.RemoveAt(idxImage)
                        ' Math.Min keeps Insert in range when there are fewer images than tabs:
                        ' with tabs A,B,C and images [C,A], tab A moves A to 0 giving [A,C], tab B
                        ' is skipped, and tab C is removed from index 1 and inserted at
                        ' Min(2,1)=1, leaving [A,C].
                        _frmProject._presentationImage.Insert(Math.Min(idxTabSheets, _frmProject._presentationImage.Count), psImage)
                    End If

                Next

            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)

        End Try
    End Sub


    Public Sub PresentationImages()
        Try
            ' Sorting first means the dialog receives the images in current tab order.
            SortPresentationImageArray()

            Dim presentation As frmPresentationImage = New frmPresentationImage(_frmProject._presentationImage)
            presentation.ShowDialog()
            presentation.Dispose()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the members eliminated from the active explorer's dimension and hierarchy,
    ''' re-queries the report data and tells the user how many came back.
    ''' </summary>
    Public Sub RestoreEliminatedMembers()
        Try
            Dim olapObj As OLAP.Data.OLAPData = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
            If _frmProject._DimensionManager.ActiveExplorer Is Nothing Then Exit Sub
            Dim dimension As String = _frmProject._DimensionManager.ActiveExplorer.Dimension
            Dim hierarchy As String = _frmProject._DimensionManager.ActiveExplorer.Hierarchy
            ' The count is taken before removal, because afterward nothing remains to count for
            ' the message.
            Dim Restored As Integer = olapObj.CountEliminatedMembers(dimension, hierarchy)
            If Restored > 0 Then
                olapObj.RemoveEliminatedMembers(dimension, hierarchy)
                ' Data is fetched again so the restored members appear in the report.
                _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.GetOLAPData()
                ' IIf chooses singular or plural: a count of 1 gives "1 member was restored", a
                ' count of 3 gives "3 members were restored".
                MessageBox.Show(Restored.ToString & IIf(Restored = 1, " member was", " members were") & " restored in the dimension '" & dimension & "'.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("There are no eliminated members to restore in the dimension '" & dimension & "'.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Does nothing unless a report is selected; otherwise it resets the report's OLAP data and
    ''' sets the filter slider to "None" to match.
    ''' </summary>
    Public Sub ResetReport()
        Try
            If Me.IsReportSelected Then
                Dim olapObj As OLAP.Data.OLAPData = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OlapData

                olapObj.Reset()
                _frmProject.olapFilterSlider.SetFilter("None")
            End If
        Catch ex As Exception

            ClientHelper.HandleException(ex)
        End Try


    End Sub


    ''' <summary>
    ''' Opens the options of the color slider tied to the selected report through the project's
    ''' relations; errors are rethrown wrapped in ApplicationException for the caller to handle.
    ''' </summary>
    Public Sub SliderOptions()
        Try

            Dim relColl As RelationCollection = _frmProject._relations.FindRelationCollection(_frmProject.reportContainer.SelectedReport)
            Dim filter As OLAPFilterSlider = relColl.ColorSlider
            filter.SetOptions()
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)

        End Try
    End Sub

    Private Sub AdjustChartXML(ByVal doc As XmlDocument)

        Try


        Catch ex As Exception
            ClientHelper.HandleException(ex)

        End Try

    End Sub

    ' DATA MINING
    Private Sub CreateDataMiningMenu()
        Try
            Dim mnuOptions As OLAPMenuitem

            ' Only the top-level Data Mining heading is created here, with no items beneath it.
            mnuOptions = New OLAPMenuitem("&Data Mining", False)
            mnuMain.MenuItems.Add(mnuOptions)

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Searches only two levels, the top-level menus and their direct children, and returns the
    ''' first item whose text matches exactly, or Nothing.
    ''' </summary>
    Public Function FindMenuItem(ByVal text As String) As OLAPMenuitem
        Dim m As OLAPMenuitem = Nothing
        Dim p As OLAPMenuitem = Nothing
        ' The flag is needed because after a loop finishes without a match, m still holds the last
        ' item visited, which would otherwise be returned.
        Dim found As Boolean = False

        Try
            ' Each entry is cast to OLAPMenuitem; any other item type throws, and the error is
            ' rethrown as an ApplicationException.
            For Each p In mnuMain.MenuItems
                For Each m In p.MenuItems
                    If m.Text = text Then
                        found = True
                        Exit For
                    End If
                Next
                If found Then Exit For
            Next
            If found Then Return m
            Return Nothing
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' A button is enabled only when a menu item with its exact text exists and that item's
    ''' GetEnabledStatus is true; a button with no matching item is always disabled.
    ''' </summary>
    Public Sub RefreshToolbar()
        Dim button As CustomToolBarItem
        Dim m As OLAPMenuitem
        Try

            For Each button In _tbMain.ToolBarItems
                m = FindMenuItem(button.Text)
                If Not m Is Nothing AndAlso m.GetEnabledStatus Then
                    button.Enabled = True
                Else
                    button.Enabled = False
                End If

                ' Each button is repainted right after its state is set so the toolbar shows the
                ' change immediately.
                button.Refresh()
            Next
            Return


        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

End Class
