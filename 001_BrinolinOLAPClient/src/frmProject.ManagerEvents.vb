' Turns events from the form's layout, dimension, browser, grid, chart and filter controls into
' changes on the selected report's OLAP data. Drops onto a perspective chart are checked before
' they land, and member and named-set clicks are pushed into any open filter, sort or formula
' dialogs. Just before data is fetched, pending dimension selections are written into the selected
' report's OLAP data and then copied into each linked report. Grid selection changes feed the
' statistics panel and the chart. The handlers share the form's dirty flag, the drag panel and its
' timer, and most of them act on reportContainer.SelectedReport.
Option Strict Off
Option Explicit On
Imports Brinolin.XML.Helper
Imports Brinolin.OLAP
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Controls
Imports C1.Win.C1FlexGrid
Imports ADOMD
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Controls

Partial Public Class frmProject
    Inherits System.Windows.Forms.Form

#Region "Event Handling Methods for Managers"

    ''' <summary>
    ''' Vetoes layout drops onto a perspective chart by setting e.Cancel. The column axis takes at
    ''' most one dimension and never Measures. The row axis takes only Measures, and only while it
    ''' is still empty. For example, dropping Time on empty rows is cancelled because it is not
    ''' Measures, and dropping Measures on rows that already hold a dimension is cancelled too. Any
    ''' other report content passes through untouched.
    ''' </summary>
    Public Sub _layoutManager_DimensionBeforeAdded(ByVal sender As Object, ByVal e As GUI.OLAPControls.LayoutManagerEventArgs)
        Try
            Dim od As Data.OLAPData = reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
            ' The axis rules below apply only when the selected report shows a perspective chart.
            If reportContainer.SelectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.PerspectiveChart Then
                If e.AxisTo = OLAPConstants.Axis.Column Then
                    If e.Dimension.Equals("Measures") Then
                        MessageBox.Show("The dimension 'Measures' is not allowed.", "Claudia 2005", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                        ' Leaving here keeps the one-dimension check from showing a second message
                        ' for the same drop.
                        Exit Sub
                    End If
                    'Add that there is only one dimension on the columns
                    If _layoutManager.Cols.DimensionList.Count <> 0 Then
                        MessageBox.Show("Only one dimension is allowed.", "Claudia 2005", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                    End If
                End If
                If e.AxisTo = OLAPConstants.Axis.Row Then
                    ' An occupied row axis refuses every drop, whatever the dimension's name; an
                    ' empty one accepts only Measures.
                    If _layoutManager.Rows.DimensionList.Count <> 0 Then
                        MessageBox.Show("Only the dimension 'Measures' is allowed.", "Claudia 2005", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                    Else
                        If Not e.Dimension.Equals("Measures") Then
                            MessageBox.Show("Only the dimension 'Measures' is allowed.", "Claudia 2005", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                            e.Cancel = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When the zoom rectangle moves, copies the current selection into every report linked to the
    ''' perspective chart.
    ''' </summary>
    Private Sub _perspectiveChart_ZoomRectangleMoved(ByVal sender As Object, ByVal e As System.EventArgs) Handles _perspectiveChart.ZoomRectangleMoved
        Try
            Dim currentReport As GUI.OLAPControls.Report = reportContainer.SelectedReport
            Dim perspectiveCharts As ArrayList = CType(reportContainer.SelectedReport.OlapDataContainer.Content, Brinolin.GUI.OLAPControls.PerspectiveChart).LinkedReports()
            For Each pc As GUI.OLAPControls.Report In perspectiveCharts
                reportContainer.AddSelectionToReport(pc)
                ' Sets the selection back to the report that was selected before the loop, so it
                ' ends on that report after each linked report is handled.
                reportContainer.SelectedReport = currentReport
            Next
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Answers the container's request for a new report by passing it the main form's cube list
    ''' through the event args.
    ''' </summary>
    Private Sub ReportContainer_ReportAddRequest(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.ReportAddRequestEventArgs) Handles reportContainer.ReportAddRequest
        Try
            e.Cubes = Main._frmMain.GetCubes
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the clicked member's unique name into each open filter, sort or formula dialog. The
    ''' formula dialog also gets its dimension combo moved to the group with the same Dimension.
    ''' Both this form's and the report container form's owned dialogs are scanned, because a dialog
    ''' may belong to either.
    ''' </summary>
    Private Sub _DimensionManager_MemberClicked(ByVal sender As Object, ByVal e As GUI.OLAPControls.MemberClickedEventArgs) Handles _DimensionManager.MemberClicked
        Try
            Dim f As Form
            For Each f In Me.OwnedForms
                If f.GetType Is GetType(Brinolin.GUI.OLAPControls.frmFilter) Then
                    CType(f, Brinolin.GUI.OLAPControls.frmFilter).txtTuple.Text = e.UniqueName
                End If
                If f.GetType Is GetType(Brinolin.GUI.OLAPControls.frmSort) Then
                    CType(f, Brinolin.GUI.OLAPControls.frmSort).txtTuple.Text = e.UniqueName
                End If
                If f.GetType Is GetType(Brinolin.GUI.OLAPControls.frmAddFormula) Then
                    CType(f, Brinolin.GUI.OLAPControls.frmAddFormula).SetText(e.UniqueName)
                    ' FirstOrDefault yields Nothing when no group matches, which leaves the combo
                    ' with no selection.
                    CType(f, Brinolin.GUI.OLAPControls.frmAddFormula).cmbDimensions.SelectedItem = CType(f, Brinolin.GUI.OLAPControls.frmAddFormula).cmbDimensions.Items.Cast(Of Brinolin.GUI.OLAPControls.DimensionGroup)().FirstOrDefault(Function(g) g.Dimension = e.Dimension)
                End If
            Next f
            ' Same updates for dialogs owned by the report container form.
            For Each f In usrfrmReportContainer.OwnedForms
                If f.GetType Is GetType(Brinolin.GUI.OLAPControls.frmFilter) Then
                    CType(f, Brinolin.GUI.OLAPControls.frmFilter).txtTuple.Text = e.UniqueName
                End If
                If f.GetType Is GetType(Brinolin.GUI.OLAPControls.frmSort) Then
                    CType(f, Brinolin.GUI.OLAPControls.frmSort).txtTuple.Text = e.UniqueName
                End If
                If f.GetType Is GetType(Brinolin.GUI.OLAPControls.frmAddFormula) Then
                    CType(f, Brinolin.GUI.OLAPControls.frmAddFormula).SetText(e.UniqueName)
                    CType(f, Brinolin.GUI.OLAPControls.frmAddFormula).cmbDimensions.SelectedItem = CType(f, Brinolin.GUI.OLAPControls.frmAddFormula).cmbDimensions.Items.Cast(Of Brinolin.GUI.OLAPControls.DimensionGroup)().FirstOrDefault(Function(g) g.Dimension = e.Dimension)
                End If
            Next f
        Catch ex As Exception
            tmrDragPanel.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Ends a member drag by stopping the timer and hiding the panel that OLAPBrowser_MemberDragged
    ''' set up.
    ''' </summary>
    Private Sub _DimensionManager_MouseUpEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DimensionManager.MouseUpEvent
        Try
            tmrDragPanel.Enabled = False
            _dragPanel.Visible = False
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picking a named set counts as a change, so both the form and its OLAP data are flagged
    ''' dirty. The set's MDX then goes only to open formula dialogs; filter and sort dialogs are
    ''' left as they are.
    ''' </summary>
    Private Sub _DimensionManager_NamedSetClicked(ByVal sender As Object, ByVal e As GUI.OLAPControls.NamedSetEventArgs) Handles _DimensionManager.NamedSetClicked
        Try
            ' if customized, set OLAPData.DirtyFlag
            _bIsDirty = True
            _od.DirtyFlag = True
            Dim f As Form
            For Each f In Me.OwnedForms
                If f.GetType Is GetType(Brinolin.GUI.OLAPControls.frmAddFormula) Then
                    CType(f, Brinolin.GUI.OLAPControls.frmAddFormula).SetText(e.MDX)
                    CType(f, Brinolin.GUI.OLAPControls.frmAddFormula).cmbDimensions.SelectedItem = CType(f, Brinolin.GUI.OLAPControls.frmAddFormula).cmbDimensions.Items.Cast(Of Brinolin.GUI.OLAPControls.DimensionGroup)().FirstOrDefault(Function(g) g.Dimension = e.Dimension)
                End If
            Next f
            For Each f In usrfrmReportContainer.OwnedForms
                If f.GetType Is GetType(Brinolin.GUI.OLAPControls.frmAddFormula) Then
                    CType(f, Brinolin.GUI.OLAPControls.frmAddFormula).SetText(e.MDX)
                    CType(f, Brinolin.GUI.OLAPControls.frmAddFormula).cmbDimensions.SelectedItem = CType(f, Brinolin.GUI.OLAPControls.frmAddFormula).cmbDimensions.Items.Cast(Of Brinolin.GUI.OLAPControls.DimensionGroup)().FirstOrDefault(Function(g) g.Dimension = e.Dimension)
                End If
            Next f
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the selected report fetches data. For each dimension the dimension manager has
    ''' marked dirty, it rewrites that dimension in the selected OLAP data. It then copies the
    ''' result into every linked report, refreshes their dimension managers and fetches their data.
    ''' Last, it clears the manager's selection and dirty mark, so the next pass skips that
    ''' dimension until it is edited again.
    ''' </summary>
    Private Sub olapdataConsumer_BeforeDataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs) Handles olapdataConsumer.BeforeDataRetrieved
        Try
            ' 1. write DimensionManager data to OLAPData structure
            '  get the DimensionContainer

            Dim hasData As Boolean
            Dim linkedReports As ArrayList = reportContainer.SelectedReport.OlapDataContainer.Content.LinkedReports()
            Dim selectedOLAPData As Data.OLAPData = reportContainer.SelectedReport.OlapDataContainer.Content.selectedItem.OLAPData

            ' A report driven by user-written MDX is not rebuilt from the dimension manager.
            If selectedOLAPData.UserMDX = True Then
                Exit Sub
            End If

            If reportContainer.SelectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.PerspectiveChart Then
                ' A perspective chart gets its measures added before the dimension selections are
                ' applied.
                AddMeasuresToPerspectiveChart()
            End If

            Dim dimensionContainer As DimensionContainer
            Dim dimensionMemberList As GUI.OLAPControls.DimensionMemberContainer
            Dim olapReport As GUI.OLAPControls.Report
            Dim axisSet As ADOMD.Cellset

            ' OLAPData can be removed or put back 
            ' OLAPData should always remain the same in respect to the number of sets per dimension
            ' so, first remember slicers.
            ' then clear the OLAPData sets
            ' update OLAPData with DimensionManager data
            ' add back slicers

            For Each dimensionMemberList In _DimensionManager.GetDimensions()
                If dimensionMemberList.IsDirty Then
                    ' Nothing selected means the user cleared the dimension, so its sets, named
                    ' sets and slicer entry are all removed. Setting dimensionContainer to Nothing
                    ' makes the linked-report pass below skip member copying, while still clearing
                    ' their lists and refetching.
                    If dimensionMemberList.GetSelectedMembers.Count = 0 And dimensionMemberList.NamedSetsSelected.Count = 0 Then
                        ' we are clearing the dimension
                        selectedOLAPData.ClearDimension(dimensionMemberList.Dimension, dimensionMemberList.Hierarchy)
                        selectedOLAPData.NamedSetList.Clear(dimensionMemberList.Dimension, dimensionMemberList.Hierarchy)
                        selectedOLAPData.DimensionList.RemoveSlicer(dimensionMemberList.Dimension, dimensionMemberList.Hierarchy)
                        dimensionContainer = Nothing
                    Else

                        ' get the dimension container in selectedItem
                        dimensionContainer = selectedOLAPData.DimensionList.GetDimension(dimensionMemberList.Dimension, dimensionMemberList.Hierarchy)
                        If dimensionContainer IsNot Nothing Then
                            dimensionContainer.MDXList.Clear()
                            selectedOLAPData.NamedSetList.Clear(dimensionMemberList.Dimension, dimensionMemberList.Hierarchy)
                        End If

                        dimensionContainer = reportContainer.SelectedReport.OlapDataContainer.Content.selectedItem.OLAPData.DimensionList.GetDimension(dimensionMemberList.Dimension, dimensionMemberList.Hierarchy)
                        ' if the dimensions can't be found in this report (perspective chart scenarios)
                        ' add these to the report
                        If dimensionContainer Is Nothing Then
                            ' A dimension the report does not hold yet is added as a slicer.
                            dimensionContainer = selectedOLAPData.DimensionList.Add(dimensionMemberList.Dimension, dimensionMemberList.Hierarchy, DimensionContainer.DimensionType.Slicer)
                        End If

                        Dim ns As GUI.OLAPControls.NamedSet
                        For Each ns In dimensionMemberList.NamedSetsSelected
                            ' A named set on a Measures slicer is added and then evaluated. If
                            ' axis 0 returns more than one position, the set is swapped for its
                            ' first member as a plain set and the loop stops. Example: a named set
                            ' of three measures leaves only the first measure as the slicer,
                            ' matching the one-member trim applied below.
                            If dimensionContainer.Dimension = "Measures" And dimensionContainer.GetDimensionType = DimensionContainer.DimensionType.Slicer Then
                                Try
                                    selectedOLAPData.NamedSetList.Add(New Data.NamedSet(ns.Name, ns.Location, dimensionMemberList.Dimension, dimensionMemberList.Hierarchy, ns.MDX))
                                    axisSet = MDXBuilder.GetNamedSetCellSet(ns.Name, selectedOLAPData)
                                    If axisSet.Axes(0).Positions.Count > 1 Then
                                        selectedOLAPData.NamedSetList.Remove(ns.Name)
                                        ' it is a list of measures, add as a member
                                        Dim m As ADOMD.Member = axisSet.Axes(0).Positions(0).Members(0)
                                        selectedOLAPData.AddSet(dimensionContainer.Dimension, dimensionContainer.Hierarchy, m.UniqueName, m.UniqueName, OLAPData.DrillAction.NoDrill, m.LevelDepth)
                                        Exit For
                                    End If

                                Catch
                                    ' If evaluation fails, the named set is dropped, and the
                                    ' slicer is removed too when no plain members are selected.
                                    selectedOLAPData.NamedSetList.Remove(ns.Name)
                                    If dimensionMemberList.GetSelectedMembers.Count = 0 Then
                                        selectedOLAPData.DimensionList.RemoveSlicer(dimensionMemberList.Dimension, dimensionMemberList.Hierarchy)
                                    End If
                                Finally
                                    ' axisSet is shared across iterations, so it is closed on
                                    ' every path, including Exit For, and reset so it is not
                                    ' closed twice.
                                    If axisSet IsNot Nothing Then
                                        axisSet.Close()
                                        axisSet = Nothing
                                    End If
                                End Try
                            Else
                                ' Named sets on any other dimension are kept as they are, with no
                                ' evaluation.
                                selectedOLAPData.NamedSetList.Add(New Data.NamedSet(ns.Name, ns.Location, dimensionMemberList.Dimension, dimensionMemberList.Hierarchy, ns.MDX))
                            End If
                        Next ns
                        If dimensionContainer.Dimension = "Measures" And dimensionContainer.GetDimensionType = DimensionContainer.DimensionType.Slicer Then

                            ' A Measures slicer keeps only the first selected member: with 3
                            ' selected, RemoveRange(1, 2) leaves 1. The Count > 0 guard matters
                            ' because RemoveRange(1, -1) would throw. The trim happens in place,
                            ' on the dimension manager's own list.
                            If dimensionMemberList.GetSelectedMembers.Count > 0 Then
                                dimensionMemberList.GetSelectedMembers.RemoveRange(1, dimensionMemberList.GetSelectedMembers.Count - 1)
                                selectedOLAPData.AddSets(dimensionMemberList.Dimension, dimensionMemberList.Hierarchy, dimensionMemberList.GetSelectedMembers)
                            End If
                        Else
                            selectedOLAPData.AddSets(dimensionMemberList.Dimension, dimensionMemberList.Hierarchy, dimensionMemberList.GetSelectedMembers)
                        End If
                    End If


                    ' hasData tracks if a valid selection is made. This prevents blank data to be displayed when a dimension is dragged on.
                    ' 2. Retrieve data for report 
                    For Each olapReport In linkedReports
                        ' if OLAPData is attached to the report 
                        hasData = False
                        ' Linked reports with no content are skipped.
                        If olapReport.OlapDataContainer.Content IsNot Nothing Then
                            Dim reportOLAPData As Brinolin.OLAP.Data.OLAPData = olapReport.OlapDataContainer.Content.selectedItem.OLAPData
                            Dim oDimensionContainer As DimensionContainer = reportOLAPData.DimensionList.GetDimension(dimensionMemberList.Dimension, dimensionMemberList.Hierarchy)
                            If oDimensionContainer Is Nothing Then
                                ' Like the selected report, a linked report that lacks the
                                ' dimension gets it as a slicer.
                                oDimensionContainer = reportOLAPData.DimensionList.Add(dimensionMemberList.Dimension, dimensionMemberList.Hierarchy, DimensionContainer.DimensionType.Slicer)
                            End If
                            ' The linked list is rebuilt from scratch on each pass.
                            oDimensionContainer.MDXList.Clear()
                            If dimensionContainer IsNot Nothing Then
                                Dim ns As GUI.OLAPControls.NamedSet
                                For Each ns In dimensionMemberList.NamedSetsSelected
                                    ' Each named set is expanded into its members, one NoDrill set
                                    ' per position taken from that position's first member, so the
                                    ' linked report receives plain members rather than the named
                                    ' set itself.
                                    Dim namedSetCells As Cellset = Data.MDXBuilder.GetNamedSetCellSet(ns.Name, selectedOLAPData)
                                    Dim Pos As Position
                                    For Each Pos In namedSetCells.Axes(0).Positions
                                        Dim Mem As Member = Pos.Members(0)
                                        ' I have to disconnect the lists!
                                        oDimensionContainer.MDXList.Add(New Brinolin.OLAP.Data.MDXSet(Mem.UniqueName, Mem.UniqueName, OLAPConstants.DrillAction.NoDrill, Mem.LevelDepth))
                                    Next Pos
                                    hasData = True
                                Next ns
                                Dim oMdxSet As Brinolin.OLAP.Data.MDXSet
                                ' Each set is copied into a new MDXSet object, so the linked
                                ' report's list never holds the same objects as the selected
                                ' report's list.
                                For Each oMdxSet In dimensionContainer.MDXList
                                    ' 8. properties need not to be set, otherwise the mdx will not work
                                    ' there needs to be a difference between these two data sets (caption, parent, active)
                                    Dim newMdxSet = New Brinolin.OLAP.Data.MDXSet(oMdxSet.uniqueName, oMdxSet.MDX, oMdxSet.DrillAction, oMdxSet.LevelDepth)
                                    newMdxSet.Active = oMdxSet.Active
                                    ' fix caption problem
                                    newMdxSet.Dimension = CStr(oMdxSet.Active)
                                    newMdxSet.ParentUniqueName = oMdxSet.ParentUniqueName
                                    newMdxSet.UserSet = oMdxSet.UserSet
                                    newMdxSet.Caption = oMdxSet.Caption
                                    oDimensionContainer.MDXList.Add(newMdxSet)
                                    hasData = True
                                Next

                                ' Same rule as the selected report: a Measures slicer keeps only
                                ' its first entry.
                                If oDimensionContainer.Dimension = "Measures" And oDimensionContainer.GetDimensionType = DimensionContainer.DimensionType.Slicer Then
                                    oDimensionContainer.MDXList.RemoveRange(1, oDimensionContainer.MDXList.Count - 1)
                                End If

                                If hasData Then
                                    ' With empty rows or columns removed, changing one dimension
                                    ' can change which members on the other axes are empty. So
                                    ' each other non-slicer dimension that is maximized in that
                                    ' report's dimension manager is refreshed as well.
                                    If reportOLAPData.RemoveEmptyRows Or reportOLAPData.RemoveEmptyCols Then
                                        Dim oDimension As DimensionContainer
                                        For Each oDimension In reportOLAPData.DimensionList
                                            If oDimension.Dimension <> oDimensionContainer.Dimension And _
                                            Not oDimension.DimType = DimensionContainer.DimensionType.Slicer Then
                                                Dim oDimensionMemberList As GUI.OLAPControls.DimensionMemberContainer = Relations.FindDimensionManager(olapReport).GetDimension(oDimension.Dimension, oDimension.Hierarchy)
                                                If oDimensionMemberList.Maximized Then
                                                    Relations.FindDimensionManager(olapReport).OLAPDataChangedImpl(oDimension.Dimension, oDimension.Hierarchy)
                                                End If
                                            End If
                                        Next oDimension
                                    End If
                                    Relations.FindDimensionManager(olapReport).OLAPDataChangedImpl(oDimensionContainer.Dimension, oDimensionContainer.Hierarchy)
                                End If
                            End If
                            ' The manager's dirty flag is cleared and data is fetched for every
                            ' linked report with content, whether or not anything was copied.
                            Relations.FindDimensionManager(olapReport).SetDirtyFlag(False)
                            olapReport.OlapDataContainer.Content.GetOLAPData()
                        End If
                    Next olapReport
                    ' Resetting the selection and the dirty mark keeps the next pass from applying
                    ' this dimension again.
                    dimensionMemberList.NamedSetsSelected.Clear()
                    dimensionMemberList.GetSelectedMembers().Clear()
                    dimensionMemberList.IsDirty = False
                    dimensionMemberList.Refresh()
                End If
            Next

        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps IntelliMath and, unless it is locked, the IntelliChart on the grid's selection.
    ''' </summary>
    Friend Sub _olapGrid_AfterSelChange(ByVal sender As Object, ByVal e As RangeEventArgs) Handles _olapGrid.AfterSelChange
        Try
            SetIntelliMathData(e.NewRange)
            ' The chart follows the selection only when the chart option is on, the chart is not
            ' locked, and the grid has already fetched data.
            If Main._frmMain.IntelliChart AndAlso Not _bLockIntelliChart AndAlso _olapGrid.DataFetched Then
                _intelliChart.OLAPData = _olapGrid.GetOLAPDataFromSelection()
                _intelliChart.GetOLAPData()
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills rows 0 to 8 of column 1 in the statistics panel with aggregates over the range, in
    ''' this order: average, count, max, min, std, stdpop, sum, var, varpop. Each value is formatted
    ''' with four decimal places, and the window is then resized to fit the grid.
    ''' </summary>
    Friend Sub SetIntelliMathData(ByVal newRange As CellRange)
        Try
            If Main._frmMain.IntelliMath Then
                _frmIntelliMath.flxIntelliMath.SetData(0, 1, _olapGrid.Aggregate(AggregateEnum.Average, newRange).ToString("# ### ### ###.0000"))
                _frmIntelliMath.flxIntelliMath.SetData(1, 1, _olapGrid.Aggregate(AggregateEnum.Count, newRange).ToString("# ### ### ###.0000"))
                _frmIntelliMath.flxIntelliMath.SetData(2, 1, _olapGrid.Aggregate(AggregateEnum.Max, newRange).ToString("# ### ### ###.0000"))
                _frmIntelliMath.flxIntelliMath.SetData(3, 1, _olapGrid.Aggregate(AggregateEnum.Min, newRange).ToString("# ### ### ###.0000"))
                _frmIntelliMath.flxIntelliMath.SetData(4, 1, _olapGrid.Aggregate(AggregateEnum.Std, newRange).ToString("# ### ### ###.0000"))
                _frmIntelliMath.flxIntelliMath.SetData(5, 1, _olapGrid.Aggregate(AggregateEnum.StdPop, newRange).ToString("# ### ### ###.0000"))
                _frmIntelliMath.flxIntelliMath.SetData(6, 1, _olapGrid.Aggregate(AggregateEnum.Sum, newRange).ToString("# ### ### ###.0000"))
                _frmIntelliMath.flxIntelliMath.SetData(7, 1, _olapGrid.Aggregate(AggregateEnum.Var, newRange).ToString("# ### ### ###.0000"))
                _frmIntelliMath.flxIntelliMath.SetData(8, 1, _olapGrid.Aggregate(AggregateEnum.VarPop, newRange).ToString("# ### ### ###.0000"))
                _frmIntelliMath.flxIntelliMath.AutoSizeCols()
                ' Width reaches the right edge of column 1 plus a 20-pixel margin; height reaches
                ' the bottom of row 8, the last statistic, plus 50.
                _frmIntelliMath.Width = _frmIntelliMath.flxIntelliMath.Cols(1).Left + _frmIntelliMath.flxIntelliMath.Cols(1).Width + 20
                _frmIntelliMath.Height = _frmIntelliMath.flxIntelliMath.Rows(8).Top + _frmIntelliMath.flxIntelliMath.Rows(8).Height + 50
            End If
        Catch ex As Exception
            ' The error is rethrown instead of handled here, so the calling handler reports it.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Any change raised by the form's OLAP data marks the form dirty.
    ''' </summary>
    Private Sub od_OLAPDataChanged(ByVal sender As Object, ByVal e As Brinolin.OLAP.Data.OLAPDataChangedEventArgs) Handles _od.OLAPDataChanged
        Try
            _bIsDirty = True
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts dragging a member from the browser: the mouse is captured, the drag panel is loaded
    ''' with the member's caption and unique name, and the timer is enabled. The event is then
    ''' forwarded to the member-click handler, so open dialogs pick up the member too.
    ''' </summary>
    Private Sub OLAPBrowser_MemberDragged(ByVal sender As Object, ByVal e As GUI.OLAPControls.MemberClickedEventArgs) Handles olapBrowser.MemberDragged
        Try
            Dim xyPt As Point = MousePosition
            Me.Capture = True
            _dragPanel.MemberCaption = e.Caption
            _dragPanel.MemberUniqueName = e.UniqueName
            _dragPanel.DragType = DragPanel.DragObject.MemberName
            tmrDragPanel.Enabled = True
            _DimensionManager_MemberClicked(Me, e)
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A filter color change refreshes the selected report's content; nothing happens when no
    ''' report is selected.
    ''' </summary>
    Private Sub olapFilterSlider_ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles olapFilterSlider.ColorChanged
        Try
            If Main._frmMain.IsReportSelected Then
                reportContainer.SelectedReport.OlapDataContainer.Content.refresh()
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns the selected report's OLAP data, or Nothing when no report is selected.
    ''' </summary>
    Public Function GetOlapData() As Data.OLAPData
        Dim od As Data.OLAPData
        Try
            If Main._frmMain.IsReportSelected Then
                od = reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
            End If
            Return od
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
        Return od
    End Function

    ''' <summary>
    ''' Refetches the selected report's data only when its OLAP data is flagged dirty.
    ''' </summary>
    Public Sub GetDataInReport()
        Try
            If Main._frmMain.IsReportSelected Then
                Dim od As Data.OLAPData = Me.GetOlapData
                If od.DirtyFlag = True Then
                    reportContainer.SelectedReport.OlapDataContainer.Content.GetOLAPData()
                End If
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Only changes the user made through the remove control are applied; programmatic changes exit
    ''' here.
    ''' </summary>
    Private Sub layoutManagerContainer_RemoveEmptyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles layoutManagerContainer.RemoveEmptyChanged
        Try
            If Not _bUserClickedRemove Then Exit Sub
            If Main._frmMain.IsReportSelected Then
                ' Each value is compared first, so the property is assigned only when it actually
                ' differs.
                If Me.GetOlapData.RemoveEmptyRows <> layoutManagerContainer.RemoveEmptyCols Then
                    Me.GetOlapData.RemoveEmptyRows = layoutManagerContainer.RemoveEmptyCols
                End If
                If Me.GetOlapData.RemoveEmptyCols <> layoutManagerContainer.RemoveEmptyRows Then
                    Me.GetOlapData.RemoveEmptyCols = layoutManagerContainer.RemoveEmptyRows
                End If
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

End Class
