' Builds the Report, Calculation, Window and Help menus of the main form's menu bar, and holds the
' handlers that create reports or add the current selection to a report. Most entries are
' OLAPMenuitem objects that get the form and a public method of the form, found by name through
' reflection. Report creation goes through `_frmProject.reportContainer`, and it uses a cube list
' that GetCubes builds from the OLAP browser tree. Both selection handlers first turn a
' hand-written MDX query into a generated one and re-read the data; they stop if that conversion
' fails. Most methods send exceptions to `ClientHelper.HandleException`. Some creation methods
' call DeleteReportImpl instead, and ChartOptions rethrows.
#Region " Imports "

Imports System.ComponentModel
Imports System.Data.OleDb
Imports ADOMD
Imports System.IO.IsolatedStorage
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1PrintPreview
Imports Microsoft.Win32
Imports System.Runtime.Remoting
Imports System.Web
Imports DundasWinChart
Imports DundasWinGauge
Imports Brinolin.OLAP.Constants.OLAPConstants

Imports Brinolin.XML.Helper
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Controls
Imports Brinolin.OLAP.Helper
Imports Brinolin.General.Attributes
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Client.ClaudiaBrowser
Imports Brinolin.Admin.Registration

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Menu "

    '--------------------------------------------------------------------
    ' Name       : Private Sub CreateReportMenu()
    ' Purpose    : Creates Report-menu with subitems
    '--------------------------------------------------------------------
    Private Sub CreateReportMenu()
        ' Builds the Report menu in a fixed order; the order of the Add calls is the order shown
        ' to the user. Any exception during construction goes to ClientHelper, so the menu may be
        ' left partly built.
        Try
            ' levelMenuitem is used only for the child entries under "Add Selection To New
            ' Report...". menuEntry is reused for every top-level entry of this menu.
            Dim levelMenuitem, menuEntry As OLAPMenuitem

            '~ Report ~'
            '----------'
            Dim reportMenu As OLAPMenuitem = New OLAPMenuitem("&Report", False)
            ' The parent entry is created with False, while every child entry gets True. It is
            ' attached to mnuMain before its children are added, so its place in the menu bar
            ' follows the order in which the Create*Menu methods run.
            mnuMain.MenuItems.Add(reportMenu)

            '~ Retrive Data ~'
            '----------------'
            menuEntry = New OLAPMenuitem("Retrieve Data", True, Me, Me.GetType.GetMethod("IsSelectedReportNotReportDesigner"))
            ' Each entry gets the form and a MethodInfo looked up by name. Type.GetMethod(String)
            ' finds only public methods, so renaming a method such as
            ' IsSelectedReportNotReportDesigner, or making it non-public, makes the lookup return
            ' Nothing.
            menuEntry.Shortcut = Shortcut.F5
            menuEntry.Image = imgList.Images(30)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            ' WinForms menu items with the caption "-" are drawn as separator lines, so these
            ' entries group the commands visually.
            reportMenu.MenuItems.Add(menuEntry)

            '~ New Spreadsheet ~'
            '--------------------'
            menuEntry = New OLAPMenuitem("New Spreadsheet...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            ' Ctrl+R opens a new spreadsheet; no other creation entry in this menu gets a
            ' shortcut.
            menuEntry.Shortcut = Shortcut.CtrlR
            menuEntry.Image = imgList.Images(38)
            reportMenu.MenuItems.Add(menuEntry)

            '~ New Chart ~'
            '--------------'
            menuEntry = New OLAPMenuitem("New Chart...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            menuEntry.Image = imgList.Images(39)
            reportMenu.MenuItems.Add(menuEntry)

            '~ New Perspective Chart ~'
            '--------------------------'
            menuEntry = New OLAPMenuitem("New Perspective Chart...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            menuEntry.Image = imgList.Images(61)
            reportMenu.MenuItems.Add(menuEntry)

            '~ New Gauge ~'
            '--------------'
            menuEntry = New OLAPMenuitem("New Gauge...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            menuEntry.Image = imgList.Images(48)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Reset Report ~'
            '----------------'
            menuEntry = New OLAPMenuitem("Reset Report", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Delete Report ~'
            '------------------'
            menuEntry = New OLAPMenuitem("Delete Report", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            ' Delete Report uses Ctrl+X, which is the usual Cut shortcut, so any later Cut binding
            ' on this form must avoid it.
            menuEntry.Shortcut = Shortcut.CtrlX
            menuEntry.Image = imgList.Images(50)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Move Report ~'
            '----------------'
            menuEntry = New OLAPMenuitem("Move Reports...", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Report Notes... ~'
            '-------------------'
            menuEntry = New OLAPMenuitem("Report Notes...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Member Names ~'
            '-----------------'
            menuEntry = New OLAPMenuitem("Member Names...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Linked Reports... ~'
            '---------------------'
            menuEntry = New OLAPMenuitem("Linked Reports...", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Set Heading... ~'
            '------------------'
            menuEntry = New OLAPMenuitem("Set Heading...", True, Me, Me.GetType.GetMethod("IsReportSelected"))
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Reset Slider Colors ~'
            '------------------------'
            menuEntry = New OLAPMenuitem("Reset Slider Colors", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            reportMenu.MenuItems.Add(menuEntry)

            '~ Slider Options... ~'
            '---------------------'
            menuEntry = New OLAPMenuitem("Slider Options...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Publish Report... ~'
            '---------------------'
            If ApplicationHelper.IsServerApplication Then
                ' Publish Report and its trailing separator are added only when ApplicationHelper
                ' reports a server application, so entry positions after this point differ between
                ' the two kinds of install.
                menuEntry = New OLAPMenuitem("Publish Report...", True, Me, Me.GetType.GetMethod("IsReportSelected"))
                reportMenu.MenuItems.Add(menuEntry)

                '~ Separator ~'
                '-------------'
                menuEntry = New OLAPMenuitem("-", True)
                reportMenu.MenuItems.Add(menuEntry)
            End If


            '~ Add Selection to New Report ~'
            '--------------------------------'
            menuEntry = New OLAPMenuitem("Add Selection To New Report...", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            ' This entry gets its own children below instead of a click action. All four children
            ' share one handler, which uses the child's caption to pick the report type.
            reportMenu.MenuItems.Add(menuEntry)

            ' ~ Chart 
            levelMenuitem = New OLAPMenuitem("Chart", True)
            ' The caption matters: AddSelectionToNewReport removes spaces from it and parses the
            ' result as an OLAPContent name. For example, "Perspective Chart" becomes
            ' "PerspectiveChart".
            AddHandler levelMenuitem.Click, AddressOf AddSelectionToNewReport
            menuEntry.MenuItems.Add(levelMenuitem)

            ' ~ Gauge
            levelMenuitem = New OLAPMenuitem("Gauge", True)
            AddHandler levelMenuitem.Click, AddressOf AddSelectionToNewReport
            menuEntry.MenuItems.Add(levelMenuitem)

            ' ~ Perspective Chart
            levelMenuitem = New OLAPMenuitem("Perspective Chart", True)
            AddHandler levelMenuitem.Click, AddressOf AddSelectionToNewReport
            menuEntry.MenuItems.Add(levelMenuitem)

            ' ~ Spreadsheet
            levelMenuitem = New OLAPMenuitem("Spreadsheet", True)
            AddHandler levelMenuitem.Click, AddressOf AddSelectionToNewReport
            menuEntry.MenuItems.Add(levelMenuitem)

            '~ Add Selection to Report ~'
            '------------------------------'
            menuEntry = New OLAPMenuitem("Add Selection To Report...", True, Me, Me.GetType.GetMethod("IsDataRetrievedInOLAPDataConsumer"))
            ' A reference to this entry is kept in `_mnuItemAddSelectionToReport`. No children are
            ' added to it here, unlike the "new report" entry above.
            _mnuItemAddSelectionToReport = menuEntry
            reportMenu.MenuItems.Add(menuEntry)


            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Drill To Detail ~'
            '--------------------'
            menuEntry = New OLAPMenuitem("Drill To Detail...", True, Me, Me.GetType.GetMethod("IsDataRetrievedInSpreadsheet"))
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            ' ~~~~~~~~~~~~~~~~~~
            ' ~ Begin Writeback
            ' ~~~~~~~~~~~~~~~~~~
            menuEntry = New OLAPMenuitem("Begin Writeback", True, Me, Me.GetType.GetMethod("IsSelectedReportWriteback"))
            reportMenu.MenuItems.Add(menuEntry)

            ' ~~~~~~~~~~~~~~~~~~~~~~~
            ' ~ Commit Writeback
            ' ~~~~~~~~~~~~~~~~~~~~~~~
            menuEntry = New OLAPMenuitem("Commit Writeback", True, Me, Me.GetType.GetMethod("CanCommit"))
            ' Commit Writeback and Cancel Writeback are both tied to CanCommit, so both depend on
            ' the same condition.
            reportMenu.MenuItems.Add(menuEntry)

            ' ~~~~~~~~~~~~~~~~~~~~~~~
            ' ~ Cancel Writeback
            ' ~~~~~~~~~~~~~~~~~~~~~~~
            menuEntry = New OLAPMenuitem("Cancel Writeback", True, Me, Me.GetType.GetMethod("CanCommit"))
            reportMenu.MenuItems.Add(menuEntry)

            ' ~~~~~~~~~~~~~~~~~~~~~~~
            ' ~ Revert to original value
            ' ~~~~~~~~~~~~~~~~~~~~~~~
            menuEntry = New OLAPMenuitem("Revert To Original Value", True, Me, Me.GetType.GetMethod("CanRevertToOriginalValue"))
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Member Properties...~'
            '------------------------'
            menuEntry = New OLAPMenuitem("Member Properties...", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Auto execute ~'
            '-----------------'
            menuEntry = New OLAPMenuitem("Auto Execute", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            reportMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            reportMenu.MenuItems.Add(menuEntry)

            '~ Properties... ~'
            '------------------'
            menuEntry = New OLAPMenuitem("Properties", True, Me, Me.GetType.GetMethod("IsSelectedReportOlapDataConsumer"))
            reportMenu.MenuItems.Add(menuEntry)

        Catch exc As Exception
            ' Any failure while building the menu is reported here; entries added before the
            ' failure stay in place.
            ClientHelper.HandleException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Click handler for the Chart, Gauge, Perspective Chart and Spreadsheet children. It builds a
    ''' new report of the clicked type from the selection in the currently selected report.
    ''' </summary>
    Public Sub AddSelectionToNewReport(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
            Dim contentName As String
            Dim currentData As OLAPData = selectedReport.OlapDataContainer.Content.olapdata

            ' If the current data comes from a user-written MDX query, it must first be converted.
            ' When the conversion succeeds, the flag is cleared and the data is fetched again.
            ' When it fails, the method returns and no report is created.
            If currentData.UserMDX Then
                If ApplicationHelper.ConvertManualQuery(currentData) Then
                    currentData.UserMDX = False
                    selectedReport.OlapDataContainer.Content.GetOLAPData()
                Else
                    Return
                End If
            End If

            ' The caption minus its spaces must match an OLAPContent member exactly. If it does
            ' not, Enum.Parse throws and the handler below reports the error.
            contentName = DirectCast(sender, OLAPMenuitem).Text.Replace(" ", String.Empty)
            _frmProject.reportContainer.AddSelectionToNewReport(System.Enum.Parse(GetType(OLAPContent), contentName))

        Catch exc As Exception
            ClientHelper.HandleException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the selection of the current report to an existing report whose name equals the clicked
    ''' item's caption. It applies the same manual-MDX conversion first as AddSelectionToNewReport.
    ''' </summary>
    Public Sub AddSelectionToReport(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            Dim clickedItem As OLAPMenuitem
            Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
            Dim selectionReport As Report
            Dim currentData As OLAPData = selectedReport.OlapDataContainer.Content.olapdata

            ' Same rule as above: a failed conversion of the hand-written MDX ends the method
            ' before any report is looked up or changed.
            If currentData.UserMDX Then
                If ApplicationHelper.ConvertManualQuery(currentData) Then
                    currentData.UserMDX = False
                    selectedReport.OlapDataContainer.Content.GetOLAPData()
                Else
                    Return
                End If
            End If

            clickedItem = DirectCast(sender, OLAPMenuitem)
            ' The clicked item's caption is used as the report name, so the caption must match the
            ' target report's name for FindReport to locate it.
            selectionReport = _frmProject.reportContainer.FindReport(clickedItem.Text)
            _frmProject.reportContainer.AddSelectionToReport(selectionReport)

        Catch exc As Exception
            ClientHelper.HandleException(exc)
        End Try

    End Sub

    ''' <summary>
    ''' Creates a new Database Table.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub NewDatabaseTable()
        MessageBox.Show("This feature will be implemented in Beta 2.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Creates a new Data Mining-model.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub NewDataMining()
        MessageBox.Show("This feature will be implemented in Beta 2.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Shows the IntelliSelect dialog for the measures of the selected report.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub IntelliSelect()
        ' Reads the members of the "Measures" level for the selected report's data, then opens the
        ' IntelliSelect dialog with the dimension manager's current settings.
        Try
            Dim measureCellset As ADOMD.Cellset = MDXBuilder.GetMembersInLevel(CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata, OLAPData), "Measures", String.Empty, 0)
            Dim list As ArrayList = New ArrayList
            ' Each position on axis 0 holds one measure; the unique name of its first member is
            ' taken. For example, three measures give three positions and three names in the list.
            For counter As Integer = 0 To measureCellset.Axes(0).Positions.Count - 1
                list.Add(measureCellset.Axes(0).Positions(counter).Members(0).UniqueName)
            Next
            ' The dialog gets the dimension manager and the measure names, then four settings
            ' copied from the manager before it is shown modally.
            Dim IntelliSelectForm As New frmIntelliSelect(_frmProject._DimensionManager, list)
            IntelliSelectForm.KeepMembers = _frmProject._DimensionManager.KeepMembersWithData
            IntelliSelectForm.ColorMembers = _frmProject._DimensionManager.MarkMembersWithData
            IntelliSelectForm.MemberColor = _frmProject._DimensionManager.ColorMemberWithData
            IntelliSelectForm.MeasureFilter = _frmProject._DimensionManager.IntelliSelectMeasure
            IntelliSelectForm.ShowDialog()
            ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is
            ' disposed here explicitly.
            IntelliSelectForm.Dispose()
        Catch exc As Exception

            ClientHelper.HandleException(exc)

        End Try
    End Sub

    ''' <summary>
    ''' Adds a new Calculation-function.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub NewFunction()
        ' Adds a new function to the project's function tree; a failure is shown through
        ' ClientHelper.
        Try
            ' ~ New Calculation ~ '
            '---------------------'
            _frmProject.MyFunctionsTree.AddFunction()

        Catch exc As Exception
            ClientHelper.HandleException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Finds a top-level menu entry by exact caption match and returns the first match, or Nothing
    ''' if there is none. Captions include the ampersand marker, so "&amp;Report" matches and
    ''' "Report" does not.
    ''' </summary>
    Public Function FindMainMenuItem(ByVal text) As OLAPMenuitem
        Dim currentItem As OLAPMenuitem = Nothing
        Dim found As Boolean = False
        Dim enumer As IEnumerator
        Try
            ' Only the direct children of mnuMain are searched; nested entries are never reached.
            ' Each item is treated as an OLAPMenuitem.
            enumer = mnuMain.MenuItems.GetEnumerator
            While enumer.MoveNext
                currentItem = enumer.Current
                ' The comparison is an exact text match, so differences in case or in the "&"
                ' marker cause a miss.
                If currentItem.Text = text Then
                    found = True
                    Exit While
                End If
            End While

            If found Then
                Return currentItem
            End If
            ' Reached when the loop ends without a match, including when the menu bar is empty.
            Return Nothing
        Catch exc As Exception

            ' After an exception is reported, the function ends without a Return and so gives
            ' Nothing to the caller.
            ClientHelper.HandleException(exc)

        End Try
    End Function

    Public Sub NewReportDesigner()
        Try
        Catch exc As Exception

            DeleteReportImpl()

        End Try

    End Sub

    Public Sub NewTreeMap()
        Try
            ' ~ New Tree Map ~ '
            '------------------'
            _frmProject.reportContainer.AddReport(GetCubes, OLAPContent.TreeMap)

            ' AddReport may leave no report selected, so Refresh is called only when one is. The
            ' same guard appears in every New* creation method below.
            If Not _frmProject.reportContainer.SelectedReport Is Nothing Then
                _frmProject.reportContainer.SelectedReport.Refresh()
            End If
        Catch exc As Exception
            ClientHelper.HandleException(exc)
        End Try
    End Sub

    Public Sub NewGauge()
        Try
            ' ~ New Gauge ~ '
            '---------------'
            _frmProject.reportContainer.AddReport(GetCubes, OLAPContent.Gauge)

            If Not _frmProject.reportContainer.SelectedReport Is Nothing Then
                _frmProject.reportContainer.SelectedReport.Refresh()
            End If
        Catch exc As Exception
            ClientHelper.HandleException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a chart report from the cubes in the OLAP browser and refreshes it if it became the
    ''' selected report.
    ''' </summary>
    Public Sub NewChart()
        Try
            ' ~ New Chart ~ '
            '---------------'
            _frmProject.reportContainer.AddReport(GetCubes, OLAPContent.Chart)

            If Not _frmProject.reportContainer.SelectedReport Is Nothing Then
                _frmProject.reportContainer.SelectedReport.Refresh()

            End If

        Catch exc As Exception

            ' Unlike NewTreeMap and NewGauge, a failure here calls DeleteReportImpl instead of
            ' reporting the exception through ClientHelper.
            DeleteReportImpl()

        End Try
    End Sub

    Public Sub NewPerspectiveChart()
        Try
            ' ~ New Perspective Chart ~ '
            '---------------------------'
            _frmProject.reportContainer.AddReport(GetCubes, OLAPContent.PerspectiveChart)

            If Not _frmProject.reportContainer.SelectedReport Is Nothing Then
                _frmProject.reportContainer.SelectedReport.Refresh()

            End If

        Catch exc As Exception

            DeleteReportImpl()

        End Try
    End Sub

    ''' <summary>
    ''' Turns the cube nodes from the OLAP browser into Cube objects for AddReport. Each Cube gets
    ''' the grandparent node's text, the parent's text, the node's own text and the grandparent's
    ''' OlapProvider.
    ''' </summary>
    Public Function GetCubes() As ArrayList

        Try


            Dim cubeNode As OLAPNode
            Dim cubeItem As Cube
            Dim cubes As ArrayList = New ArrayList
            Dim list As ArrayList = _frmProject.olapBrowser.GetCubes()

            For Each cubeNode In list

                ' Each cube node is assumed to sit two levels below an OLAPNode that carries the
                ' provider. A node without a parent or grandparent causes an exception here.
                cubeItem = New Cube(cubeNode.Parent.Parent.Text, cubeNode.Parent.Text, cubeNode.Text, CType(cubeNode.Parent.Parent, OLAPNode).OlapProvider)
                cubes.Add(cubeItem)

            Next

            Return cubes

        Catch exc As Exception
            ' On failure the exception is reported and the function returns Nothing, which callers
            ' then pass on to AddReport.
            ClientHelper.HandleException(exc)
        End Try

    End Function

    ''' <summary>
    ''' Creates a spreadsheet report. Unlike the other New* methods, it checks IsProjectOpen itself,
    ''' because it can be called apart from the menu entry's own check.
    ''' </summary>
    Public Sub NewSpreadsheet()

        Try

            ' When no project is open, nothing happens and nothing is reported.
            If IsProjectOpen() Then
                ' ~ New Spreadsheet ~ '
                '---------------------'
                _frmProject.reportContainer.AddReport(GetCubes, OLAPContent.Spreadsheet)

                If Not _frmProject.reportContainer.SelectedReport Is Nothing Then
                    _frmProject.reportContainer.SelectedReport.Refresh()

                End If
            End If

        Catch exc As Exception

            ' As in NewChart, a failure goes to DeleteReportImpl instead of ClientHelper.
            DeleteReportImpl()

        End Try
    End Sub

    Private Sub CreateCalculationMenu()
        Try
            Dim menuEntry As OLAPMenuitem

            '~ Calculation ~'
            '----------------
            Dim calculationMenu As OLAPMenuitem = New OLAPMenuitem("&Calculation", False)
            ' Builds the Calculation menu. The arithmetic and report-function entries are tied to
            ' IsReportCalculable. The function and category management entries are tied to
            ' IsProjectOpen.
            mnuMain.MenuItems.Add(calculationMenu)

            '~ Add ~'
            '----------------
            menuEntry = New OLAPMenuitem("Add...", True, Me, Me.GetType.GetMethod("IsReportCalculable"))
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Subtract ~'
            '----------------
            menuEntry = New OLAPMenuitem("Subtract...", True, Me, Me.GetType.GetMethod("IsReportCalculable"))
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Multiply ~'
            '------------------
            menuEntry = New OLAPMenuitem("Multiply...", True, Me, Me.GetType.GetMethod("IsReportCalculable"))
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Divide ~'
            '----------------
            menuEntry = New OLAPMenuitem("Divide...", True, Me, Me.GetType.GetMethod("IsReportCalculable"))
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Percent ~'
            '----------------
            menuEntry = New OLAPMenuitem("Percent...", True, Me, Me.GetType.GetMethod("IsReportCalculable"))
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '--------------
            menuEntry = New OLAPMenuitem("-", True)
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Add Function to Report ~'
            '----------------------------
            menuEntry = New OLAPMenuitem("Add Function To Report...", True, Me, Me.GetType.GetMethod("IsReportCalculable"))
            ' The image indexes refer to positions in imgList, so reordering that list changes the
            ' icons shown here.
            menuEntry.Image = imgList.Images(54)
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Remove Function from Report ~'
            '----------------------------------
            menuEntry = New OLAPMenuitem("Remove Function From Report...", True, Me, Me.GetType.GetMethod("IsReportCalculable"))
            menuEntry.Image = imgList.Images(55)
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Edit Function in Report ~'
            '------------------------------
            menuEntry = New OLAPMenuitem("Edit Function In Report...", True, Me, Me.GetType.GetMethod("IsReportCalculable"))

            calculationMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            calculationMenu.MenuItems.Add(menuEntry)

            '~ New Function... ~'
            '-----------------'
            menuEntry = New OLAPMenuitem("New Function...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Edit Function... ~'
            '-----------------'
            menuEntry = New OLAPMenuitem("Edit Function...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Delete Function... ~'
            '-----------------'
            menuEntry = New OLAPMenuitem("Delete Function...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Move Functions... ~'
            '-----------------'
            menuEntry = New OLAPMenuitem("Move Functions...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            calculationMenu.MenuItems.Add(menuEntry)

            '~ New Function Category... ~'
            '--------------------------------
            menuEntry = New OLAPMenuitem("New Function Category...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            menuEntry.Image = imgList.Images(56)
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Edit Function Category... ~'
            '--------------------------------'
            menuEntry = New OLAPMenuitem("Edit Function Category...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            menuEntry.Image = imgList.Images(58)
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Delete Function Category... ~'
            '--------------------------------'
            menuEntry = New OLAPMenuitem("Delete Function Category...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            menuEntry.Image = imgList.Images(57)
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            calculationMenu.MenuItems.Add(menuEntry)

            '~ Import Functions... ~'
            '------------------------'
            menuEntry = New OLAPMenuitem("Import Functions...", True, Me, Me.GetType.GetMethod("IsProjectOpen"))
            calculationMenu.MenuItems.Add(menuEntry)
        Catch exc As Exception
            ClientHelper.HandleException(exc)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the Chart Options Dialog.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChartOptions()
        Try
            ' Works only when the selected report's content is an OLAPChart; any other content
            ' type makes DirectCast throw.
            DirectCast(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, OLAPChart).ShowChartOptions()
        Catch exc As Exception
            ' Unlike the other handlers, the error is wrapped in an ApplicationException that
            ' keeps the original as InnerException and is rethrown, so the caller must handle it.
            Throw New System.ApplicationException(exc.Message, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the Window-menu
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateWindowMenu()
        Try
            Dim windowMenu As OLAPMenuitem
            windowMenu = New OLAPMenuitem("&Window", False)
            ' The Window menu is added disabled and without any items.
            windowMenu.Enabled = False
            mnuMain.MenuItems.Add(windowMenu)
        Catch exc As Exception
            ClientHelper.HandleException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the Help menu. Its entries get only a caption, with no form or method lookup as the
    ''' report entries get.
    ''' </summary>
    Private Sub CreateHelpMenu()
        Try
            Dim menuEntry, subMenu As OLAPMenuitem

            '~ Help ~'
            '---------'
            Dim helpMenu As OLAPMenuitem = New OLAPMenuitem("&Help", False)
            mnuMain.MenuItems.Add(helpMenu)

            '~ About Claudia Win 2005 ~'
            '--------------------------------'
            menuEntry = New OLAPMenuitem("About Claudia Win 2005", True)
            helpMenu.MenuItems.Add(menuEntry)


            '~ Claudia Help ~'
            '--------------------------------'
            menuEntry = New OLAPMenuitem("Help", True)

            menuEntry.Image = imgList.Images(37)

            helpMenu.MenuItems.Add(menuEntry)

            ' "Help" gets language children, English and Swedish, so the choice is made from a
            ' submenu.
            subMenu = New OLAPMenuitem("English", True)
            menuEntry.MenuItems.Add(subMenu)

            subMenu = New OLAPMenuitem("Swedish", True)
            menuEntry.MenuItems.Add(subMenu)

            '~ Separator ~'
            '-------------'
            menuEntry = New OLAPMenuitem("-", True)
            helpMenu.MenuItems.Add(menuEntry)


            '~ Education Movie ~'
            '----------------------'
            menuEntry = New OLAPMenuitem("Education Movie", True)
            helpMenu.MenuItems.Add(menuEntry)


        Catch exc As Exception
            ClientHelper.HandleException(exc)
        End Try
    End Sub

#End Region

End Class
