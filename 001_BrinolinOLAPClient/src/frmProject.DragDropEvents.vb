' Handles the project window's events. When a report's OLAP data changes, it rebuilds that
' report's row and column layout. It refreshes the Window and add-selection menus, and it blocks
' removing a server or sheet that a report still uses. Dimension drags are resolved by hit-testing
' the mouse against the layout manager's row and column areas and the selected report, which can
' open a context menu whose items carry the dimension and hierarchy in their Args. Function drags
' show the shared _dragPanel, member names can be pushed into one or all reports, and a chart
' callback cycles through a stored style list. Many handlers reach the main window through
' Main._frmMain, whose _frmProject field is cleared when this form closes.
Imports System.ComponentModel.Design.Serialization
Imports System.Threading

Imports System.Drawing.Printing
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.ObjectSelectorEditor

Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Lifetime
Imports System.Runtime.InteropServices
Imports C1.Common
Imports C1.Win
Imports C1.Win.C1FlexGrid

Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Controls
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Core
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.Controls
Imports Brinolin.Admin

Partial Public Class frmProject
   Inherits System.Windows.Forms.Form

#Region " Events "

#Region " Reportcontainer "

   ''' <summary>
   ''' Rebuilds the layout manager tied to the changed report so that its axes mirror the report's
   ''' dimension list, using the report's own hierarchies.
   ''' </summary>
   Private Sub ReportContainer_OLAPDataChanged(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.ReportEventArgs) Handles reportContainer.OLAPDataChanged
      Dim relLayoutManager As LayoutManager
      Try
         Dim relCollection As RelationCollection = _relations.FindRelationCollection(e.Report)
         relLayoutManager = relCollection.LayoutManager
         ' Events are suppressed before clearing, so the removals and additions below don't raise
         ' layout events one by one; the Finally block turns them back on even when a step throws.
         relLayoutManager.SuppressEvents = True
         relLayoutManager.RemoveDimensions()

         Dim reportOlapData As OLAPData = CType(e.OLAPDataConsumer.olapdata, OLAPData)
         Dim dc As DimensionContainer
         Dim iCnt As Integer

         ' Refreshes the main window's filter state before the dimension manager is reset, called
         ' directly with Nothing for both arguments.
         Main._frmMain.frmFilter_Changed(Nothing, Nothing)

         ' dimensions in the selectiontree are based on the last activated report
         ' dimension can have other hierarchy than dimension dragged from browser
         ' we use here the hierarchy of the report to reset dimensionManager !!!
         relCollection.DimensionManager.OLAPData = reportOlapData
         ' Every dimension container in the list is passed, whatever its axis, so the dimension
         ' manager takes on the report's hierarchy for each one.
         For Each dc In reportOlapData.DimensionList
            relCollection.DimensionManager.OLAPDataChangedImpl(dc.Dimension, dc.Hierarchy)
         Next

         ' Column dimensions are added in index order, so index 0 in the report becomes the first
         ' column in the layout; the row loop below follows the same pattern.
         For iCnt = 0 To reportOlapData.DimensionList.CountDimensions(DimensionContainer.DimensionType.Col) - 1
            dc = reportOlapData.DimensionList.GetDimension(iCnt, DimensionContainer.DimensionType.Col)
            relLayoutManager.AddDimension(OLAPConstants.Axis.Column, dc.Dimension, dc.Hierarchy)
         Next

         For iCnt = 0 To reportOlapData.DimensionList.CountDimensions(DimensionContainer.DimensionType.Row) - 1
            dc = reportOlapData.DimensionList.GetDimension(iCnt, DimensionContainer.DimensionType.Row)
            relLayoutManager.AddDimension(OLAPConstants.Axis.Row, dc.Dimension, dc.Hierarchy)
         Next

      Catch ex As Exception
         ClientHelper.HandleException(ex)
      Finally
         relLayoutManager.SuppressEvents = False
      End Try
   End Sub

   ' The Window menu and Report > Add Selection To Report also drop a deleted report.
   Private Sub ReportContainer_ReportTitleChanged(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.ReportEventArgs) Handles reportContainer.ReportTitleChanged, reportContainer.ReportAfterDeleted
      ' Both menus are rebuilt from the report container's current state, so a renamed title shows
      ' at once.
      Try
         CreateWindowMenu()
         AddReportToMenuItem()
      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try

   End Sub

   ''' <summary>
   ''' Closes the forms owned by the report container form first, then those owned by this form,
   ''' each pass walking the array that OwnedForms returned when that pass began.
   ''' </summary>
   Private Sub CloseOwnedForms()

      Dim ownedForm As Form
      Dim ownedFormArray() As Form
      Dim iCount As Integer

      Try
         ownedFormArray = usrfrmReportContainer.OwnedForms
         For iCount = 0 To ownedFormArray.Length - 1
            ownedForm = ownedFormArray(iCount)
            ownedForm.Close()
         Next
         ownedFormArray = Me.OwnedForms
         For iCount = 0 To ownedFormArray.Length - 1
            ownedForm = ownedFormArray(iCount)
            ownedForm.Close()
         Next
      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try

   End Sub


   ''' <summary>
   ''' Callback for an asynchronous dimension manager reset. It caches the current relation when one
   ''' is set, then signals completion through _bDimensionManagerAsyncCompleted. The flag is set
   ''' only after the add succeeds; an exception is rethrown wrapped and leaves the flag unchanged.
   ''' </summary>
   Private Sub DimensionManagerResetCompleted(ByVal ar As IAsyncResult)
      Try
         If _relCacheCurrent Is Nothing = False Then
            _relationCached.Add(_relCacheCurrent)
         End If
         _bDimensionManagerAsyncCompleted = True
      Catch ex As Exception
         Throw New Exception(ex.Message, ex)
      End Try
   End Sub

#End Region

#Region " frmProject "

   ''' <summary>
   ''' Triggers when closing a project
   ''' </summary>
   Private Sub frmProject_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
      ' Undoes the project's footprint on the main window. The main window's reference to this
      ' project is dropped before RefreshToolbar runs, so the toolbar is drawn with no open
      ' project.
      Try
         ClearWindowMenu()

         DisableMenus()

         Main._frmMain._mnuItemAddSelectionToReport.MenuItems.Clear()

         Main._frmMain._frmProject = Nothing
         Main._frmMain.InformationPanel.Visible = False
         Main._frmMain.RefreshToolbar()
      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try
   End Sub

#End Region

#End Region

   ''' <summary>
   ''' Vetoes disconnecting a server while any report still uses it: e.Cancel is set and a message
   ''' explains why.
   ''' </summary>
   Friend Sub OLAPBrowser_BeforeDisconnectingServer(ByVal sender As Object, ByVal e As OLAPBrowserEventArgs)
      Try
         If CType(Me.reportContainer.ExistsReport(e.Server), Boolean) = True Then
            e.Cancel = True
            MessageBox.Show("This server cannot be removed since at least one report is connected to this server.", _
               "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
         End If
      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try

   End Sub


#Region " Tabsheets "

   ''' <summary>
   ''' Same guard for sheets: a tab page that still holds a report in _relations can't be removed.
   ''' </summary>
   Private Sub tabSheets_BeforeTabpageRemoved(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.TabpageRemoveEventArgs) Handles tabSheets.BeforeTabpageRemoved
      Try
         If _relations.ExistsTabpage(e.Tabpage) = True Then
            e.Cancel = True
            MessageBox.Show("This sheet cannot be deleted since it contains at least one report.", _
               "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
         End If
      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try
   End Sub

#End Region

#Region " Olap Browser "

   ''' <summary>
   ''' Records the newly connected server in the settings and stores the browser's connection object
   ''' for it under the same server.
   ''' </summary>
   Private Sub OLAPBrowser_AfterConnectingServer(ByVal sender As Object, ByVal e As OLAPBrowserEventArgs) Handles olapBrowser.AfterConnectingServer
      Try
         AppSettings.AddOlapServer(e.Server)
         AppSettings.SetConnectionObject(e.Server, olapBrowser.GetConnectionObject(e.Server))
      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Runs after a disconnect has gone through, so a server kept by the before-handler's cancel
   ''' stays in the settings.
   ''' </summary>
   Private Sub OLAPBrowser_AfterDisconnectingServer(ByVal sender As Object, ByVal e As OLAPBrowserEventArgs) Handles olapBrowser.AfterDisconnectingServer
      AppSettings.RemoveOlapServer(e.Server)
   End Sub

#End Region

#Region "Autosave"
   ''' <summary>
   ''' Auto-save runs only once HasBeenSaved is true and reuses the path in _sFile. Any exception
   ''' from saving is ignored, so the timer keeps ticking.
   ''' </summary>
   Private Sub tmrAutoSave_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrAutoSave.Tick
      Try
         If HasBeenSaved = True Then
            Project.Save(_sFile)
         End If
      Catch ex As Exception

      End Try
   End Sub
#End Region

   ''' <summary>
   ''' Reports are laid out again only in table mode, where their positions depend on the space the
   ''' splitter leaves.
   ''' </summary>
   Private Sub Splitter1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
      If reportContainer.LayoutType = ReportContainer.LayoutMode.Table Then reportContainer.PositionReports()
   End Sub

#Region "_DimensionManager"
   ''' <summary>
   ''' Runs when a dimension dragged in the dimension manager is released, and the mouse position
   ''' decides what happens.
   ''' </summary>
   Private Sub _DimensionManager_dragPanelMoved(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.DimensionMovingEventArgs) Handles _DimensionManager.DimensionMoved
      Dim mouseLoc As Point
      Dim mnu As ContextMenu

      Try
         ' The point is shifted by the rows area's Left before testing against Bounds, which is in
         ' parent coordinates. The columns test below uses the unshifted point.
         mouseLoc = _layoutManager.Rows.PointToClient(Control.MousePosition)
         mouseLoc.Offset(_layoutManager.Rows.Left, 0)
         If _layoutManager.Rows.Bounds.Contains(mouseLoc) = True Then
            ' A dimension already in the layout on either axis is not added again, so a drop can't
            ' duplicate it.
            If _layoutManager.IsInLayoutManager(e.DimensionMemberContainer.Dimension, e.DimensionMemberContainer.Hierarchy) = False Then
               _layoutManager.AddDimension(OLAPConstants.Axis.Row, e.DimensionMemberContainer.Dimension, e.DimensionMemberContainer.Hierarchy)
            End If
         End If

         mouseLoc = _layoutManager.Cols.PointToClient(Control.MousePosition)
         If _layoutManager.Cols.Bounds.Contains(mouseLoc) = True Then
            If _layoutManager.IsInLayoutManager(e.DimensionMemberContainer.Dimension, e.DimensionMemberContainer.Hierarchy) = False Then
               _layoutManager.AddDimension(OLAPConstants.Axis.Column, e.DimensionMemberContainer.Dimension, e.DimensionMemberContainer.Hierarchy)
            End If
         End If

         mouseLoc = reportContainer.SelectedReport.PointToClient(Control.MousePosition)
         Dim mouseLoc2 As Point = Me.PointToClient(Control.MousePosition)


         ' A drop over the selected report, but outside the dimension manager panel, opens the
         ' add/remove menu at the cursor instead of changing the layout directly.
         If reportContainer.SelectedReport.Bounds.Contains(mouseLoc) And Not usrfrmDimensionManager.Bounds.Contains(mouseLoc2) Then
            mnu = GetAddDimensionContextMenu(e.DimensionMemberContainer.Dimension, e.DimensionMemberContainer.Hierarchy)
            mnu.Show(Me, Me.PointToClient(Control.MousePosition))
         End If

         mouseLoc = _DimensionManager.PointToClient(Control.MousePosition)
         ' Released outside the manager, the dragged panel gets back the maximized state it saved
         ' before dragging.
         If _DimensionManager.Bounds.Contains(mouseLoc) = False Then
            e.DimensionMemberContainer.Maximized = e.DimensionMemberContainer._bMaximizedBeforeDragging
         End If

         ' take care of the Layoutmanager and treeBrowser
         LayoutManagerVisibleImpl(LayoutManagerVisible)

         ' The browser panel, which the moving handler may have shown during the drag, is set back
         ' to the main window's Explorer setting.
         pnlBrowser.Visible = Main._frmMain.Explorer

      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Builds a three-item menu for one dimension. Each item holds the dimension and hierarchy at
   ''' Args positions 0 and 1, which mnuItemAddDimension_Click reads back along with the item's
   ''' Text. Both add items are disabled when the dimension is already in the layout, and Remove is
   ''' disabled when it isn't, so either the add items or only Remove are enabled.
   ''' </summary>
   Public Function GetAddDimensionContextMenu(ByVal dimension As String, ByVal hierarchy As String) As ContextMenu
      Dim mnu As ContextMenu


      Try
         mnu = New ContextMenu


         Dim mnuItemAddDimension As New OLAPMenuitem("Add To Columns", True)
         mnuItemAddDimension.Args.Add(dimension)
         mnuItemAddDimension.Args.Add(hierarchy)
         mnu.MenuItems.Add(mnuItemAddDimension)
         AddHandler mnuItemAddDimension.Click, AddressOf mnuItemAddDimension_Click
         If Me._layoutManager.IsInLayoutManager(dimension, hierarchy) = True Then
            mnuItemAddDimension.Enabled = False
         End If

         mnuItemAddDimension = New OLAPMenuitem("Add To Rows", True)
         mnu.MenuItems.Add(mnuItemAddDimension)
         mnuItemAddDimension.Args.Add(dimension)
         mnuItemAddDimension.Args.Add(hierarchy)
         AddHandler mnuItemAddDimension.Click, AddressOf mnuItemAddDimension_Click
         If Me._layoutManager.IsInLayoutManager(dimension, hierarchy) = True Then
            mnuItemAddDimension.Enabled = False
         End If

         mnuItemAddDimension = New OLAPMenuitem("Remove", True)
         mnu.MenuItems.Add(mnuItemAddDimension)
         mnuItemAddDimension.Args.Add(dimension)
         mnuItemAddDimension.Args.Add(hierarchy)
         AddHandler mnuItemAddDimension.Click, AddressOf mnuItemAddDimension_Click
         If Me._layoutManager.IsInLayoutManager(dimension, hierarchy) = False Then
            mnuItemAddDimension.Enabled = False
         End If

         Return mnu
      Catch ex As Exception
         Throw New Exception(ex.Message, ex)
      End Try
   End Function

   ''' <summary>
   ''' Dispatches on the item's caption, so these strings must match those given in
   ''' GetAddDimensionContextMenu. The in-layout check is repeated at click time, since the layout
   ''' may have changed after the menu was built.
   ''' </summary>
   Private Sub mnuItemAddDimension_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      Dim mnuItem As OLAPMenuitem
      Dim dimension As String
      Dim hierarchy As String
      Dim sAction As String

      Try
         mnuItem = CType(sender, OLAPMenuitem)
         sAction = mnuItem.Text

         dimension = CType(mnuItem.Args(0), String)
         hierarchy = CType(mnuItem.Args(1), String)

         If Me._layoutManager.IsInLayoutManager(dimension, hierarchy) = False Then
            Select Case sAction
               Case "Add To Columns"
                  _layoutManager.AddDimension(OLAPConstants.Axis.Row, dimension, hierarchy)
               Case "Add To Rows"
                  _layoutManager.AddDimension(OLAPConstants.Axis.Column, dimension, hierarchy)
            End Select
         Else
            Select Case sAction
               Case "Remove"
                  ' Remove is called for both axes because the menu item doesn't record which axis
                  ' the dimension sits on.
                  _layoutManager.RemoveDimension(OLAPConstants.Axis.Column, dimension, hierarchy, MouseButtons.None)
                  _layoutManager.RemoveDimension(OLAPConstants.Axis.Row, dimension, hierarchy, MouseButtons.None)
            End Select
         End If
      Catch ex As Exception
         Throw New Exception(ex.Message, ex)
      End Try
   End Sub


   ''' <summary>
   ''' While a dimension is dragged over the layout manager view, the browser panel is shown even
   ''' when Explorer is off; _DimensionManager_dragPanelMoved sets it back after the drop.
   ''' </summary>
   Private Sub _DimensionManager_dragPanelMoving(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.DimensionMovingEventArgs) Handles _DimensionManager.DimensionMoving
      Dim mouseLoc As Point


      Try
         mouseLoc = vwLayoutManager.PointToClient(Control.MousePosition)
         mouseLoc.Offset(vwLayoutManager.Left, 0)

         If vwLayoutManager.Bounds.Contains(mouseLoc) = True Then
            If Main._frmMain.Explorer = False Then
               pnlBrowser.Visible = True
            End If
         End If
      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try

   End Sub
#End Region

   Private Sub SearchPanel_ClearResultChanged(ByVal sender As Object, ByVal e As EventArgs) Handles searchPanel.ClearResultChanged
      Try
         ' you can only change this setting when a OLAPDataConsumer (report) is selected.
         If CType(Main._frmMain.IsSelectedReportOlapDataConsumer, Boolean) = True Then
            ' The checkbox is inverted: checking Clear Result turns off appending search results.
            _DimensionManager.AddSearchResultWhenSearching = Not CType(sender, SearchPanel).chkClearResult.Checked
         End If

      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Starts a dimension drag from the browser only when the selected report's server, database and
   ''' cube all match where the dimension came from; otherwise the drag is ignored.
   ''' </summary>
   Private Sub OLAPBrowser_dragPanelDragged(ByVal sender As Object, ByVal e As DimensionEventArgs) Handles olapBrowser.DimensionDragged
      Try
         Dim reportOlapData As OLAPData
         Dim pt As Point = Control.MousePosition

         Me.Capture = True

         If CType(Main._frmMain.IsSelectedReportOlapDataConsumer, Boolean) = True Then
            reportOlapData = CType(Main._frmMain._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata, OLAPData)
            If reportOlapData.Server = e.Server And reportOlapData.Database = e.Database And _
               reportOlapData.Cube = e.Cube Then

               _dragPanel.Dimension = e.Dimension
               _dragPanel.Hierarchy = e.Hierarchy
               _dragPanel.DragType = DragPanel.DragObject.Dimension

               ' The drag panel is not shown here. Enabling tmrDragPanel hands the rest of the
               ' drag over to that timer.
               tmrDragPanel.Enabled = True
            End If
         End If

      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Shared by the browser's drag-end event and this form's MouseUp, so either one ends a
   ''' dimension drag the same way: the timer is stopped and the panel is hidden.
   ''' </summary>
   Private Sub OLAPBrowser_dragPanelDraggedEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles olapBrowser.DimensionDraggedEnd, Me.MouseUp
      tmrDragPanel.Enabled = False
      _dragPanel.Visible = False
      ' While a drag handler's capture holds the mouse for this form, a release before the drag
      ' panel takes it comes here instead of to the explorer: it ends the drag, and the capture is
      ' given back.
      Me.Capture = False
   End Sub

   ''' <summary>
   ''' Function drags show the panel straight away, with no timer. The panel is filled and refreshed
   ''' before it is made visible, then placed 10 pixels left of the cursor and centred on it
   ''' vertically.
   ''' </summary>
   Private Sub MyFunctionsTree_DragStart(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.DragStartEventArgs) Handles MyFunctionsTree.DragStart
      Try
         If CType(Main._frmMain.IsSelectedReportOlapDataConsumer, Boolean) = True Then
            _dragPanel.DragType = DragPanel.DragObject.Function
            _dragPanel.Function = e.Function
            _dragPanel.Refresh()
            _dragPanel.Visible = True
            ' Taken once the panel is shown: Mono's X11 backend can't grab a hidden window.
            _dragPanel.Capture = True
            _dragPanel.BringToFront()
            _dragPanel.Left = Me.PointToClient(Control.MousePosition).X - 10
            ' Example: cursor at client (200, 150) with a 40-pixel panel gives Left 190 and Top
            ' 130. With height 41 the value 129.5 also becomes 130, because CInt rounds halves to
            ' even.
            _dragPanel.Top = CInt(Me.PointToClient(Control.MousePosition).Y - (_dragPanel.Height / 2))
         End If
      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try
   End Sub

   Private Sub MyFunctionsTree_DragEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyFunctionsTree.DragEnd
      _dragPanel.Visible = False
   End Sub

   Private Sub ReportContainer_DataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs) Handles reportContainer.DataRetrieved
      Try
         Main._frmMain.RefreshToolbar()
      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try
   End Sub

   Public Sub AddMemberName(ByVal sender As Object, ByVal e As EventArgs)
      Dim answer As DialogResult
      Try
         ' Shared click handler for both member-name menu items, told apart by the sender's Text.
         ' Both branches first need a selected member name and a selected report.
         Dim sItem As String = CType(CType(sender, CustomMenuItem).Text, String)
         Dim mn As MemberName = MyMemberNameTree.GetSelectedMemberName
         Select Case sItem
            Case "Add Member Name To Selected Report"
               If mn Is Nothing Then
                  MessageBox.Show("No member name is selected.", _
                     "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                  Return
               End If
               If Not Main._frmMain.IsReportSelected() Then
                  MessageBox.Show("A report is not selected.", _
                     "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                  Return
               End If
               Dim rep As Report = reportContainer.SelectedReport
               Dim reportOlapData As OLAPData = CType(rep.OlapDataContainer.Content.OLAPDATA, OLAPData)
               Dim mnl As MemberNameList

               If Not rep Is Nothing Then
                  ' Duplicates are matched on UniqueName. Answering Yes removes the old entry and
                  ' adds the new one instead of keeping both.
                  If reportOlapData.MemberNameList.Exists(mn.UniqueName) Then
                     answer = MessageBox.Show("A member with this unique name has already been added to the report." & ChrW(13) & ChrW(10) & ChrW(13) & ChrW(10) & _
                        "Do you want to add this member instead?", _
                        "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                     If answer = DialogResult.Yes Then
                        reportOlapData.MemberNameList.Remove(mn.UniqueName)
                        reportOlapData.MemberNameList.Add(mn.memberName, mn.UniqueName)
                     End If
                  Else
                     ' add a member names in this case the complete level !!!
                     mnl = CType(rep.OlapDataContainer.Content.GetMemberNameList(), MemberNameList)
                     mnl.Add(mn.memberName, mn.UniqueName)
                  End If
                  Return
               End If
               MessageBox.Show("There is no report selected.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case "Add Member Name To All Reports"

               If mn Is Nothing Then
                  MessageBox.Show("No member name is selected.", _
                     "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                  Return
               End If
               If Not Main._frmMain.IsReportSelected() Then
                  MessageBox.Show("A report is not selected.", _
                     "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                  Return
               End If
               ' Applies to every report whose content is a spreadsheet or report designer;
               ' reports with other content types are skipped.
               For Each rep As Report In reportContainer.GetReports
                  Select Case rep.OlapDataContainer.OLAPContent
                     Case OLAPConstants.OLAPContent.Spreadsheet, OLAPConstants.OLAPContent.ReportDesigner
                        If Not mn Is Nothing Then
                           Dim mnl As MemberNameList
                           mnl = CType(rep.OlapDataContainer.Content.GetMemberNameList(), MemberNameList)
                           mnl.Add(mn.memberName, mn.UniqueName)
                        End If
                  End Select
               Next
         End Select
      Catch ex As Exception
         ' Rethrown wrapped, so callers see the original exception as InnerException.
         Throw New Exception(ex.Message, ex)
      End Try
   End Sub

   Private Sub MyMemberNameTree_BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As Brinolin.GUI.Controls.CustomMenuItemEventArgs) Handles MyMemberNameTree.BeforeContextMenuIsShown
      Try
         ' A separator and the two member-name items are appended each time the tree's menu is
         ' about to show; both items route to AddMemberName.
         e.ContextMenu.MenuItems.Add(New CustomMenuItem("-", True))

         Dim mnuItem As New CustomMenuItem("Add Member Name To Selected Report", True)
         AddHandler mnuItem.Click, AddressOf AddMemberName
         e.ContextMenu.MenuItems.Add(mnuItem)

         mnuItem = New CustomMenuItem("Add Member Name To All Reports", True)
         AddHandler mnuItem.Click, AddressOf AddMemberName
         e.ContextMenu.MenuItems.Add(mnuItem)


      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Cycles chart sum styles. The incoming style is matched against the list by back colour name,
   ''' border colour name and Font, and the next style is handed out, wrapping to the first after
   ''' the last one or when nothing matches. Example: with three styles and e matching index 1,
   ''' style 2 is applied; matching index 2 or nothing gives style 0.
   ''' </summary>
   Private Sub _olapChart_ChartSumStyleBeforeSet(ByVal sender As Object, ByRef e As ChartSumStyle) Handles _olapChart.ChartSumStyleBeforeSet
      Dim iCnt As Integer = -1
      Try
         Dim sumStyle As ChartSumStyle

         If _chartSumStyleList.Count <> 0 Then
            For Each sumStyle In _chartSumStyleList
               ' Font is compared with Is, so an equal but separate Font object doesn't count as a
               ' match.
               If e.BackColor.Name = sumStyle.BackColor.Name And e.BorderColor.Name = sumStyle.BorderColor.Name And e.Font Is sumStyle.Font Then
                  iCnt = _chartSumStyleList.IndexOf(sumStyle)
                  Exit For
               End If
            Next

            If iCnt = (-1) Or iCnt = (_chartSumStyleList.Count - 1) Then
               sumStyle = CType(_chartSumStyleList(0), ChartSumStyle)
            Else
               sumStyle = CType(_chartSumStyleList(iCnt + 1), ChartSumStyle)
            End If
         Else
            ' With no stored styles, a white background, black border and the form's font are
            ' used.
            sumStyle = New ChartSumStyle
            sumStyle.BackColor = Color.White
            sumStyle.BorderColor = Color.Black
            sumStyle.Font = Me.Font
         End If

         ' e is ByRef, so these assignments reach the caller that raised the event.
         e.BackColor = sumStyle.BackColor
         e.BorderColor = sumStyle.BorderColor
         e.Font = sumStyle.Font

      Catch ex As Exception
         ClientHelper.HandleException(ex)
      End Try

   End Sub
End Class
