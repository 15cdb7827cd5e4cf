' Wires the project form's menus, tabs, printing and docked user forms together as event handlers.
' Context menus are built each time they are shown: tab pages plus Menu and Close entries for
' presentation mode, one entry per report for the report title bar, and dimension groups for the
' layout manager. Check marks are worked out when asked, by comparing each item with the current
' selection. A per-sheet list of presentation images follows tab page add, remove and rename
' events, matched by the sheet's text. Most handlers pass exceptions to
' ClientHelper.HandleException rather than rethrowing.
Option Explicit On 

Imports System.Data.OleDb
Imports System.ComponentModel

Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Vbe.Interop


Imports Brinolin.OLAP.Controls
Imports Brinolin.OLAP.Constants.OLAPConstants
Imports Brinolin.OLAP.Data
Imports System.Web
Imports Brinolin.XML.Helper
Imports Brinolin.GUI.Controls

Imports Brinolin.Admin.Registration

Partial Public Class frmProject
    Inherits System.Windows.Forms.Form

#Region "Class level variables."

#End Region

#Region "MenuItem checked events"

    ''' <summary>
    ''' Sets a chart-type menu item's check mark by turning its caption into a SeriesChartType
    ''' member name and comparing it with the chart's current type. For example, the caption "Column
    ''' Chart" becomes "Column" before parsing.
    ''' </summary>
    Private Sub mnuChartTypeChecked(ByVal sender As Object, ByVal e As Brinolin.GUI.Controls.CheckedEventArgs)

        Try
            Dim currentChartType As Dundas.Charting.WinControl.SeriesChartType
            currentChartType = _intelliChart.GetChartType

            Dim mnuChartItem As OLAPMenuitem
            Dim mnuType As Dundas.Charting.WinControl.SeriesChartType
            mnuChartItem = CType(sender, OLAPMenuitem)
            Dim strType As String
            strType = mnuChartItem.Text
            ' Only " Chart" is removed, so the rest of the caption must match an enum member name
            ' exactly; Enum.Parse here is case-sensitive and throws on an unknown name.
            strType = strType.Replace(" Chart", "")
            mnuType = CType([Enum].Parse(GetType(Dundas.Charting.WinControl.SeriesChartType), strType), Dundas.Charting.WinControl.SeriesChartType)
            If mnuType = currentChartType Then
                e.Checked = True
            Else
                e.Checked = False
            End If
        Catch ex As Exception
            ' Unlike most handlers here, a failure goes back to the menu control as an
            ' ApplicationException, with the original kept as the inner exception.
            Throw (New ApplicationException(ex.Message, ex))
        End Try

    End Sub
#End Region

#Region "Class level events of the Claudia components."
    ''' <summary>
    ''' Gives the math evaluator the server, connection, database and cube, taken from the first
    ''' node at each of the first three levels of the OLAP browser tree. Computing is cancelled as
    ''' soon as any of those levels is empty.
    ''' </summary>
    Private Sub _mathEvaluator_BeforeComputing(ByVal sender As Object, ByVal e As ComputeEventArgs) Handles _mathEvaluator.BeforeComputing
        Try
            If Me.olapBrowser.Nodes(0).GetNodeCount(False) = 0 Then
                e.Cancel = True
            Else
                Dim olapDataElem As OLAPData
                Dim nodes As TreeNodeCollection
                nodes = Me.olapBrowser.GetServers
                If nodes(0) Is Nothing Then
                    e.Cancel = True
                Else
                    olapDataElem = New OLAPData
                    olapDataElem.Server = nodes(0).Text
                    ' The connection handed over is the result of the node connection's Clone,
                    ' cast to Connection.
                    olapDataElem.Conn = CType(CType(nodes(0), Brinolin.GUI.OLAPControls.OLAPNode).Conn.Clone, Connection)
                    ' Each level is checked before FirstNode is read, because FirstNode of a node
                    ' without children is Nothing and reading its Text would throw.
                    If nodes(0).GetNodeCount(False) = 0 Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    olapDataElem.Database = nodes(0).FirstNode.Text
                    If nodes(0).FirstNode.GetNodeCount(False) = 0 Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    olapDataElem.Cube = nodes(0).FirstNode.FirstNode.Text
                    e.OLAPData = olapDataElem
                End If
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Opens a modeless progress form owned by this form; DoEvents gives it a chance to paint
    ''' before the first page is produced.
    ''' </summary>
    Private Sub _olapPrintingDocument_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles _olapPrintingDocument.BeginPrint

        Try
            _frmPrintPage = New frmPrintPage

            ' This Closing handler keeps the progress form open while printing runs.
            AddHandler _frmPrintPage.Closing, AddressOf frmPrintPage_Closing

            _frmPrintPage.Owner = Me
            _frmPrintPage.Show()
            Application.DoEvents()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Always cancels, so the progress form can only close after EndPrint has detached this
    ''' handler.
    ''' </summary>
    Friend Sub frmPrintPage_Closing(ByVal sender As Object, ByVal e As CancelEventArgs)
        Try
            e.Cancel = True
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


    Private Sub _olapPrintingDocument_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles _olapPrintingDocument.EndPrint

        Try
            If Not _frmPrintPage Is Nothing Then
                ' The handler must be removed before Close, or the Close call below would be
                ' cancelled as well.
                RemoveHandler _frmPrintPage.Closing, AddressOf frmPrintPage_Closing
                _frmPrintPage.Close()
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _olapPrintingDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles _olapPrintingDocument.PrintPage
        Try
            ' Skipped when BeginPrint failed to create the progress form; otherwise it passes on
            ' the document's PrintingPage value.
            If Not _frmPrintPage Is Nothing Then
                _frmPrintPage.SetPage(_olapPrintingDocument.PrintingPage)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "UserForm related."

    ''' <summary>
    ''' Handles the close buttons of the docked user forms, and is also called for the report
    ''' container when Escape is pressed in presentation mode. A form whose GetReleased is true is
    ''' first put back into its dock. The switch below then updates the main form's matching toggle
    ''' whether or not the form was released.
    ''' </summary>
    Friend Sub userForm_CloseButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles usrfrmDimensionManager.CloseButtonClicked, usrfrmLayoutManager.CloseButtonClicked, usrfrmDatabaseExplorer.CloseButtonClicked, usrfrmReportContainer.CloseButtonClicked, usrfrmIntelliChart.CloseButtonClicked

        Try


            'userForm form check is here in order to avoid this code if parent is released
            If CType(sender, UserForm).GetReleased Then
                'restore visibility setting of claudiawinhelper
                If Not Main._frmMain.ExistsReport() Then
                    Me.ClaudiaWinHelper.Visible = True
                End If
                If CType(sender, UserForm).Name = Me.usrfrmReportContainer.Name Then
                    CType(sender, UserForm).WindowState = FormWindowState.Normal
                    usrfrmReportContainer.ReleaseEnabled = False
                    usrfrmReportContainer.pnlTitleBar.Visible = True
                    ' Moving the top down by 20 and shrinking the height by 20 keeps the content's
                    ' bottom edge in place and leaves 20 pixels for the title bar.
                    usrfrmReportContainer.pnlContent.Top += 20
                    usrfrmReportContainer.pnlContent.Height -= 20
                    usrfrmReportContainer.pnlTitleBar.Visible = True
                    'set default back ground
                    Dim background As Image = GetImage(AppSettings.ReportAreaBackgroundImage, False)
                    ' GetImage returns Nothing when the file cannot be loaded, so the report area
                    ' then falls back to having no background.
                    If Not background Is Nothing Then
                        Me.reportContainer.BackgroundImage = background
                    Else
                        'set empty background
                        Me.reportContainer.BackgroundImage = Nothing
                    End If

                    ' The main toolbar goes back onto the main form, and the menu held by frmMenu
                    ' is handed to the main form before frmMenu is closed.
                    Main._frmMain.Controls.Add(Main._frmMain._tbMain)
                    ' Mono gives a form that gets a menu its designed client size: the main form
                    ' keeps its bounds.
                    Dim rectMain As Rectangle = Main._frmMain.Bounds
                    Main._frmMain.Menu = Main._frmMain.frmMenu.Menu
                    Main._frmMain.Bounds = rectMain
                    Main._frmMain.frmMenu.Close()
                End If

                ' Runs for every released form, after the report-container state above has been
                ' restored.
                AnchorUserform(CType(sender, UserForm))
            End If

            Select Case CType(sender, UserForm).Name
                Case Me.usrfrmLayoutManager.Name
                    ' If the database explorer is not released, only the LayoutManager flag is
                    ' cleared. Otherwise LayoutManager is set and DatabaseExplorer cleared,
                    ' mirroring the database explorer case below.
                    If Not Me.usrfrmDatabaseExplorer.GetReleased Then
                        Main._frmMain.LayoutManager = False
                    Else
                        Main._frmMain.LayoutManager = True
                        Main._frmMain.DatabaseExplorer = False
                    End If
                Case Me.usrfrmDimensionManager.Name
                    If Main._frmMain.GetDimensionManagerEnabled Then
                        Main._frmMain.DimensionManager = False
                    Else
                        'do not set the menuitem.checked to True, otherwise it will be a recursive function
                    End If

                Case Me.usrfrmDatabaseExplorer.Name
                    If Not Me.usrfrmLayoutManager.GetReleased Then
                        ' While the layout manager is docked, the explorer flag is cleared only
                        ' when a report exists.
                        If ReportExists() Then
                            Main._frmMain.DatabaseExplorer = False
                        End If
                    Else
                        Main._frmMain.DatabaseExplorer = True
                        Main._frmMain.LayoutManager = False
                    End If
                Case Me.usrfrmReportContainer.Name
                    'collapse the report
                    Me.usrfrmReportContainer.Title = "Report Area"
                    Me.usrfrmReportContainer.HasCloseButton = False
                    Main._frmMain.RefreshToolbar()

                Case Me.usrfrmSearchPanel.Name

                Case Me.usrfrmIntelliChart.Name
                    Main._frmMain.IntelliChart = False

            End Select

        Catch ex As Exception
            ClientHelper.HandleException(ex)

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Acts on the clicked item's caption. "Menu" toggles the floating menu form, "Close" calls
    ''' PresentationMode on the main form, and any other caption is taken as a tab page name and
    ''' selected. A tab whose text is "Menu" or "Close" would therefore reach one of the first two
    ''' branches.
    ''' </summary>
    Private Sub mnuItemTabSelect(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Dim menuItem As String
            menuItem = CType(sender, Brinolin.GUI.Controls.CustomMenuItem).Text
            If menuItem = "Menu" Then
                Main._frmMain.frmMenu.Visible = Not Main._frmMain.frmMenu.Visible
            ElseIf menuItem = "Close" Then
                Main._frmMain.PresentationMode()
            Else
                Dim t As Brinolin.GUI.OLAPControls.Tabpage
                t = Me.tabSheets.GetTabpage(menuItem)
                Me.tabSheets.SelectTabpage(t)
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub



    ''' <summary>
    ''' Mirrors the current state. A tab item is checked when its tab is the selected one, and the
    ''' Menu item when frmMenu exists and is visible. The Close item is never wired to this handler.
    ''' </summary>
    Private Sub mnuItemTabChecked(ByVal sender As System.Object, ByVal e As Brinolin.GUI.Controls.CheckedEventArgs)

        Try
            Dim menuItem As String
            menuItem = CType(sender, Brinolin.GUI.Controls.CustomMenuItem).Text
            If menuItem <> "Menu" Then
                Dim t As Brinolin.GUI.OLAPControls.Tabpage
                t = Me.tabSheets.GetTabpage(menuItem)
                If Me.tabSheets.GetSelectedTabpage Is t Then
                    e.Checked = True
                Else
                    e.Checked = False
                End If
            Else
                If Main._frmMain.frmMenu Is Nothing Then
                    e.Checked = False
                Else
                    If Main._frmMain.frmMenu.Visible Then
                        e.Checked = True
                    Else
                        e.Checked = False
                    End If
                End If
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Appends a separator, one item per tab page, then a separated Menu item and a separated Close
    ''' item. Menu and Close stay disabled outside presentation mode. New items and handlers are
    ''' created on every call.
    ''' </summary>
    Private Sub HandlePresentationContextMenu(ByVal ctxMenu As ContextMenu)
        Try
            ctxMenu.MenuItems.Add(New Brinolin.GUI.Controls.CustomMenuItem("-", True))
            Dim menuItem As OLAPMenuitem
            For Each t As Brinolin.GUI.OLAPControls.Tabpage In Me.tabSheets.Tabpages
                menuItem = New OLAPMenuitem(t.Text, True)
                ctxMenu.MenuItems.Add(menuItem)
                AddHandler menuItem.Click, AddressOf mnuItemTabSelect
                AddHandler menuItem.CheckedEvent, AddressOf mnuItemTabChecked
            Next

            ctxMenu.MenuItems.Add(New Brinolin.GUI.Controls.CustomMenuItem("-", True))
            'adding Menu as MenuItem to ContextMenu
            menuItem = New OLAPMenuitem("Menu", True)
            ctxMenu.MenuItems.Add(menuItem)
            AddHandler menuItem.Click, AddressOf mnuItemTabSelect
            AddHandler menuItem.CheckedEvent, AddressOf mnuItemTabChecked
            If Not Main._frmMain.IsInPresentationMode Then
                menuItem.Enabled = False
            End If
            ctxMenu.MenuItems.Add(New Brinolin.GUI.Controls.CustomMenuItem("-", True))
            'adding Close as MenuItem to ContextMenu
            menuItem = New OLAPMenuitem("Close", True)
            ctxMenu.MenuItems.Add(menuItem)
            AddHandler menuItem.Click, AddressOf mnuItemTabSelect
            If Not Main._frmMain.IsInPresentationMode Then
                menuItem.Enabled = False
            End If


        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub reportContainer_BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As Brinolin.GUI.Controls.CustomMenuItemEventArgs) Handles reportContainer.BeforeContextMenuIsShown
        Try
            ' Runs before each showing, so the tab list always reflects the tabs that exist at
            ' that moment.
            HandlePresentationContextMenu(e.ContextMenu)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads an image file and returns either a copy drawn to the report container's size (scale
    ''' True) or a plain bitmap copy (scale False). Any failure, such as a missing or unreadable
    ''' file, yields Nothing.
    ''' </summary>
    Friend Function GetImage(ByVal path As String, ByVal scale As Boolean) As Image
        Try
            Dim background As Image = Image.FromFile(path)
            Dim imgBackground As New Bitmap(reportContainer.Width, reportContainer.Height)
            ' Copying into a new Bitmap lets the file-backed image be disposed at once, which
            ' releases the lock that Image.FromFile keeps on the file.
            Dim bmpBackground As New Bitmap(background)
            background.Dispose()
            Dim gBackground As Graphics
            gBackground = Graphics.FromImage(imgBackground)
            gBackground.DrawImage(bmpBackground, reportContainer.Bounds)
            gBackground.Dispose()
            ' Whichever bitmap is not returned is disposed here; the caller owns the returned one.
            If scale Then
                bmpBackground.Dispose()
                Return imgBackground
            Else
                imgBackground.Dispose()
                Return bmpBackground
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#Region "KeyDown events for rolling through tabs in PresentationMode"
    ''' <summary>
    ''' Works only in presentation mode. Escape closes the report container through the close-button
    ''' handler, Space or Up moves to the next tab and Down to the previous one, wrapping at both
    ''' ends. For example, with 3 tabs, Up on index 2 goes to 0 and Down on index 0 goes to 2.
    ''' </summary>
    Private Sub usrfrmReportContainer_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles usrfrmReportContainer.KeyDown
        Try
            If Not Main._frmMain.IsInPresentationMode Then Exit Sub
            Dim selectedTabpage As Brinolin.GUI.OLAPControls.Tabpage
            Dim selectedTabPageIndex As Integer
            selectedTabpage = Me.tabSheets.GetSelectedTabpage
            If selectedTabpage Is Nothing Then
                ' Having no selected tab raises an exception, which the Catch below passes to
                ' HandleException, so no tab change happens.
                Throw New ArgumentNullException("t", "Tabpage must be selected.")
            End If
            selectedTabPageIndex = Me.tabSheets.Tabpages.IndexOf(selectedTabpage)
            If e.KeyCode = Keys.Escape And Main._frmMain.IsInPresentationMode Then
                userForm_CloseButtonClicked(Me.usrfrmReportContainer, New System.EventArgs)
            ElseIf e.KeyCode = Keys.Space Or e.KeyCode = Keys.Up Then
                If selectedTabPageIndex = Me.tabSheets.Tabpages.Count - 1 Then
                    selectedTabPageIndex = 0
                Else
                    selectedTabPageIndex += 1
                End If
                Me.tabSheets.SelectTabpage(selectedTabPageIndex)
            ElseIf e.KeyCode = Keys.Down Then
                If selectedTabPageIndex = 0 Then
                    selectedTabPageIndex = Me.tabSheets.Tabpages.Count - 1
                Else
                    selectedTabPageIndex -= 1
                End If
                Me.tabSheets.SelectTabpage(selectedTabPageIndex)
            End If
            ' Focus goes back to the report container after every key, and the layout manager is
            ' then brought to the front.
            Me.usrfrmReportContainer.Focus()
            usrfrmLayoutManager.BringToFront()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "PresentationImage functionality"

    ''' <summary>
    ''' Walks _presentationImage and returns the first entry whose Sheet equals the given name, or
    ''' Nothing if none matches.
    ''' </summary>
    Friend Function GetPresentationImage(ByVal sheet As String) As Brinolin.GUI.OLAPControls.PresentationImage
        Try
            Dim wasFound As Boolean = False
            Dim imageItem As Brinolin.GUI.OLAPControls.PresentationImage

            For Each imageItem In _presentationImage
                If imageItem.Sheet = sheet Then
                    wasFound = True
                    Exit For
                End If
            Next
            ' The flag is needed because when a For Each loop runs to the end without Exit For,
            ' imageItem still holds the last element, not Nothing.
            If wasFound Then
                Return imageItem
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Function


#End Region

#Region "Tabpage related"

    Private Sub tabSheets_TabpageAdded(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabSheets.TabpageAdded
        Try
            ' Takes the selected tab as the one just added: its text becomes the key, and the
            ' entry starts with the default report background image path.
            _presentationImage.Add(New Brinolin.GUI.OLAPControls.PresentationImage(tabSheets.GetSelectedTabpage.Text, AppSettings.ReportAreaBackgroundImage))
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub tabSheets_TabpageRemoved(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.TabpageRemoveEventArgs) Handles tabSheets.TabpageRemoved
        Try
            Dim presentationImage As Brinolin.GUI.OLAPControls.PresentationImage
            ' Matching is by tab text, so if two tabs share a text, only the first matching entry
            ' is removed.
            presentationImage = GetPresentationImage(CStr(e.Tabpage.text))
            If Not presentationImage Is Nothing Then
                _presentationImage.Remove(presentationImage)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub tabSheets_TabpageRenamed(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.TabpageRenamedEventArgs) Handles tabSheets.TabpageRenamed
        Try
            Dim presentationImage As Brinolin.GUI.OLAPControls.PresentationImage
            ' Re-keys the entry from the old tab name to the new one, so later lookups by tab text
            ' still find it.
            presentationImage = GetPresentationImage(e.NameBefore)
            If Not presentationImage Is Nothing Then
                presentationImage.Sheet = e.NameAfter
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub
#End Region
#Region "Reportcontainer related"
    ''' <summary>
    ''' When a report could not be added, drops its cached relation and that relation's dimension
    ''' manager from their caches.
    ''' </summary>
    Private Sub reportContainer_ReportAddFailed(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.ReportEventArgs) Handles reportContainer.ReportAddFailed
        Try
            Dim rc As RelationCollection
            For Each rc In _relationCached
                If rc.Report Is e.Report Then
                    _relationCached.Remove(rc)
                    _cacheDimensionManager.Remove(rc.DimensionManager)
                    ' Leaving the loop right after Remove keeps For Each from moving on over a
                    ' changed collection, which would throw.
                    Exit For
                End If
            Next

        Catch ex As Exception
            ClientHelper.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Builds one item per report in the container, with an image from the main form's image list
    ''' chosen by content kind. A content value not listed leaves the item without an image. Clicks
    ''' and check states go to the WindowMenuItem handlers, and errors are rethrown to the caller.
    ''' </summary>
    Public Function CreateReportsContextMenu() As ContextMenu

        Try
            Dim _ctxMenu As New ContextMenu
            Dim menuitem As OLAPMenuitem
            Dim row As Brinolin.GUI.OLAPControls.Report
            Dim reports As ArrayList
            reports = Me.reportContainer.GetReports

            For Each row In reports
                menuitem = New OLAPMenuitem(row.Text, True)
                menuitem.DrawRightImage = True
                Select Case row.OlapDataContainer.OLAPContent
                    Case OLAPContent.PivotTable
                        menuitem.Image = Main._frmMain.imgList.Images(39)
                    Case OLAPContent.PivotChart
                        menuitem.Image = Main._frmMain.imgList.Images(48)
                    Case OLAPContent.Image
                        menuitem.Image = Main._frmMain.imgList.Images(61)
                    Case OLAPContent.None
                        menuitem.Image = Main._frmMain.imgList.Images(38)
                End Select
                _ctxMenu.MenuItems.Add(menuitem)
                AddHandler menuitem.Click, AddressOf WindowMenuItem_Click
                AddHandler menuitem.CheckedEvent, AddressOf WindowMenuItem_CheckedEvent
            Next

            Return _ctxMenu
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function

    Private Sub usrfrmReportContainer_TitleBarMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles usrfrmReportContainer.TitleBarMouseDown
        Dim _ctxMenu As ContextMenu
        Try
            _ctxMenu = CreateReportsContextMenu()
            If _ctxMenu Is Nothing Then Exit Sub
            ' An empty menu is not shown at all, so a click on the title bar with no reports does
            ' nothing.
            If _ctxMenu.MenuItems.Count = 0 Then Exit Sub
            _ctxMenu.Show(DirectCast(sender, Control), New Point(e.X, e.Y))
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Timer refresh of dimension manager"
    ''' <summary>
    ''' Every resize stops and restarts the timer, so Tick fires only once resizing has paused for
    ''' the timer's interval.
    ''' </summary>
    Private Sub _DimensionManager_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DimensionManager.Resize
        Try
            Me.tmrDimensionManagerRefresh.Stop()
            Me.tmrDimensionManagerRefresh.Start()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub tmrDimensionManagerRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrDimensionManagerRefresh.Tick
        Try
            ' Stopping first makes each burst of resizes trigger exactly one refresh.
            Me.tmrDimensionManagerRefresh.Stop()
            'This code elem ensures pivot table to refresh when a dimension container is only on top of the DimensionManager.
            If Not Me._DimensionManager Is Nothing Then
                Dim dmc As Brinolin.GUI.OLAPControls.DimensionMemberContainer
                For Each dmc In _DimensionManager.GetDimensions
                    ' Only maximized dimension containers have OLAPDataChangedImpl called for
                    ' their dimension and hierarchy.
                    If dmc.Maximized Then
                        Me._DimensionManager.OLAPDataChangedImpl(dmc.Dimension, dmc.Hierarchy)
                    End If
                Next

            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Fills the layout manager's context menu with the dimension manager's groups. Every column
    ''' dimension and then every row dimension that the dimension manager does not show is put in
    ''' front of them.
    ''' </summary>
    Private Sub _layoutManager_BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As Brinolin.GUI.Controls.CustomMenuItemEventArgs) Handles _layoutManager.BeforeContextMenuIsShown
        Dim dimensionGroups As ArrayList
        Dim layoutDim As Brinolin.GUI.OLAPControls.Dimension
        Dim dimensionGroup As Brinolin.GUI.OLAPControls.DimensionGroup
        Dim customMenuItem As Brinolin.GUI.Controls.CustomMenuItem
        Try

            dimensionGroups = Me._DimensionManager.GetDimensionGroups
            For Each layoutDim In Me._layoutManager.Cols.DimensionList
                If Not Me._DimensionManager.IsDimensionVisible(layoutDim.d, layoutDim.Hierarchy) Then
                    ' Each insert goes to index 0, so the row dimensions end up ahead of the
                    ' column dimensions, and each axis appears in reverse order.
                    dimensionGroups.Insert(0, New Brinolin.GUI.OLAPControls.DimensionGroup(layoutDim.d, layoutDim.Hierarchy))
                End If
            Next

            For Each layoutDim In Me._layoutManager.Rows.DimensionList
                If Not Me._DimensionManager.IsDimensionVisible(layoutDim.d, layoutDim.Hierarchy) Then
                    dimensionGroups.Insert(0, New Brinolin.GUI.OLAPControls.DimensionGroup(layoutDim.d, layoutDim.Hierarchy))
                End If
            Next


            For Each dimensionGroup In dimensionGroups
                ' The caption is the dimension name, followed by a space and the hierarchy only
                ' when the hierarchy is non-empty, e.g. "Time Fiscal" or just "Time". Both parts
                ' are also kept in Args.
                customMenuItem = New Brinolin.GUI.Controls.CustomMenuItem(dimensionGroup.Dimension & IIf(dimensionGroup.Hierarchy.Length = 0, String.Empty, " " & dimensionGroup.Hierarchy), True)
                customMenuItem.Args.Add(dimensionGroup.Dimension)
                customMenuItem.Args.Add(dimensionGroup.Hierarchy)
                e.ContextMenu.MenuItems.Add(customMenuItem)
            Next
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub ActionMenuItem(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The item's first Args entry is passed unchanged as the command-line argument of the
            ' process started on the next line.
            Dim value As String = CStr(CType(sender, Brinolin.GUI.Controls.CustomMenuItem).Args(0))
            System.Diagnostics.Process.Start("iexplore.exe", value)

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

End Class
