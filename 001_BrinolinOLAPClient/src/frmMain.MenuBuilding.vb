' Builds the main form's menu bar and carries out several menu actions: choosing members by
' dimension level, saving the project, the recent-projects list, switching the chart type, and
' reporting undo/redo availability. CreateMenu appends each top-level menu to mnuMain in turn.
' SetMetadataForMenuitems then walks the finished tree and binds every leaf item to this form
' under a method name built from the item's text. The level actions read the active dimension
' explorer from _frmProject._DimensionManager and the selected report's OLAPData, change the
' query, then re-run it with GetOLAPData. They therefore need a project window with a selected
' report.
Option Strict Off
Option Explicit On 

Imports System.Xml.Xsl
Imports System.Xml.XPath

Imports ADOMD

Imports Brinolin.XML.Helper
Imports Brinolin.Olap.Constants
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Controls
Imports Brinolin.OLAP.Helper
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.Helper
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Client.ApplicationHelper
Imports C1.Win.C1FlexGrid

Imports Dundas.Charting.WinControl

Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview

Imports Brinolin.Admin.Registration


Imports Microsoft
Imports System

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Members/Actions"
    ''' <summary>
    ''' Asks the dimension manager's server, database and cube for the levels of the active
    ''' explorer's dimension and hierarchy. It then opens frmLevels modally, with the given text as
    ''' its description. Nothing happens when no explorer is active or no levels come back.
    ''' </summary>
    Private Sub SelectMembersInLevelImpl(ByVal od As OLAPData, ByVal text As String)
        Try
            Dim active As DimensionMemberContainer = _frmProject._DimensionManager.ActiveExplorer

            If Not active Is Nothing Then


                Dim levels As ArrayList = GetLevels(_frmProject._DimensionManager.Server, _
                                                _frmProject._DimensionManager.Database, _
                                                _frmProject._DimensionManager.Cube, _
                                                active.Dimension, _
                                                active.Hierarchy)

                ' With Option Strict Off the integer count is used as a Boolean, so any nonzero
                ' count opens the dialog.
                If levels.Count Then
                    Dim f As New frmLevels(od, active.Dimension, active.Hierarchy, levels)
                    f.DescriptionPanel.Description = text
                    f.ShowDialog()
                End If

            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies a whole level of members to the dimension selected in the explorer. It guards first,
    ''' converts a hand-written MDX query if needed, and then passes the same OLAPData to the
    ''' implementation as both source and target. Afterwards it clears the explorer's pending
    ''' selection, refreshes the explorer and re-runs the report query.
    ''' </summary>
    Public Sub SelectMembersInCurrentLevel()
        Try
            Dim r As Report = _frmProject.reportContainer.SelectedReport
            Dim od As OlapData = r.OlapDataContainer.Content.olapdata
            Dim active As DimensionMemberContainer = _frmProject._DimensionManager.ActiveExplorer
            If active Is Nothing Then Exit Sub
            ' Stops when the active dimension is not part of the report's query and the explorer
            ' holds no pending selection, because then the implementation has no level to work
            ' from. Both operands of And are always evaluated.
            If Not od.DimensionList.ExistsDimension(active.Dimension, active.Hierarchy) And Not active.IsDirty Then Exit Sub

            ' The Measures dimension is refused with an information box, and the query is left
            ' untouched.
            If active.Dimension = "Measures" Then
                MessageBox.Show("You are not allowed to perform this action when the 'Measures' dimension is selected.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' A query typed by hand as MDX must first be converted back into structured form,
            ' since the level change works on the dimension list. If ConvertManualQuery returns
            ' False, the action ends and the manual query stays as it was. On success the data is
            ' fetched again before continuing.
            If od.UserMDX = True Then
                If ConvertManualQuery(od) Then
                    od.UserMDX = False
                    r.OlapDataContainer.Content.GetOLAPData()
                Else
                    Exit Sub
                End If
            End If

            If Not active Is Nothing Then
                ' Reads the OLAPData from the selected report again, so the following call works
                ' on whatever object the container holds after the fetch above.
                od = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
                SelectMembersInCurrentLevelImpl(od, od, active.Dimension, active.Hierarchy)
                ' Clearing IsDirty means the next call takes the level from the query result
                ' instead of from this explorer selection, because the implementation branches on
                ' this flag.
                active.IsDirty = False
                active.Refresh()
                _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.GetOLAPData()
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Finds a level depth and then has odChange add all members at that depth for the dimension.
    ''' The depth comes from one of two places. If the explorer has no pending selection, it is the
    ''' first member returned by a query limited to this dimension. Otherwise it is the first member
    ''' set the explorer reports as selected. Only element 0 of the list is used.
    ''' </summary>
    Private Sub SelectMembersInCurrentLevelImpl(ByVal odMembers As OLAPData, ByVal odChange As OLAPData, ByVal dimension As String, ByVal hierarchy As String)
        Try
            Dim cs As Cellset
            Dim dc As DimensionContainer
            Dim dimensionInProject As DimensionMemberContainer = _frmProject._DimensionManager.GetDimension(dimension, hierarchy)
            ' If odMembers does not yet contain the dimension, the active explorer's dimension is
            ' added to it as a slicer. dimensionInProject is switched to that explorer, so the
            ' dirty check below reads the explorer that supplied the dimension.
            dc = odMembers.DimensionList.GetDimension(dimension, hierarchy)
            If dc Is Nothing Then
                dimensionInProject = _frmProject._DimensionManager.ActiveExplorer
                If Not dimensionInProject Is Nothing Then
                    dc = odMembers.DimensionList.Add(dimensionInProject.Dimension, dimensionInProject.Hierarchy, DimensionContainer.DimensionType.Slicer)
                End If
            End If

            Dim mdxList As MDXList
            ' Not dirty: a copy of the data is reduced to this one dimension and queried, so the
            ' caller's query is not changed. The first member on axis 0 supplies the unique name
            ' and the depth. For example, a first member at LevelDepth 2 gives a single set with
            ' depth 2, and all members at depth 2 are then added.
            If Not dimensionInProject.IsDirty Then
                Dim odTemp As OLAPData = odMembers.GetOLAPDataCopy
                odTemp.KeepDimension(dimension, hierarchy)
                cs = MDXBuilder.GETOLAPData(odTemp, True)
                mdxList = New MDXList
                Dim firstMember As ADOMD.Member = cs.Axes(0).Positions(0).Members(0)
                Dim um As String = firstMember.UniqueName
                Dim ld As Integer = firstMember.LevelDepth
                mdxList.Add(New MDXSet(um, um, OLAPConstants.DrillAction.DrillDown, ld))
            Else
                mdxList = dimensionInProject.GetSelectedMembers
            End If

            ' An empty selection leaves the query unchanged.
            If mdxList.Count = 0 Then
                Exit Sub
            End If

            ' Wel een Selected member gevonden, op nivo van dat Lid gaan drillen
            Dim ms As MDXSet = CType(mdxList(0), MDXSet)
            ' Om te voorkomen dat in de Temp Ode gedoubled wordt.
            ' Moet eigenlijk Remove-method hebben zie verderop.
            dc.MDXList.Clear()
            ' The dimension name comes from the parameter, but the hierarchy comes from the
            ' container found or added above. The container's list was cleared just before this
            ' call, so the new level replaces the old member sets instead of joining them.
            odChange.AddAllMembersInLevel(dimension, dc.Hierarchy, ms.LevelDepth)

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "File Actions"

    ''' <summary>
    ''' The project's dirty flag is cleared only after Save returns without an exception. If Save
    ''' fails, the project still counts as unsaved.
    ''' </summary>
    Private Sub SaveProjectImpl(ByVal file As String)
        Try
            Project.Save(file)
            If Not _frmProject Is Nothing Then
                _frmProject.IsDirty = False
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Menu's"
    ''' <summary>
    ''' Recurses through the tree. Items that have children are treated as containers, and only
    ''' leaves are bound to this form. The text-derived name is handed to the item in two ways:
    ''' stored in Method and passed to SetMethod. Renaming a menu caption therefore changes which
    ''' method it binds to.
    ''' </summary>
    Private Sub SetMetadataForMenuitems(ByVal mnuItemCollection As Menu.MenuItemCollection)
        Dim mnuItem As OLAPMenuitem
        Dim methodName As String
        Try
            For Each mnuItem In mnuItemCollection
                ' A nonzero child count counts as True under Option Strict Off.
                If mnuItem.MenuItems.Count Then
                    SetMetadataForMenuitems(mnuItem.MenuItems)
                Else
                    mnuItem.Instance = Me
                    methodName = GetMethodName(mnuItem)
                    mnuItem.Method = methodName
                    mnuItem.SetMethod(methodName)
                End If
            Next
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes spaces and dots from the caption, so "Save Project As..." becomes "SaveProjectAs"
    ''' and "Connect To Olap Server..." becomes "ConnectToOlapServer". Other characters are left as
    ''' they are.
    ''' </summary>
    Private Function GetMethodName(ByVal mnuItem As OLAPMenuitem) As String
        Try
            Dim s As String = mnuItem.Text
            s = s.Replace(" ", "")
            s = s.Replace(".", "")

            Return s
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Each Create call appends to mnuMain, so this call order sets the left-to-right order of the
    ''' menus on the bar. An exception here stops the menus that follow from being built.
    ''' </summary>
    Private Sub CreateMenu()
        Try
            CreateFileMenu()
            CreateEditMenu()
            CreateViewMenu()
            CreateNavigationMenu()
            CreateDimensionManagerMenu()
            CreateReportMenu()
            CreateToolsMenu()
            CreateSpecificMenu()
            CreateCalculationMenu()
            CreateWindowMenu()
            CreateHelpMenu()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the view-specific menus: spreadsheet, chart, treemap, gauge and perspective chart. Each
    ''' parent is kept in a form field so other code can enable or show it for the active view.
    ''' Spreadsheet, Chart, Gauge and Perspective Chart start disabled, while Treemap starts hidden.
    ''' </summary>
    Private Sub CreateSpecificMenu()
        Dim mnuSub As OLAPMenuitem
        Dim mnuDirty As OLAPMenuitem
        Try
            mnuDirty = New OLAPMenuitem("&Spreadsheet", False)
            mnuDirty.Enabled = False
            _mnuSpreadsheet = mnuDirty
            mnuMain.MenuItems.Add(mnuDirty)

            mnuSub = New OLAPMenuitem("Show Bar Chart", True)
            mnuDirty.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("Show Percentage Figures", True)
            mnuDirty.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("Show Only Last Dimension", True)
            mnuDirty.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("-", True)
            mnuDirty.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("Spreadsheet Options...", True)
            mnuDirty.MenuItems.Add(mnuSub)



            ' Menu for Charting
            mnuDirty = New OLAPMenuitem("&Chart", False)
            mnuDirty.Enabled = False
            _mnuChart = mnuDirty
            mnuMain.MenuItems.Add(mnuDirty)

            mnuSub = New OLAPMenuitem("Chart Type", True)
            mnuDirty.MenuItems.Add(mnuSub)

            Dim mnuSubsub As OLAPMenuitem
            Dim s As String
            ' Adds one item for each name in the SeriesChartType enum, captioned as the name plus
            ' " Chart". Both handlers strip " Chart" and parse the rest back into the enum. For
            ' example, the name "Line" gives "Line Chart", which parses back to
            ' SeriesChartType.Line. The caption format and the handlers must therefore stay in
            ' step.
            Dim strChartTypes As String() = System.Enum.GetNames(GetType(SeriesChartType))
            Dim i As Integer
            For i = 0 To strChartTypes.Length - 1
                s = CType(strChartTypes.GetValue(i), String)
                mnuSubsub = New OLAPMenuitem(s & " Chart", True)
                AddHandler mnuSubsub.Click, New EventHandler(AddressOf mnuitemChartType)
                AddHandler mnuSubsub.CheckedEvent, New CustomMenuItem.CheckedEventEventHandler(AddressOf mnuChartTypeChecked)
                mnuSub.MenuItems.Add(mnuSubsub)

            Next

            mnuSub = New OLAPMenuitem("-", True)
            mnuDirty.MenuItems.Add(mnuSub)

            ' The extra arguments pass this form and a MethodInfo looked up by name through
            ' reflection. GetMethod finds only public methods and returns Nothing when the name
            ' does not match, so these strings must match public members of the form exactly.
            mnuSub = New OLAPMenuitem("Show In Primary YAxis", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("Show In Secondary YAxis", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("-", True)
            mnuDirty.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("Save Chart To Image...", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("-", True)
            mnuDirty.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("Chart Sum Styles...", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("-", True)
            mnuDirty.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("Chart Options...", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)

            ' Menu for Treemap
            mnuDirty = New OLAPMenuitem("Tree&map", False)
            ' The Treemap parent is hidden instead of disabled, so it does not show on the bar
            ' until other code makes it visible.
            mnuDirty.Visible = False
            _mnuTreemap = mnuDirty
            mnuMain.MenuItems.Add(mnuDirty)

            ' Options
            mnuSub = New OLAPMenuitem("Options...", True)
            mnuDirty.MenuItems.Add(mnuSub)


            ' New Menu for Gauge
            mnuDirty = New OLAPMenuitem("&Gauge", False)
            ' The Gauge parent is registered with Ctrl+G and kept visible, but it starts disabled
            ' like the other view menus.
            mnuDirty.Shortcut = Shortcut.CtrlG
            mnuDirty.ShowShortcut = True
            _mnuGauge = mnuDirty
            mnuDirty.Visible = True
            mnuDirty.Enabled = False
            mnuMain.MenuItems.Add(mnuDirty)

            ' Options
            mnuSub = New OLAPMenuitem("Gauge Options...", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)

            ' New menu for Perspective Charting

            mnuDirty = New OLAPMenuitem("&Perspective Chart", False)
            ' The Perspective Chart parent starts disabled and explicitly has no shortcut. The
            ' quadrant, zoom and "None" items below all share the same data-retrieved predicate.
            mnuDirty.Enabled = False
            mnuDirty.Shortcut = Shortcut.None
            mnuDirty.ShowShortcut = True
            _mnuPerspectiveChart = mnuDirty
            mnuMain.MenuItems.Add(mnuDirty)



            ' Add Correlation Line
            mnuSub = New OLAPMenuitem("Add Correlation Line", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)


            ' Remove Correlation Line
            mnuSub = New OLAPMenuitem("Remove Correlation Line", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))

            mnuDirty.MenuItems.Add(mnuSub)

            ' -
            mnuSub = New OLAPMenuitem("-", True)
            mnuDirty.MenuItems.Add(mnuSub)

            ' Transpose Chart
            mnuSub = New OLAPMenuitem("Transpose Chart", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)

            ' -
            mnuSub = New OLAPMenuitem("-", True)
            mnuDirty.MenuItems.Add(mnuSub)

            ' Show in First Quadrant
            mnuSub = New OLAPMenuitem("First Quadrant", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)


            ' Show in Second Quadrant
            mnuSub = New OLAPMenuitem("Second Quadrant", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)


            ' Show in Third Quadrant
            mnuSub = New OLAPMenuitem("Third Quadrant", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)


            ' Show in Fourth Quadrant
            mnuSub = New OLAPMenuitem("Fourth Quadrant", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)

            ' Show Selected Points (deselect all other)
            mnuSub = New OLAPMenuitem("Zoom Area", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)

            ' Show None
            mnuSub = New OLAPMenuitem("None", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)

            ' -
            mnuSub = New OLAPMenuitem("-", True)
            mnuDirty.MenuItems.Add(mnuSub)

            ' Save Chart To Image
            mnuSub = New OLAPMenuitem("Save Chart To Image...", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            mnuDirty.MenuItems.Add(mnuSub)

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Answers an item's checked query by comparing the chart type parsed from its caption with the
    ''' type of the selected chart. Only the matching item reports checked. This handler wraps
    ''' errors in an ApplicationException and rethrows them, so a failing cast reaches whoever
    ''' raised the event. That cast fails, for instance, when the selected item is not an OLAPChart.
    ''' </summary>
    Private Sub mnuChartTypeChecked(ByVal sender As Object, ByVal e As Brinolin.GUI.Controls.CheckedEventArgs)
        Try
            Dim ct As SeriesChartType = CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.SelectedItem, OLAPChart).GetChartType
            Dim menu As OLAPMenuitem = CType(sender, OLAPMenuitem)
            Dim v As String = menu.Text
            v = v.Replace(" Chart", "")
            Dim mct As SeriesChartType = CType(System.Enum.Parse(GetType(SeriesChartType), v), SeriesChartType)
            If mct = ct Then
                e.Checked = True
            Else
                e.Checked = False
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Converts the clicked caption back into a SeriesChartType, using the same " Chart" stripping
    ''' as the checked handler. It applies the result to the chart that is currently selected in the
    ''' report.
    ''' </summary>
    Private Sub mnuitemChartType(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim menu As OLAPMenuitem = CType(sender, OLAPMenuitem)
            Dim v As String = menu.Text
            v = v.Replace(" Chart", "")
            Dim type As SeriesChartType = CType(System.Enum.Parse(GetType(SeriesChartType), v), SeriesChartType)
            CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.SelectedItem, OLAPChart).SetChartType(type)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the File menu. Its items are tied to predicates by group: project open or close while
    ''' presentation mode is off, saving when a report exists, server commands when a project is
    ''' open, and printing when the selected report is a data consumer. Icons are taken from imgList
    ''' by position, so reordering that image list changes the icons.
    ''' </summary>
    Private Sub CreateFileMenu()
        Try
            Dim mnuParent As New OLAPMenuitem("&File", False)
            mnuMain.MenuItems.Add(mnuParent)
            Dim mnuSub As OLAPMenuitem

            mnuSub = New OLAPMenuitem("New Project", True, Me, Me.GetType.GetMethod("IsPresentationModeNotActivated"))
            mnuSub.Shortcut = Shortcut.CtrlN
            mnuSub.Image = imgList.Images(34)
            mnuParent.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("Open Project...", True, Me, Me.GetType.GetMethod("IsPresentationModeNotActivated"))
            mnuSub.Shortcut = Shortcut.CtrlO
            mnuSub.ShowShortcut = True
            mnuSub.Image = imgList.Images(32)
            mnuParent.MenuItems.Add(mnuSub)

            ' Close Project
            mnuSub = New OLAPMenuitem("Close Project", True, Me, Me.GetType.GetMethod("IsPresentationModeNotActivated"))
            mnuParent.MenuItems.Add(mnuSub)
            mnuSub = New OLAPMenuitem("-", True)
            mnuParent.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("Save Project", True, Me, Me.GetType.GetMethod("ExistsReport"))
            mnuSub.Shortcut = Shortcut.CtrlS
            mnuSub.Image = imgList.Images(43)
            mnuParent.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("Save Project As...", True, Me, Me.GetType.GetMethod("ExistsReport"))
            mnuParent.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("-", True)
            mnuParent.MenuItems.Add(mnuSub)

            ' Connect/Disconnect Olap Server
            mnuSub = New OLAPMenuitem("Connect To Olap Server...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            mnuParent.MenuItems.Add(mnuSub)
            mnuSub = New OLAPMenuitem("Disconnect Olap Server...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            mnuParent.MenuItems.Add(mnuSub)
            mnuSub = New OLAPMenuitem("Refresh Olap Servers", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            mnuParent.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("-", True)
            mnuParent.MenuItems.Add(mnuSub)

            ' Print
            mnuSub = New OLAPMenuitem("Page Setup...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuParent.MenuItems.Add(mnuSub)
            mnuSub = New OLAPMenuitem("Print Preview", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuParent.MenuItems.Add(mnuSub)
            mnuSub = New OLAPMenuitem("Print...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            mnuSub.Shortcut = Shortcut.CtrlP
            mnuSub.Image = imgList.Images(25)
            mnuParent.MenuItems.Add(mnuSub)

            ' Most recent seperator.
            mnuSub = New OLAPMenuitem("-", True)
            mnuParent.MenuItems.Add(mnuSub)

            mnuSub = New OLAPMenuitem("Recent Projects", True, Me, Me.GetType.GetMethod("IsPresentationModeNotActivated"))
            mnuParent.MenuItems.Add(mnuSub)

            ' The Recent Projects item is kept in a field so its submenu can be rebuilt later. It
            ' is filled right away from the stored project list.
            Me._mnuRecentProjects = mnuSub

            CreateProjectMenu(mnuSub)
            ' Last separator

            mnuSub = New OLAPMenuitem("-", True)
            mnuParent.MenuItems.Add(mnuSub)
            ' Exit is built without a predicate argument, unlike the other File items.
            mnuSub = New OLAPMenuitem("Exit", True)
            mnuSub.Image = imgList.Images(35)
            mnuParent.MenuItems.Add(mnuSub)

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a submenu from the project list in the application settings. It clears the submenu,
    ''' adds one item for each path that exists on disk, and skips a path already present under an
    ''' exact, case-sensitive text match. A path whose file is missing is removed from the settings
    ''' and gets no item.
    ''' </summary>
    Private Sub CreateProjectMenu(ByVal mnuItem As OLAPMenuitem)
        Try
            Dim al As ArrayList = AppSettings.GetProjectList

            Dim mnuAdd As OLAPMenuitem
            Dim p As String
            Dim b As Boolean
            mnuItem.MenuItems.Clear()
            For Each p In al

                If IO.File.Exists(p) Then
                    b = False
                    For Each mnuAdd In mnuItem.MenuItems
                        If p.Equals(mnuAdd.Text) Then
                            b = True
                            Exit For
                        End If
                    Next
                    If Not b Then
                        mnuAdd = New OLAPMenuitem(p, True)
                        mnuItem.MenuItems.Add(mnuAdd)
                        ' The item caption is the full path, and the click handler reads it back
                        ' from the sender's text to open the project.
                        AddHandler mnuAdd.Click, AddressOf mnuProject_Click
                    End If
                Else
                    AppSettings.RemoveProject(p)
                End If
            Next
            ' Enabling depends on the count of the list read at the start of the method, not on
            ' the number of items added.
            If al.Count = 0 Then
                mnuItem.Enabled = False
            Else
                mnuItem.Enabled = True
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the current project first. Cancel from that step keeps the current project. Otherwise
    ''' a new project window is created as an MDI child, shown, and given its Closing handler before
    ''' the path from the clicked caption is opened. The sender is read late-bound, which Option
    ''' Strict Off allows. The toolbar is refreshed in both cases, and the cursor is restored in
    ''' Finally even after an error.
    ''' </summary>
    Private Sub mnuProject_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim result As System.Windows.Forms.DialogResult = CloseProjectImpl()
            If result <> Windows.Forms.DialogResult.Cancel Then
                _frmProject = New frmProject
                _frmProject.MdiParent = Me
                _frmProject.Show()
                AddHandler _frmProject.Closing, AddressOf _frmProject_Closing
                OpenProjectImpl(CType(sender.text, String))
            End If
            RefreshToolbar()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Returns the selected report's own undo state, or False when no report is selected.
    ''' </summary>
    Public Function CanUndo() As Boolean
        Try
            If IsReportSelected() Then
                Dim r As Report = _frmProject.reportContainer.SelectedReport
                Return _frmProject.reportContainer.SelectedReport.CanUndo
            Else
                Return False
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Same rule as CanUndo, but for redo: it defers to the selected report and gives False when
    ''' none is selected.
    ''' </summary>
    Public Function CanRedo() As Boolean
        Try
            Try
                If IsReportSelected() Then
                    Return _frmProject.reportContainer.SelectedReport.CanRedo
                Else
                    Return False
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Function
#End Region

End Class
