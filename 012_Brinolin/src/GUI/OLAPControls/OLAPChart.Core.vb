' Chart control that shows the result of an OLAP query and lets the user reshape that query by
' clicking on the chart. The query model in _olapData is turned into a cell set by MDXBuilder,
' GetOLAPData checks the result and calls AddSeries, and PostPaint then draws extra layers: a
' formula prompt, per-category sum boxes for stacked charts and a faint tint while the model is
' dirty. Mouse handlers keep the shared selection state: a Percent30 hatch marks selected points,
' _SeriesSel holds the clicked series, _dp holds a point being dragged during writeback, and a
' timer blinks a series whose legend item is hovered. Most query-changing actions first need
' DirtyFlag to be clear and a hand-written query to be converted, then edit the model and fetch
' again. Writeback runs as BeginWriteback, then drags recorded on MouseUp, then EndWriteback,
' which writes or discards the values and fetches again.
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Helper
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.Helper
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Statistics
Imports Brinolin.OLAP.Constants
Imports Brinolin.XML.Helper
Imports Brinolin.General.Attributes


#Const debug = DEBUG


Namespace GUI.OLAPControls

    <XmlRoot("ReportingChart"), OLAPDataConsumer(True)> _
    Partial Public Class OLAPChart
        Inherits Dundas.Charting.WinControl.Chart
        Implements IOLAPDataConsumer

#Region " Public Events "

        Public Event OLAPDataConsumerCreated(ByVal sender As Object, ByVal e As OLAPDataConsumerEventArgs) Implements Brinolin.OLAP.Helper.IOLAPDataConsumer.OLAPDataConsumerCreated


        Public Event SeriesAdded(ByVal sender As Object, ByVal e As System.EventArgs)
        ''' <summary>
        ''' Raised at the start of every mouse press on the chart, before any hit testing, with the
        ''' parent control and this chart as the arguments.
        ''' </summary>
        Public Event OLAPDataConsumerSelected(ByVal sender As Object, ByVal e As OLAPDataConsumerEventArgs) Implements IOLAPDataConsumer.OLAPDataConsumerSelected
        Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs) Implements IOLAPDataConsumer.BeforeContextMenuIsShown
        ''' <summary>
        ''' Raised on a single left click on a legend item or a data point, carrying the dimension,
        ''' hierarchy, caption and unique name of the clicked member.
        ''' </summary>
        Public Event MemberSelected(ByVal sender As Object, ByVal e As MemberSelectedEventArgs)
        Public Event DataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs) Implements Brinolin.OLAP.Helper.IOLAPDataConsumer.DataRetrieved
        ''' <summary>
        ''' Raised only through FireFormatResetEvent, so other code can ask listeners to reset
        ''' formatting without needing access to the event itself.
        ''' </summary>
        Public Event FormatResetEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        ''' <summary>
        ''' Raised by GetOLAPData just before the query runs, and only when CanGetData allows a
        ''' query, so listeners never see it for a model that has no row or column dimensions.
        ''' </summary>
        Public Event BeforeDataRetrieved(ByVal sender As Object, ByVal e As EventArgs) Implements Brinolin.OLAP.Helper.IOLAPDataConsumer.BeforeDataRetrieved
        ''' <summary>
        ''' Raised when a left click lands inside one of the sum boxes drawn in PostPaint. The style
        ''' kept for that category is passed to the handlers, and the chart is invalidated
        ''' afterwards so that changes made to that style object appear on the next paint.
        ''' </summary>
        Public Event ChartSumStyleBeforeSet(ByVal sender As Object, ByRef e As ChartSumStyle)
#End Region

#Region " Private Members "

        ''' <summary>
        ''' Query model for the chart. Declared WithEvents so that its OLAPDataChanged event marks
        ''' the model dirty, and DirtyFlag is what the drill, isolate and writeback actions check
        ''' before they act.
        ''' </summary>
        Private WithEvents _olapData As OLAPData
        ''' <summary>
        ''' Drives the blinking of a hovered legend series: MouseMove starts it with a 1000 ms first
        ''' delay, and each tick sets the interval back to 250 ms.
        ''' </summary>
        Private WithEvents _tmrHightLight As Timer
        ''' <summary>
        ''' Series chosen by the last left click on a data point; clicking a point of the same
        ''' series again clears it. ShowInSecondaryYAxis and ShowInPrimaryYAxis act on it.
        ''' </summary>
        Private _SeriesSel As Dundas.Charting.WinControl.Series
        ''' <summary>
        ''' Data point being dragged during writeback. It is set on mouse down only while
        ''' _bBeginWriteback is True, moved by MouseMove and cleared on MouseUp, so it is
        ''' non-Nothing only for the duration of a drag.
        ''' </summary>
        Private _dp As OLAPDataPoint
        ''' <summary>
        ''' Series that owns _dp; the two are passed together to the writeback list when the drag
        ''' ends.
        ''' </summary>
        Private _s As Dundas.Charting.WinControl.Series
        ''' <summary>
        ''' Cached result of the last query. The CellSet property builds it on first read, and
        ''' GetOLAPData and Drill replace it after every fetch.
        ''' </summary>
        Private _CellSet As ADOMD.Cellset
        Private _sMDX As String
        Private _bDataFetched As Boolean
        Private _sMemberUniqueName As String
        Private _ir1 As Integer
        Private _ir2 As Integer
        Private _ic1 As Integer
        Private _ic2 As Integer
        ''' <summary>
        ''' Tick count for the legend highlight; even counts switch the highlight on and odd counts
        ''' switch it off, so the series blinks. It is reset to 0 whenever the highlight stops.
        ''' </summary>
        Private _iHighLightCounter As Integer
        ''' <summary>
        ''' Shared font for the control and for the labels of all four axes, so every label starts
        ''' out at the same size.
        ''' </summary>
        Private _fnt As Font = New System.Drawing.Font("Arial", 8, FontStyle.Regular)
        ''' <summary>
        ''' Last mouse position, kept between mouse events so that a drag in 3D mode can compare the
        ''' new position with it and rotate the chart by a fixed step.
        ''' </summary>
        Private _iX As Integer
        Private _iY As Integer
        Private _iChartOptionsTabpage As Byte
        ''' <summary>
        ''' Name of the chart area under the last mouse press, taken from the hit test when one was
        ''' found.
        ''' </summary>
        Private _sChartArea As String
        Private _hitResult As Dundas.Charting.WinControl.HitTestResult
        Private _linkedReports As ArrayList
        ''' <summary>
        ''' Tracks whether Ctrl is held down. It is set and cleared by the key handlers and cleared
        ''' on focus loss; a held Ctrl keeps earlier point selections on click and inverts Expand
        ''' for a double-click drill.
        ''' </summary>
        Private _bCtrlDown As Boolean
        ''' <summary>
        ''' The axis-font flag and the axis-max flag below are kept as opposites by the AxisFont and
        ''' AxisMax setters; the constructor starts with the max flag set.
        ''' </summary>
        Private _bAxisFontChange As Boolean
        Private _bAxisMaxChange As Boolean
        Private _condColorer As IConditionalColoring 'non-serializable
        Private _seriesChartType As Dundas.Charting.WinControl.SeriesChartType
        Public _frmIntelliMath As frmIntelliMath
        Private _frmChartOptions As frmChartOptions
        ''' <summary>
        ''' Guards GetOLAPData against re-entry while the default chart options are being saved,
        ''' because saving calls back into GetOLAPData.
        ''' </summary>
        Private _bSavingDefaultOptions As Boolean
        Private _bDrillDownEnabled As Boolean
        Private _formulaEditor As ChartFormulaEditor
        Friend _frmFilter As frmFilter
        Friend _frmSort As frmSort
        Private _bDrawFormulaText As Boolean
        Private _selectedMembers As SelectedMemberList
        Private _bAutoExecute As Boolean
        Private _bBeginWriteback As Boolean
        Private _info As Information
        ''' <summary>
        ''' Collects the series and point of each finished drag while writeback is active;
        ''' EndWriteback either writes these values or throws them away, and clears the list in both
        ''' cases.
        ''' </summary>
        Private _writebackValueList As WritebackValueList
        Private _hitObject As Object
        ''' <summary>
        ''' Backing field of ShowSum; when True, PostPaint draws a sum box above each category of a
        ''' stacked column or stacked area chart.
        ''' </summary>
        Private _bDrawDatapointsSum As Boolean
        Private _bUpdateLinkedReports As Boolean
        ''' <summary>
        ''' Context menu built on the first right click and reused after that, instead of being
        ''' built again for every click.
        ''' </summary>
        Private _ctxMenu As ContextMenu
        Private _cmbColor As ColorComboBox
        ''' <summary>
        ''' Series whose legend item the mouse is over; SetSelectedStatus(True) hatches only this
        ''' series.
        ''' </summary>
        Private _seriesHighlight As Dundas.Charting.WinControl.Series
        ''' <summary>
        ''' Cursor states saved on mouse down, before the cursors are switched off for a point
        ''' click, and put back by MouseUp when a drag ends.
        ''' </summary>
        Private _bCursorXEnabled As Boolean
        Private _bCursorYEnabled As Boolean
        ''' <summary>
        ''' Screen rectangles of the sum boxes, rebuilt on every paint. Item i belongs to category i
        ''' and to style i in _chartSumStyleList, which lets a click be matched to a style.
        ''' </summary>
        Private _chartSumRectangles As ArrayList
        ''' <summary>
        ''' Per-category styles for the sum boxes. PostPaint adds a default style for each category
        ''' that has none yet, so the list only grows.
        ''' </summary>
        Private _chartSumStyleList As ChartSumStyleList

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Drills down on the first selected data point only. Expand is forced to False for the
        ''' drill and set back to its earlier value in Finally; with debug defined, the Try block is
        ''' not compiled and exceptions pass through without being wrapped.
        ''' </summary>
        <CustomMenuItem("Drill Down", 0)> _
         Public Sub DrillDown()
            ' Captured before the checks so that Finally has a value to restore even when the
            ' method exits early at a prompt.
            Dim bExpand As Boolean = _olapData.Expand
#If Not debug Then
            Try
#End If
                ' A stale model is never drilled: the user may refresh, but both answers leave the
                ' method, so the drill needs a second request after the refresh.
                If _olapData.DirtyFlag Then
                    Dim res As DialogResult
                    res = MessageBox.Show("You must refresh the chart before performing the required action." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Do you want to refresh the chart?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If res = DialogResult.Yes Then
                        Me.GetOLAPData()
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If
                ' A hand-written query cannot be drilled. ConvertManualQuery decides whether it
                ' may be replaced; on success the generated query is fetched and the drill goes
                ' on, otherwise the action is dropped.
                If _olapData.UserMDX Then
                    'Do not allow this action when the user has manually created a MDX query
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If
                Dim dp As Dundas.Charting.WinControl.DataPoint
                ' Selected points are those whose hatch is Percent30, set by a left click in
                ' MouseDown; the list is ordered by series and then by point.
                Dim list As ArrayList = Me.GetSelectedDatapoints()
                Dim index As Integer = 0
                ' Read again after a possible refresh, so Finally puts back the value in effect
                ' right before Expand is forced to False.
                bExpand = _olapData.Expand
                _olapData.Expand = False
                ' Every selected point is visited, but only index 0 is drilled, so with several
                ' points selected via Ctrl only the first in series order takes effect.
                For Each dp In list
                    If index = 0 Then
                        Drill(dp, Brinolin.OLAP.Constants.OLAPConstants.DrillAction.DrillDown)
                    End If
                    index += 1
                Next
#If Not debug Then
            Catch exc As Exception
                ' Wraps the exception while keeping its message, and keeps the original as the
                ' inner exception for diagnosis.
                Throw New Exception(exc.Message, exc)
            Finally
                _olapData.Expand = bExpand
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Drills up on the first selected data point only, using the same dirty and manual-query
        ''' checks as DrillDown and with Expand forced to False for the drill.
        ''' </summary>
        <CustomMenuItem("Drill Up", 1)> _
        Public Sub DrillUp()
            Dim bExpand As Boolean = _olapData.Expand
#If Not debug Then
            Try
#End If
                If _olapData.DirtyFlag Then
                    Dim res As DialogResult
                    res = MessageBox.Show("You must refresh the chart before performing the required action." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Do you want to refresh the chart?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If res = DialogResult.Yes Then
                        Me.GetOLAPData()
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If
                If _olapData.UserMDX Then
                    'Do not allow this action when the user has manually created a MDX query
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If

                Dim dp As Dundas.Charting.WinControl.DataPoint
                Dim list As ArrayList = Me.GetSelectedDatapoints()
                Dim index As Integer = 0
                ' Saved again at this point so the Finally below restores the value in effect
                ' before the drill changed it.
                bExpand = _olapData.Expand
                _olapData.Expand = False
                For Each dp In list
                    ' Only the first selected point is drilled up; any other points chosen with
                    ' Ctrl are ignored.
                    If index = 0 Then
                        Drill(dp, Brinolin.OLAP.Constants.OLAPConstants.DrillAction.DrillUp)
                    End If
                    index += 1
                Next
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            Finally
                _olapData.Expand = bExpand
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Applies a drill-up to each selected point with Expand forced to True, in contrast to
        ''' DrillUp, which acts on one point with Expand False.
        ''' </summary>
        <CustomMenuItem("Contract", 2)> _
        Public Sub Contract()
            Dim bExpand As Boolean = _olapData.Expand
#If Not debug Then
            Try
#End If
                If _olapData.DirtyFlag Then
                    Dim res As DialogResult
                    res = MessageBox.Show("You must refresh the chart before performing the required action." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Do you want to refresh the chart?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If res = DialogResult.Yes Then
                        Me.GetOLAPData()
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If
                If _olapData.UserMDX Then
                    'Do not allow this action when the user has manually created a MDX query
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If
                bExpand = _olapData.Expand
                ' Expand True changes how Drill treats top-level points: a drill-up on a point at
                ' level depth 0 is allowed only while Expand is set.
                _olapData.Expand = True

                Dim dp As Dundas.Charting.WinControl.DataPoint
                Dim list As ArrayList = GetSelectedDatapoints()
                ' Unlike DrillDown and DrillUp, every selected point is drilled, in
                ' series-then-point order.
                For Each dp In list
                    Drill(dp, Brinolin.OLAP.Constants.OLAPConstants.DrillAction.DrillUp)
                Next
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            Finally
                _olapData.Expand = bExpand
            End Try
#End If
        End Sub


        ''' <summary>
        ''' Applies a drill-down to each selected point with Expand forced to True, the multi-point
        ''' counterpart of DrillDown.
        ''' </summary>
        <CustomMenuItem("Expand", 3, True)> _
        Public Sub Expand()
            Dim bExpand As Boolean = _olapData.Expand
#If Not debug Then
            Try
#End If
                If _olapData.DirtyFlag Then
                    Dim res As DialogResult
                    res = MessageBox.Show("You must refresh the chart before performing the required action." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Do you want to refresh the chart?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If res = DialogResult.Yes Then
                        Me.GetOLAPData()
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If
                If _olapData.UserMDX Then
                    'Do not allow this action when the user has manually created a MDX query
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If
                bExpand = _olapData.Expand
                _olapData.Expand = True

                Dim dp As Dundas.Charting.WinControl.DataPoint
                Dim list As ArrayList = GetSelectedDatapoints()
                ' Drill checks each point's ChildCount itself, so selected leaf members are
                ' skipped without error.
                For Each dp In list
                    Drill(dp, Brinolin.OLAP.Constants.OLAPConstants.DrillAction.DrillDown)
                Next
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            Finally
                _olapData.Expand = bExpand
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Removes the selected members from the innermost column dimension by adding them as
        ''' except sets, then marks the model dirty and fetches again.
        ''' </summary>
        <CustomMenuItem("Eliminate", 4)> _
        Public Sub Eliminate()
#If Not debug Then
            Try
#End If
                If _olapData.DirtyFlag Then
                    Dim res As DialogResult
                    res = MessageBox.Show("You must refresh the chart before performing the required action." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Do you want to refresh the chart?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If res = DialogResult.Yes Then
                        Me.GetOLAPData()
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If
                If _olapData.UserMDX Then
                    'Do not allow this action when the user has manually created a MDX query
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If

                Dim dp As OLAPDataPoint
                Dim list As ArrayList = GetSelectedDatapoints()
                Dim cnt As Integer = 0
                Dim [set] As MDXSet
                Dim uniqueNameSetStart As String
                Dim sets As ArrayList = New ArrayList
                ' Innermost column dimension, found by index Count - 1; with two column dimensions
                ' that is index 1. The points on the chart belong to this dimension.
                Dim container As DimensionContainer = _OLAPData.DimensionList.GetDimension(_OLAPData.DimensionList.CountDimensions(DimensionContainer.DimensionType.Col) - 1, DimensionContainer.DimensionType.Col)
                For Each dp In list
                    If cnt = 0 Then
                        uniqueNameSetStart = container.Dimension
                    End If
                    ' Each point is wrapped as a one-member set, with its unique name as both its
                    ' start and its end, with no drill action and at the point's level depth.
                    [set] = New MDXSet(dp.UniqueName, dp.UniqueName, OLAP.Constants.OLAPConstants.DrillAction.NoDrill, dp.LevelDepth)
                    sets.Add([set])
                    cnt += 1
                Next
                ' With no selected points nothing changes and no query runs.
                If sets.Count <> 0 Then
                    _OLAPData.DirtyFlag = True
                    _OLAPData.AddExceptSets(container.Dimension, container.Hierarchy, sets)
                    GetOLAPData()
                End If
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Replaces the selection on the innermost column dimension with just the selected members,
        ''' skipping members that are formulas or properties, then fetches again.
        ''' </summary>
        <CustomMenuItem("Isolate", 5, True)> _
        Public Sub Isolate()
#If Not debug Then
            Try
#End If
                If _olapData.DirtyFlag Then
                    Dim res As DialogResult
                    res = MessageBox.Show("You must refresh the chart before performing the required action." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Do you want to refresh the chart?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If res = DialogResult.Yes Then
                        Me.GetOLAPData()
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If
                If _olapData.UserMDX Then
                    'Do not allow this action when the user has manually created a MDX query
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If

                Dim dp As OLAPDataPoint
                Dim list As ArrayList = GetSelectedDatapoints()
                Dim cnt As Integer = 0
                Dim [set] As MDXSet
                Dim uniqueNameSetStart As String
                Dim sets As ArrayList = New ArrayList
                Dim hierarchyNameStart As String

                Dim container As DimensionContainer = _OLAPData.DimensionList.GetDimension(_OLAPData.DimensionList.CountDimensions(DimensionContainer.DimensionType.Col) - 1, DimensionContainer.DimensionType.Col)
                For Each dp In list
                    If cnt = 0 Then
                        ' On the first selected point the existing selection on the dimension is
                        ' cleared, so what follows is added to an empty dimension.
                        _OLAPData.ClearDimension(container.Dimension, container.Hierarchy)
                        uniqueNameSetStart = container.Dimension
                        hierarchyNameStart = container.Hierarchy
                    End If
                    ' Formula and property members are not plain members of the dimension, so they
                    ' are left out of the new sets.
                    If Not _OLAPData.FormulaList.ExistsByUniqueName(dp.UniqueName) And Not _OLAPData.PropertyList.ExistsByUniqueName(dp.UniqueName) Then
                        [set] = New MDXSet(dp.UniqueName, dp.UniqueName, OLAP.Constants.OLAPConstants.DrillAction.NoDrill, dp.LevelDepth)
                        sets.Add([set])
                    End If
                    cnt += 1
                Next
                ' Named sets on the dimension are cleared only when at least one point was
                ' selected, because the start name is assigned only on the first loop pass.
                If uniqueNameSetStart IsNot Nothing Then
                    _OLAPData.NamedSetList.Clear(uniqueNameSetStart, hierarchyNameStart)
                End If
                ' If every selected point was a formula or a property, the dimension has already
                ' been cleared but no sets are added and no query runs.
                If sets.Count <> 0 Then
                    _OLAPData.DirtyFlag = True
                    _OLAPData.AddSets(container.Dimension, container.Hierarchy, sets)
                    GetOLAPData()
                End If
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Moves the selected series to the secondary Y axis. When that axis is not yet switched
        ''' on, it first takes the primary axis's label format and font and gets automatic limits.
        ''' </summary>
        <CustomMenuItem("Show In Secondary YAxis", 7, True)> _
        Public Sub ShowInSecondaryYAxis()

#If Not debug Then
            Try
#End If
                If Not _SeriesSel Is Nothing Then
                    If Me.GetChartArea.AxisY2.Enabled = Dundas.Charting.WinControl.AxisEnabled.[False] Or Me.GetChartArea.AxisY2.Enabled = Dundas.Charting.WinControl.AxisEnabled.Auto Then
                        Me.GetChartArea.AxisY2.LabelStyle.Format = Me.GetChartArea.AxisY.LabelStyle.Format
                        ' NaN limits tell the chart to scale this axis from the data rather than
                        ' keep earlier fixed bounds.
                        Me.GetChartArea.AxisY2.Maximum = Double.NaN
                        Me.GetChartArea.AxisY2.Minimum = Double.NaN
                        Me.ChartAreas.Item("Default").AxisY2.LabelStyle.Font = Me.ChartAreas.Item("Default").AxisY.LabelStyle.Font
                    End If
                    ' The series is moved before the query runs again, so the new data is drawn
                    ' against the axis chosen here.
                    _SeriesSel.YAxisType = Dundas.Charting.WinControl.AxisType.Secondary
                    GetOLAPData()
                Else
                    MessageBox.Show("You must first select a series before showing it on the secondary Y-axis.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Moves the selected series back to the primary Y axis; with no series selected, every
        ''' series is moved to it.
        ''' </summary>
        <CustomMenuItem("Show In Primary YAxis", 6, False)> _
        Public Sub ShowInPrimaryYAxis()
#If Not debug Then
            Try
#End If
                Dim [set] As Dundas.Charting.WinControl.Series
                Dim zeroSeries As Boolean = True
                If _SeriesSel Is Nothing Then
                    For Each [set] In Me.Series
                        [set].YAxisType = Dundas.Charting.WinControl.AxisType.Primary
                    Next
                    Me.GetOLAPData()
                    Exit Sub
                End If
                _SeriesSel.YAxisType = Dundas.Charting.WinControl.AxisType.Primary
                For Each [set] In Me.Series
                    If [set].YAxisType = Dundas.Charting.WinControl.AxisType.Secondary Then
                        zeroSeries = False
                    End If
                Next
                GetOLAPData()

#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub


#End Region

#Region " Properties "

        ''' <summary>
        ''' Central refresh. When both axes have dimensions, it runs the query, clears DirtyFlag and
        ''' checks that the result has two axes with at least one position each; otherwise it hides
        ''' the chart and shows a message through the parent, which must be an OLAPDataContainer.
        ''' </summary>
        <CustomMenuItem("Retrieve Data", 8, True)> _
        Public Sub GetOLAPData()
#If Not debug Then
            Try
#End If
                ' CanGetData is False when either the row or the column side has no dimension; the
                ' else branch then hides the chart without running a query.
                If CanGetData() Then
                    RaiseEvent BeforeDataRetrieved(Me, New EventArgs)
                    ' The information label is refreshed at once so it is painted before the query
                    ' call blocks the UI thread.
                    _info.Text = "Retrieving data..."
                    _info.Visible = True
                    _info.Refresh()
                    Me.CellSet = MDXBuilder.GETOLAPData(Me.OLAPData, False)
                    ' DirtyFlag is cleared right after the query and before the result is checked,
                    ' so an empty result also counts as up to date.
                    _OLAPData.DirtyFlag = False

                    ' A result without exactly two axes cannot be drawn as series against
                    ' categories, so the chart is hidden and the parent shows the no-data message
                    ' without an error state.
                    If Me.CellSet.Axes.Count <> 2 Then
                        'Error in CellSet
                        Me.Visible = False
                        'Do not raise this event here !!!
                        _bDataFetched = False
                        CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"
                        CType(Me.Parent, OLAPDataContainer).IsError = False
                        Exit Sub
                    End If

                    'Error in CellSet
                    If Me.CellSet.Axes(0).Positions.Count = 0 Or Me.CellSet.Axes(1).Positions.Count = 0 Then
                        ' A result with zero positions on either axis has nothing to plot; the
                        ' chart and the information label are hidden and the no-data message is
                        ' shown.
                        Me.Visible = False
                        _info.Visible = False
                        CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"
                        CType(Me.Parent, OLAPDataContainer).IsError = False
                        _bDataFetched = False
                        Exit Sub
                    End If

                    Me.Visible = True

                    ' AddSeries rebuilds the series from the new cell set, and Refresh paints it
                    ' before the chart is flagged as fetched.
                    Me.AddSeries()
                    Me.Refresh()
                    Me.DataFetched = True
                    _info.Visible = False


                    ' A chart area with zero width or height gets the default layout. The chart
                    ' options for tab page 0 are loaded and saved without showing the form.
                    ' Save calls SetChartType, which comes back here: the layout is set once, not again from inside.
                    If (Me.GetChartArea.Position.Width = 0 Or Me.GetChartArea.Position.Height = 0) AndAlso Not _bSavingDefaultOptions Then
                        ' The options form is created for tab page 0 and never shown; LoadSettings
                        ' followed by Save applies the current settings, which gives the chart
                        ' area a usable layout.
                        Dim [of] As New frmChartOptions(Me, 0)
                        _bSavingDefaultOptions = True
                        Try
                            [of].LoadSettings()
                            [of].Save()
                        Finally
                            _bSavingDefaultOptions = False
                        End Try
                        [of] = Nothing
                    End If
                    Me.Refresh()
                Else
                    _info.Visible = False
                    Me.Visible = False
                    Me.DataFetched = False
                    CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"
                End If
                ' Reached on success and on the no-dimension path; the early exits above set
                ' IsError themselves.
                CType(Me.Parent, OLAPDataContainer).IsError = False
#If Not debug Then
            Catch exc As System.Exception
                ' Errors are not rethrown: the chart is hidden and the parent shows the innermost
                ' exception's message in its error state.
                Me.Visible = False
                Me.DataFetched = False
                _info.Visible = False
                CType(Me.Parent, OLAPDataContainer).IsError = True
                CType(Me.Parent, OLAPDataContainer).Message = exc.GetBaseException.Message
            Finally
            End Try
#End If
        End Sub

        Public Sub Reset()
#If Not debug Then
            Try
#End If
#If Not debug Then
            Catch exc As System.Exception
            Finally
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Lets outside code raise FormatResetEvent; any handler exception is wrapped with its
        ''' message kept.
        ''' </summary>
        Public Sub FireFormatResetEvent()
#If Not debug Then
            Try
#End If
                RaiseEvent FormatResetEvent(Me, New EventArgs)
#If Not debug Then
            Catch exc As System.Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Puts the chart into writeback mode, after which a left click on a point starts a drag
        ''' that changes its value. A hand-written query is converted first, then a stale model must
        ''' be refreshed; unlike the drill actions, a Yes answer refreshes and goes on into
        ''' writeback mode.
        ''' </summary>
        Public Sub BeginWriteback()
#If Not debug Then
            Try
#End If
                If _olapData.UserMDX Then
                    'Do not allow this action when the user has manually created a MDX query
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If

                If _olapData.DirtyFlag Then
                    Dim res As DialogResult
                    res = MessageBox.Show("Report is not updated." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Do you want to update report?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If res = DialogResult.No Then
                        Exit Sub
                    Else
                        GetOLAPData()
                    End If
                End If
                ' Values from any earlier writeback session are discarded so that only drags from
                ' this session are written.
                _writebackValueList.Clear()
                _bBeginWriteback = True
#If Not debug Then
            Catch exc As Exception
                ClientHelper.HandleException(exc)
            End Try
#End If
        End Sub

        Public Function GetChartSumStyleList() As ChartSumStyleList
            Return _chartSumStyleList
        End Function

        Public Sub SetChartSumStyleList(ByVal list As ChartSumStyleList)
            _chartSumStyleList = list
        End Sub

        Public ReadOnly Property GetBeginWriteback() As Boolean
            Get
                Return _bBeginWriteback
            End Get
        End Property

        ''' <summary>
        ''' Leaves writeback mode; writeback True writes the collected values, False discards them,
        ''' and the data is fetched again in both cases so the chart shows the values stored in the
        ''' cube.
        ''' </summary>
        Public Sub EndWriteback(ByVal writeback As Boolean)

#If Not debug Then
            Try
#End If
                Me.Cursor = Cursors.WaitCursor
                ' Cleared first so that mouse presses during the write no longer start drags.
                _bBeginWriteback = False
                If writeback Then
                    _writebackValueList.Writeback(Me)
                    Me.Refresh()
                Else
                    _writebackValueList.Clear()
                    Me.Refresh()
                End If
                ' Fetched again even after a discard, so points dragged on screen go back to their
                ' stored values.
                GetOLAPData()
#If Not debug Then
            Catch exc As Exception
                ClientHelper.HandleException(exc)
            Finally
                ' The list is cleared again here so that a failed write does not leave values to
                ' be written later.
                _writebackValueList.Clear()
                Me.Cursor = Cursors.Default
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Setting this flag always sets AxisMax to the opposite value, so after any assignment
        ''' exactly one of the two is True.
        ''' </summary>
        Public Property AxisFont() As Boolean
            Get
                Return _bAxisFontChange
            End Get
            Set(ByVal Value As Boolean)
                _bAxisFontChange = Value
                _bAxisMaxChange = Not Value
            End Set
        End Property

        ''' <summary>
        ''' Hatches and thickens the border of _seriesHighlight when selected is True; every other
        ''' series, or all series when selected is False, goes back to no hatch and a 1-pixel
        ''' border. The highlight timer calls this with alternating values to make the series blink.
        ''' </summary>
        Public Sub SetSelectedStatus(ByVal selected As Boolean)
#If Not debug Then
            Try
#End If
                Dim [set] As Dundas.Charting.WinControl.Series
                For Each [set] In Me.Series
                    If selected And _seriesHighlight Is [set] Then
                        [set].BackHatchStyle = Dundas.Charting.WinControl.ChartHatchStyle.Percent25
                        [set].BorderWidth = 2
                    Else
                        [set].BackHatchStyle = Dundas.Charting.WinControl.ChartHatchStyle.None
                        [set].BorderWidth = 1
                    End If
                Next
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        Public Function GetMemberNameList() As MemberNameList
            Return _OLAPData.MemberNameList
        End Function

        ''' <summary>
        ''' Mirror of AxisFont: assigning True here sets the axis-font flag to False, and the
        ''' reverse.
        ''' </summary>
        Public Property AxisMax() As Boolean
            Get
                Return _bAxisMaxChange
            End Get
            Set(ByVal Value As Boolean)
                _bAxisFontChange = Not Value
                _bAxisMaxChange = Value
            End Set
        End Property

        Public Property ChartOptionsTabpage() As Byte
            Get
                Return _iChartOptionsTabpage
            End Get
            Set(ByVal Value As Byte)
                _iChartOptionsTabpage = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns a copy of the whole query model; the selected points are not consulted, so
        ''' changes to the copy do not reach this chart.
        ''' </summary>
        Public Function GetOLAPDataFromSelection() As OLAPData Implements IOLAPDataConsumer.GetOLAPDataFromSelection
#If Not debug Then
            Try
#End If
                Dim od As OLAPData = _OLAPData.GetOLAPDataCopy
                Return od
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Function

        ''' <summary>
        ''' Opens the filter form without blocking the caller and keeps a reference in _frmFilter so
        ''' that later clicks on members can fill its tuple box. When the user refuses to convert a
        ''' hand-written query, Nothing is returned.
        ''' </summary>
        Public Function ShowFilter() As frmFilter
#If Not debug Then
            Try
#End If
                If _OLAPData.UserMDX Then
                    'Do not allow this action when the user has manually created a MDX query
                    If General.ConvertManualQuery(_OLAPData) Then
                        _OLAPData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Function
                    End If
                End If
                _frmFilter = New frmFilter(Me.OLAPData)
                _frmFilter.Owner = Me.FindForm
                _frmFilter.Show()
                Return _frmFilter
#If Not debug Then
            Catch exc As System.Exception
                Throw New Exception(exc.Message, exc)
            Finally
            End Try
#End If
        End Function

        Public Function GetRandomColor() As Integer

#If Not debug Then
            Try
#End If
                ' Next excludes its upper bound, so the result is in the range 0 to 3382.
                Dim iMaxColor As Integer = 3383
                Dim iColor As Integer
                Dim r As New Random
                iColor = r.Next(0, iMaxColor)
                Return iColor
#If Not debug Then
            Catch exc As System.Exception
                Throw New System.Exception(exc.Message, exc)
            End Try
#End If
        End Function

        ''' <summary>
        ''' Opens the sort form without blocking the caller, under the same hand-written-query rule
        ''' as ShowFilter; the reference in _frmSort lets member clicks fill its tuple box.
        ''' </summary>
        Public Sub ShowSort()
#If Not debug Then
            Try
#End If
                If _olapData.UserMDX Then
                    'Do not allow this action when the user has manually created a MDX query
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If
                _frmSort = New frmSort(Me.OLAPData)
                _frmSort.Owner = Me.FindForm
                _frmSort.Show()
#If Not debug Then
            Catch exc As System.Exception
                Throw New Exception(exc.Message, exc)
            Finally
            End Try
#End If
        End Sub

        ''' <summary>
        ''' The options form needs fetched data; it opens modally on the tab page last stored in
        ''' ChartOptionsTabpage.
        ''' </summary>
        Public Sub ShowChartOptions()
#If Not debug Then
            Try
#End If
                If Me.DataFetched = True Then
                    _frmChartOptions = New frmChartOptions(Me, Me._iChartOptionsTabpage)
                    _frmChartOptions.ShowDialog()
                Else
                    MessageBox.Show("You must get data before you can set options for a chart.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Shows the same form instance on every call after the first, so its state is kept between
        ''' openings.
        ''' </summary>
        Public Sub ShowIntelliMath()
#If Not debug Then
            Try
#End If
                If Not _frmIntelliMath Is Nothing Then
                    _frmIntelliMath.Show()
                    Exit Sub
                End If
                _frmIntelliMath = New frmIntelliMath
                _frmIntelliMath.Show()


#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        Public Property ConditionalColorer() As IConditionalColoring
            Get
                Return _condColorer
            End Get
            Set(ByVal Value As IConditionalColoring)
                _condColorer = Value
            End Set
        End Property

        Public ReadOnly Property Database() As String
            Get
                Return _OLAPData.Database
            End Get
        End Property

        Public Property ChartArea() As String
            Get
                Return _sChartArea
            End Get
            Set(ByVal Value As String)
                _sChartArea = Value
            End Set
        End Property

        Public Property MemberUniqueName() As String
            Get
                Return _sMemberUniqueName
            End Get
            Set(ByVal Value As String)
                _sMemberUniqueName = Value
            End Set
        End Property

        ''' <summary>
        ''' Clearing the selection through this setter also removes the hatch from the series that
        ''' was selected; setting a new series does not hatch it.
        ''' </summary>
        Public Property SeriesSel() As Dundas.Charting.WinControl.Series
            Get
                Return _SeriesSel
            End Get
            Set(ByVal Value As Dundas.Charting.WinControl.Series)
                If Value Is Nothing AndAlso Not SeriesSel Is Nothing Then
                    SeriesSel.BackHatchStyle = Dundas.Charting.WinControl.ChartHatchStyle.None
                End If
                _SeriesSel = Value
            End Set
        End Property

        Public Property DataFetched() As Boolean
            Get
                Return _bDataFetched
            End Get
            Set(ByVal Value As Boolean)
                _bDataFetched = Value
            End Set
        End Property

        ''' <summary>
        ''' Reading this when no cell set is cached runs a query at once and caches the result;
        ''' callers should expect the first read to block.
        ''' </summary>
        Public Property CellSet() As ADOMD.Cellset
            Get
                If _CellSet Is Nothing Then
                    _CellSet = MDXBuilder.GETOLAPData(_OLAPData, True)
                End If
                Return _CellSet
            End Get
            Set(ByVal Value As ADOMD.Cellset)
                _CellSet = Value
            End Set
        End Property

        Public Property MDX() As String
            Get
                Return _sMDX
            End Get
            Set(ByVal Value As String)
                _sMDX = Value
            End Set
        End Property

        Public Property UpdateLinkedReports() As Boolean
            Get
                Return _bUpdateLinkedReports
            End Get
            Set(ByVal Value As Boolean)
                _bUpdateLinkedReports = Value
            End Set
        End Property

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Both axes need at least one dimension, for example one row dimension and zero column
        ''' dimensions gives False.
        ''' </summary>
        Private Function CanGetData() As Boolean
#If Not debug Then
            Try
#End If

                Dim bCanRetrieveData As Boolean = True
                If Me.OLAPData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Col).Count = 0 Then
                    bCanRetrieveData = False
                End If
                If Me.OLAPData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Row).Count = 0 Then
                    bCanRetrieveData = False
                End If
                Return bCanRetrieveData

#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            Finally
            End Try
#End If
        End Function

        ''' <summary>
        ''' Reports whether the user may move the X cursor; the overload taking a Boolean switches
        ''' it on or off.
        ''' </summary>
        Private Function CursorXEnabled() As Boolean
#If Not debug Then
            Try
#End If
                If GetChartArea.CursorX.UserEnabled Then
                    Return True
                End If
                Return False
#If Not debug Then
            Catch exc As System.Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Function

        Private Function CursorYEnabled() As Boolean
#If Not debug Then
            Try
#End If
                If GetChartArea.CursorY.UserEnabled Then
                    Return True
                End If
                Return False
#If Not debug Then
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
#End If
        End Function

#End Region

#Region " Constructors "

        ''' <summary>
        ''' All defaults are set in Initialize, so the chart is fully configured as soon as it is
        ''' constructed.
        ''' </summary>
        Public Sub New()
#If Not debug Then
            Try
#End If
                Me.Initialize()
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            Finally
            End Try
#End If
        End Sub

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Sets the default look and state. "ChartArea1" is added before any GetChartArea call
        ''' because GetChartArea looks that name up and fails without it.
        ''' </summary>
        Private Sub Initialize()
#If Not debug Then
            Try
#End If
                'Default parameers that can be overruled
                'by options settings
                Me.Dock = DockStyle.Fill
                _bAutoExecute = False
                _bCursorXEnabled = False
                _bCursorYEnabled = False
                _iHighLightCounter = 0

                Me._cmbColor = New ColorComboBox
                Me._tmrHightLight = New Timer()
                ' 250 ms is the blink step; MouseMove raises it to 1000 ms for the first tick
                ' only, and the tick handler sets it back.
                Me._tmrHightLight.Interval = 250

                _info = New Information("Retrieving data...")
                _info.Visible = False
                ' The information label is a child control centred by the Resize handler and shown
                ' only while a query runs.
                Me.Controls.Add(_info)

                Me._writebackValueList = New WritebackValueList
                Me._bUpdateLinkedReports = True

                Me._selectedMembers = New SelectedMemberList

                Me._seriesChartType = Dundas.Charting.WinControl.SeriesChartType.Column
                Me._iChartOptionsTabpage = 0

                Me._chartSumRectangles = New ArrayList
                _chartSumStyleList = New ChartSumStyleList
                _bDrawDatapointsSum = False

                Me.ChartAreas.Add("ChartArea1")
                _bCtrlDown = False
                Me._bDrillDownEnabled = True
                Me._linkedReports = New ArrayList
                Me._bAxisMaxChange = True

                Me._sChartArea = "ChartArea1"

                Me.Font = _fnt
                Me.GetChartArea.Position.Auto = True
                ' Thousands separators with two decimals, for example 1234.5 is shown as
                ' "1,234.50".
                Me.GetChartArea.AxisY.LabelStyle.Format = "#,#.00"
                'Equally sized fonts for both Y axes
                Me.GetChartArea.AxisY2.LabelStyle.Font = Me.GetChartArea.AxisY.LabelStyle.Font
                ' The secondary axes copy the primary axes' label settings so both sides look
                ' alike when a series is moved to Y2.
                Me.GetChartArea.AxisY2.LabelStyle.FontAngle = Me.GetChartArea.AxisY.LabelStyle.FontAngle
                Me.GetChartArea.AxisY2.LabelStyle.Interval = Me.GetChartArea.AxisY.LabelStyle.Interval
                Me.GetChartArea.AxisY2.LabelStyle.Format = Me.GetChartArea.AxisY.LabelStyle.Format

                Me.GetChartArea.AxisX2.LabelStyle.Font = Me.GetChartArea.AxisX.LabelStyle.Font
                Me.GetChartArea.AxisX2.LabelStyle.FontAngle = Me.GetChartArea.AxisX.LabelStyle.FontAngle
                Me.GetChartArea.AxisX2.LabelStyle.Interval = Me.GetChartArea.AxisX.LabelStyle.Interval
                Me.GetChartArea.AxisX2.LabelStyle.Format = Me.GetChartArea.AxisX.LabelStyle.Format

                Me.Titles.Add(New Dundas.Charting.WinControl.Title("Default"))
                Me.Titles(0).Visible = False
                Me._bDrawFormulaText = True
                Me.BackColor = System.Drawing.Color.LightSteelBlue
                Me.BackGradientEndColor = System.Drawing.Color.LightSteelBlue
                Me.BackGradientType = Dundas.Charting.WinControl.GradientType.VerticalCenter
                Me.Legends("Default").BorderColor = Color.Black
                Me.Legends("Default").BorderStyle = Dundas.Charting.WinControl.ChartDashStyle.Solid
                Me.Legends("Default").Docking = Dundas.Charting.WinControl.LegendDocking.Right
                Me.Legends("Default").Alignment = System.Drawing.StringAlignment.Center
                Me.Legends("Default").Font = New System.Drawing.Font("Arial", 8, FontStyle.Regular)

                ' The formula editor sits hidden in the top-left corner, over the prompt drawn by
                ' PostPaint at (4, 10), and clicks on that prompt open it.
                Me._formulaEditor = New ChartFormulaEditor(Me)
                Me.Controls.Add(Me._formulaEditor)
                Me._formulaEditor.Left = 2
                Me._formulaEditor.Top = 2
                Me._formulaEditor.Visible = False

                ' SetInitProperties switches the cursors on, and the lines that follow switch them
                ' off again, so the chart starts with no visible cursors.
                Me.SetInitProperties("ChartArea1")
                Me.GetChartArea.CursorX.UserSelection = False
                Me.GetChartArea.CursorY.UserSelection = False
                Me.GetChartArea.CursorX.UserEnabled = False
                Me.GetChartArea.CursorY.UserEnabled = False
                Me.GetChartArea.CursorX.LineWidth = 0
                Me.GetChartArea.CursorY.LineWidth = 0
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            Finally
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Turns user selection and the cursor line on or off together; width 0 makes a disabled
        ''' cursor invisible. MouseDown and MouseUp use this to save and restore cursor state around
        ''' a click.
        ''' </summary>
        Private Sub CursorXEnabled(ByVal enabled As Boolean)
#If Not debug Then
            Try
#End If
                Me.GetChartArea.CursorX.UserSelection = enabled
                Me.GetChartArea.CursorX.UserEnabled = enabled
                Me.GetChartArea.CursorX.LineWidth = IIf(enabled = True, 1, 0)

#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        Private Sub CursorYEnabled(ByVal enabled As Boolean)
#If Not debug Then
            Try
#End If
                Me.GetChartArea.CursorY.UserSelection = enabled
                Me.GetChartArea.CursorY.UserEnabled = enabled
                Me.GetChartArea.CursorY.LineWidth = IIf(enabled = True, 1, 0)
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        Public Function LinkedReports() As ArrayList
            Return Me._linkedReports
        End Function

        ''' <summary>
        ''' All code in this control that uses GetChartArea works on the area named "ChartArea1";
        ''' that area is created in Initialize.
        ''' </summary>
        Public Function GetChartArea() As Dundas.Charting.WinControl.ChartArea
#If Not debug Then
            Try
#End If
                Return Me.ChartAreas("ChartArea1")
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Function

        Public Property DrillDownEnabled() As Boolean
            Get
                Return _bDrillDownEnabled
            End Get
            Set(ByVal Value As Boolean)
                _bDrillDownEnabled = Value
            End Set
        End Property

        ''' <summary>
        ''' Applies the base look and cursor behaviour to the named chart area. An interval of 1
        ''' makes cursor selections snap to whole axis units, and alpha 80 makes the selection red
        ''' see-through.
        ''' </summary>
        Private Sub SetInitProperties(ByVal chartArea As String)
#If Not debug Then
            Try
#End If
                With Me.ChartAreas(chartArea)
                    .BackColor = Color.White
                    .BackGradientEndColor = Color.LightGray
                    .BackGradientType = Dundas.Charting.WinControl.GradientType.Center
                    .EquallySizedAxesFont = True
                    .AxisX.LabelStyle.Font = _fnt
                    .AxisX2.LabelStyle.Font = _fnt
                    .AxisY.LabelStyle.Font = _fnt
                    .AxisY2.LabelStyle.Font = _fnt
                    .CursorX.UserEnabled = True
                    .CursorY.UserEnabled = True
                    .CursorY.UserSelection = True
                    .CursorX.UserSelection = True
                    .CursorX.AutoScroll = True
                    .CursorY.AutoScroll = True
                    .CursorX.Interval = 1
                    .CursorY.Interval = 1
                    .CursorX.SelectionColor = System.Drawing.Color.FromArgb(80, System.Drawing.Color.Red)
                    .CursorY.SelectionColor = System.Drawing.Color.FromArgb(80, System.Drawing.Color.Red)
                    .CursorX.AxisType = Dundas.Charting.WinControl.AxisType.Primary
                    .CursorY.AxisType = Dundas.Charting.WinControl.AxisType.Primary
                    .AxisX.ScrollBar.PositionInside = True
                    .AxisX.ScrollBar.BackColor = System.Drawing.Color.LightSteelBlue
                End With
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Saves every part of the chart's state into a new string writer, which is returned to the
        ''' caller.
        ''' </summary>
        Public Function GetSerializedData() As IO.StringWriter
#If Not debug Then
            Try
#End If
                Dim sw As New IO.StringWriter
                Me.Serializer.SerializableContent = Dundas.Charting.WinControl.SerializationContent.All
                Me.Serializer.Save(sw)
                Return sw
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Function

        ''' <summary>
        ''' Renders the chart as JPEG into a new memory stream, which is returned to the caller.
        ''' </summary>
        Public Function GetImage() As IO.MemoryStream
            Dim ims As New IO.MemoryStream
#If Not debug Then
            Try
#End If
                Me.SaveAsImage(ims, Dundas.Charting.WinControl.ChartImageFormat.Jpeg)
                Return ims
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Function

        'Use this function when the chart is not linked 
        Public Sub SaveChartToImage()
#If Not debug Then
            ' Asks for a file name and saves the chart as an image. The formula prompt is switched
            ' off while saving so it is not drawn into the file, and Finally switches it back on
            ' even when the dialog is cancelled.
            Try
#End If
                Dim dlgResult As DialogResult
                Dim dlgSaveFile As System.Windows.Forms.SaveFileDialog
                Dim sFileName As String
                Dim sFilter As String

                dlgSaveFile = New SaveFileDialog
                sFilter = "Jpeg files (*.jpg;*.jpeg)|*.jpg;*.jpeg|Gif files (*.gif)|*.gif|Metafiles (*.emf)|*.emf|Bmp files (*.bmp)|*.bmp|Png files (*.png)|*.png|All graphic files (*.emf;*.bmp;*.gif;*.jpg;*.jpeg;*.png)|*.emf;*.bmp;*.gif;*.jpg;*.jpeg;*.png"
                dlgSaveFile.Filter = sFilter
                dlgResult = dlgSaveFile.ShowDialog()
                If dlgResult <> DialogResult.Cancel Then
                    Me.DrawFormulaText = False
                    sFileName = dlgSaveFile.FileName
                    ' The format is chosen from the extension of the file name, not from the
                    ' selected filter.
                    Select Case IO.Path.GetExtension(sFileName).TrimStart("."c).ToUpper
                        Case "GIF"
                            Me.SaveAsImage(sFileName, Dundas.Charting.WinControl.ChartImageFormat.Gif)
                        Case "JPG", "JPEG"
                            Me.SaveAsImage(sFileName, Dundas.Charting.WinControl.ChartImageFormat.Jpeg)
                        Case "BMP"
                            Me.SaveAsImage(sFileName, Dundas.Charting.WinControl.ChartImageFormat.Bmp)
                        Case "EMF"
                            Me.SaveAsImage(sFileName, Dundas.Charting.WinControl.ChartImageFormat.Emf)
                        Case "PNG"
                            Me.SaveAsImage(sFileName, Dundas.Charting.WinControl.ChartImageFormat.Png)
                    End Select
                End If
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            Finally
                Me.DrawFormulaText = True
            End Try
#End If
        End Sub

        ''' <summary>
        ''' The first series stands for the whole chart; with no series the default Column type is
        ''' returned.
        ''' </summary>
        Public Function GetChartType() As Dundas.Charting.WinControl.SeriesChartType
            Try
                If Not Me.Series.Count = 0 Then
                    Return Me.Series(0).Type
                End If
                Return Dundas.Charting.WinControl.SeriesChartType.Column
            Catch ex As Exception
                Throw New ApplicationException(ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' Sets every series to the given type and fetches again. Series are removed from the last
        ''' to the first and added back in reverse, so the order stays the same: A, B, C are
        ''' collected as C, B, A and re-added as A, B, C.
        ''' </summary>
        Public Sub SetChartType(ByVal chartType As Dundas.Charting.WinControl.SeriesChartType)
#If Not debug Then
            Try
#End If
                Dim suppress As Boolean = True
                Dim i As Integer
                Dim ser As Dundas.Charting.WinControl.Series
                Dim sers As ArrayList = New ArrayList
                For i = Me.Series.Count - 1 To 0 Step -1
                    ser = Me.Series(i)
                    sers.Add(ser)
                    Me.Series.Remove(ser)
                Next
                For i = sers.Count - 1 To 0 Step -1
                    ser = sers(i)
                    ser.Type = chartType
                    Me.Series.Add(ser)
                Next
                Me._seriesChartType = chartType
                Me.GetOLAPData()
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        'Set chart type on a series basis
        Public Sub SetChartType(ByVal series As Dundas.Charting.WinControl.Series, ByVal chartType As Dundas.Charting.WinControl.SeriesChartType, ByVal suppress As Boolean)
#If Not debug Then
            Try
#End If

                ' Bar types lay out horizontally and column types vertically, so a bar type is
                ' refused while any non-bar series exists and a column type is refused while any
                ' bar series exists. The refusal happens only when suppress is False; with
                ' suppress True the change is applied anyway. Other types are not checked.
                Dim bSerieType As Boolean = True
                ' Saved first because the For Each loops below reuse the series parameter as their
                ' loop variable, which overwrites it.
                Dim target As Dundas.Charting.WinControl.Series = series
                Select Case chartType
                    Case Dundas.Charting.WinControl.SeriesChartType.Bar, Dundas.Charting.WinControl.SeriesChartType.StackedBar, Dundas.Charting.WinControl.SeriesChartType.StackedBar100
                        For Each series In Me.Series
                            Select Case series.Type
                                Case Dundas.Charting.WinControl.SeriesChartType.Bar, Dundas.Charting.WinControl.SeriesChartType.StackedBar, Dundas.Charting.WinControl.SeriesChartType.StackedBar100
                                Case Else
                                    If suppress = False Then
                                        MessageBox.Show("This chart type is not allowed." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "You cannot for example mix a bar chart and a column chart in the same chart.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                            End Select
                        Next
                    Case Dundas.Charting.WinControl.SeriesChartType.Column, Dundas.Charting.WinControl.SeriesChartType.StackedColumn, Dundas.Charting.WinControl.SeriesChartType.StackedColumn100
                        For Each series In Me.Series
                            Select Case series.Type
                                Case Dundas.Charting.WinControl.SeriesChartType.Bar, Dundas.Charting.WinControl.SeriesChartType.StackedBar, Dundas.Charting.WinControl.SeriesChartType.StackedBar100
                                    If suppress = False Then
                                        MessageBox.Show("This chart type is not allowed." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "You cannot for example mix a bar chart and a column chart in the same chart.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                            End Select
                        Next
                End Select
                target.Type = chartType
                Me._seriesChartType = chartType
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        Public Property AutoExecute() As Boolean
            Get
                Return _bAutoExecute
            End Get
            Set(ByVal Value As Boolean)
                _bAutoExecute = Value
            End Set
        End Property

        ''' <summary>
        ''' Looks up a series by exact name; when none matches, Nothing is returned.
        ''' </summary>
        Private Function GetSeries(ByVal name As String) As Dundas.Charting.WinControl.Series
#If Not debug Then
            Try
#End If
                Dim bExists As Boolean = False
                Dim [set] As Dundas.Charting.WinControl.Series
                For Each [set] In Me.Series
                    If [set].Name = name Then
                        bExists = True
                        Exit For
                    End If
                Next
                If bExists Then
                    Return [set]
                Else
                    Return Nothing
                End If
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Function

        ''' <summary>
        ''' Finds a name for the series at position index. The plain name is kept unless a series at
        ''' a lower position already uses it; otherwise " (1)", " (2)" and so on are tried until a
        ''' free name is found. Example: "Sales" at position 0 with index 2 gives "Sales (1)" when
        ''' that is free. A lookup that fails or throws counts as no match.
        ''' </summary>
        Private Function GetUniqueSeriesName(ByVal seriesName As String, ByVal index As Integer) As String
#If Not debug Then
            Try
#End If
                Dim s As Dundas.Charting.WinControl.Series
                Try
                    s = Me.Series(seriesName)
                    If Me.Series.IndexOf(s) >= index Then s = Nothing
                Catch ex As Exception
                    s = Nothing
                End Try
                Dim sName As String
                If s IsNot Nothing Then
                    Dim count As Integer = 1
                    Do
                        sName = seriesName & " (" & count.ToString & ")"
                        Try
                            s = Me.Series(sName)
                        Catch ex As Exception
                            s = Nothing
                        End Try
                        If s Is Nothing Then Exit Do
                        count += 1
                    Loop While (count <= Integer.MaxValue)
                Else
                    sName = seriesName
                End If
                Return sName
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Function
        ''' <summary>
        ''' The chart itself is the selected item reported to the consumer interface.
        ''' </summary>
        Public ReadOnly Property SelectedItem() As Object Implements IOLAPDataConsumer.SelectedItem
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Every point is cast to OLAPDataPoint, so all series must hold points of that type.
        ''' </summary>
        Private Function GetSelectedDatapoints() As ArrayList
#If Not debug Then
            Try
#End If
                Dim sp As OLAPDataPoint
                Dim list As ArrayList = New ArrayList
                Dim [set] As Dundas.Charting.WinControl.Series

                For Each [set] In Me.Series
                    For Each sp In [set].Points
                        If sp.BackHatchStyle = Dundas.Charting.WinControl.ChartHatchStyle.Percent30 Then
                            list.Add(sp)
                        End If
                    Next
                Next
                Return list
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Function

        ''' <summary>
        ''' Assigning a new model moves the WithEvents handler to it, so only the current model's
        ''' changes mark the chart dirty.
        ''' </summary>
        Public Property OLAPData() As OLAPData Implements IOLAPDataConsumer.OLAPData
            Get
                Return _olapData
            End Get
            Set(ByVal Value As OLAPData)
                _olapData = Value
            End Set
        End Property

        ''' <summary>
        ''' Drills one point on the innermost column dimension. It refuses a stale model, and it
        ''' drills only when there is somewhere to go: down when the member has children, up when it
        ''' is drilled down. Then it runs the query and rebuilds the series directly, without
        ''' GetOLAPData's checks.
        ''' </summary>
        Public Sub Drill(ByVal dp As OLAPDataPoint, ByVal enmDrillAction As OLAPConstants.DrillAction)

#If Not debug Then
            Try
#End If
                Dim hasChildren As Boolean = False
                Dim cs As ADOMD.Cellset
                If _olapData.DirtyFlag Then
                    Dim res As DialogResult
                    res = MessageBox.Show("You must refresh the chart before performing the required action." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Do you want to refresh the chart?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If res = DialogResult.Yes Then
                        Me.GetOLAPData()
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If

                ' And here evaluates both sides; the three tests below are checked in order, so
                ' the last one can cancel an earlier True.
                If dp.DrilledDown And enmDrillAction = OLAPConstants.DrillAction.DrillUp Then
                    hasChildren = True
                End If
                If Not dp.ChildCount = 0 And enmDrillAction = OLAPConstants.DrillAction.DrillDown Then
                    hasChildren = True
                End If
                ' A top-level member can be drilled up only while Expand is set; for example,
                ' level depth 0, drilled down, DrillUp and Expand False leaves hasChildren False.
                If dp.LevelDepth = 0 And enmDrillAction = OLAPConstants.DrillAction.DrillUp And Not _olapData.Expand Then
                    hasChildren = False
                End If
                If hasChildren Then
                    ' The drilled member's unique name is kept so other code can read it from
                    ' MemberUniqueName.
                    Me.MemberUniqueName = dp.UniqueName
                    Dim lhsContainer As DimensionContainer = _OLAPData.DimensionList.GetDimension(_OLAPData.DimensionList.CountDimensions(DimensionContainer.DimensionType.Col) - 1, DimensionContainer.DimensionType.Col)
                    If enmDrillAction = OLAPConstants.DrillAction.DrillDown Then
                        _OLAPData.DirtyFlag = True
                        _OLAPData.DrillDown(lhsContainer.Dimension, lhsContainer.Hierarchy, dp.UniqueName, dp.LevelDepth)
                    ElseIf enmDrillAction = OLAPConstants.DrillAction.DrillUp Then
                        _OLAPData.DirtyFlag = True
                        _olapData.DrillUp(lhsContainer.Dimension, lhsContainer.Hierarchy, dp.UniqueName, dp.LevelDepth)
                    End If
                    ' The model is changed first and then the query runs, so the new cell set
                    ' reflects the drill; when the query returns Nothing the old series stay in
                    ' place.
                    cs = MDXBuilder.GETOLAPData(_olapData, False)
                    If Not cs Is Nothing Then
                        Me.CellSet = cs
                        Me.AddSeries()
                    End If
                End If
#If Not debug Then
            Catch exc As System.Exception
                Throw New Exception(exc.Message, exc)
            Finally
            End Try
#End If
        End Sub


        Public Sub ShowFormulaEditor()
#If Not debug Then
            Try
#End If
                Me._formulaEditor.StartEdit()
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Clears the selection hatch on every point except the one given; MouseDown calls this
        ''' without Ctrl held so that a click selects a single point.
        ''' </summary>
        Private Sub RestoreDatapoints(ByVal exceptDP As Dundas.Charting.WinControl.DataPoint)
#If Not debug Then
            Try
#End If
                Dim dp As Dundas.Charting.WinControl.DataPoint
                Dim [set] As Dundas.Charting.WinControl.Series
                For Each [set] In Me.Series
                    For Each dp In [set].Points
                        If Not dp Is exceptDP Then
                            dp.BackHatchStyle = Dundas.Charting.WinControl.ChartHatchStyle.None
                        End If
                    Next
                Next
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Clears the selection hatch on every point outside the given series, so a selection made
        ''' with Ctrl stays within one series.
        ''' </summary>
        Private Sub RestoreDatapoints(ByVal exceptSeries As Dundas.Charting.WinControl.Series)
#If Not debug Then
            Try
#End If
                Dim dp As Dundas.Charting.WinControl.DataPoint
                Dim [set] As Dundas.Charting.WinControl.Series
                For Each [set] In Me.Series
                    If Not [set] Is exceptSeries Then
                        For Each dp In [set].Points
                            dp.BackHatchStyle = Dundas.Charting.WinControl.ChartHatchStyle.None
                        Next
                    End If
                Next
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Runs on every mouse move: it refreshes a dirty model when AutoExecute is on, moves a
        ''' dragged writeback point, sets the hover cursor, rotates a 3D chart while the left button
        ''' is held, and starts or stops the legend highlight.
        ''' </summary>
        Private Sub DundasOLAPChart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
#If Not debug Then
            Try
#End If
                Dim y As Integer = e.Y
                Dim ht As Dundas.Charting.WinControl.HitTestResult
                If _olapData.DirtyFlag And _bAutoExecute Then
                    Me.Cursor = Cursors.WaitCursor
                    GetOLAPData()
                End If
                If Not _dp Is Nothing Then
                    ' The pointer is clamped to the control before it is converted; for example, a
                    ' height of 300 and e.Y = 350 gives 298.
                    If y < 0 Then y = 0
                    If y > Me.Size.Height - 2 Then
                        y = Me.Size.Height - 2
                    End If
                    Dim val As Double
                    val = ChartAreas.Item("Default").AxisY.PixelPositionToValue(y)
                    ' The value is clamped to the axis range, so a drag past the top of the plot
                    ' gives the axis maximum rather than a value beyond it.
                    val = Math.Min(val, ChartAreas.Item("Default").AxisY.Maximum)
                    val = Math.Max(val, ChartAreas.Item("Default").AxisY.Minimum)
                    _dp.YValues(0) = val
                ElseIf Not GetChartArea.Area3DStyle.Enable3D Then
                    ' Hit testing is skipped in 3D mode because there the left-button drag rotates
                    ' the chart instead.
                    ht = HitTest(e.X, e.Y)
                    If ht.ChartElementType = Dundas.Charting.WinControl.ChartElementType.DataPoint Then
                        Me.Cursor = Cursors.Hand
                    Else
                        Me.Cursor = Cursors.Default
                    End If
                End If

                ' Each move event turns the chart by 4 degrees towards the pointer's direction;
                ' steps that would leave -90..90 for XAngle or -180..180 for YAngle are skipped.
                ' Writeback mode disables rotation so drags edit values instead.
                If GetChartArea.Area3DStyle.Enable3D And e.Button = Windows.Forms.MouseButtons.Left And Not Me.GetBeginWriteback Then
                    Dim iAngle As Integer
                    If e.Y > Me._iY Then
                        iAngle = GetChartArea.Area3DStyle.XAngle + 4
                        If iAngle <= 90 And iAngle >= -90 Then GetChartArea.Area3DStyle.XAngle = iAngle
                    ElseIf e.Y < Me._iY Then
                        iAngle = GetChartArea.Area3DStyle.XAngle - 4
                        If iAngle <= 90 And iAngle >= -90 Then GetChartArea.Area3DStyle.XAngle = iAngle
                    End If
                    If e.X > _iX Then
                        iAngle = GetChartArea.Area3DStyle.YAngle + 4
                        If iAngle <= 180 And iAngle >= -180 Then GetChartArea.Area3DStyle.YAngle = iAngle
                    ElseIf e.X < _iX Then
                        iAngle = GetChartArea.Area3DStyle.YAngle - 4
                        If iAngle <= 180 And iAngle >= -180 Then GetChartArea.Area3DStyle.YAngle = iAngle
                    End If
                    _iX = e.X
                    _iY = e.Y
                    Exit Sub
                End If
                ht = HitTest(e.X, e.Y)
                ' Hovering a legend item arms the timer with a 1000 ms first delay so a brief pass
                ' over the legend does not start blinking.
                If ht.ChartElementType = Dundas.Charting.WinControl.ChartElementType.LegendItem Then
                    'activate the highlight timer
                    Try
                        ' A legend item whose name does not match a series ends the handler
                        ' without highlighting anything.
                        Me._seriesHighlight = Series(CType(ht.Object, Dundas.Charting.WinControl.LegendItem).Name)
                    Catch ex As Exception
                        Exit Sub
                    End Try
                    Me._tmrHightLight.Interval = 1000
                    Me._tmrHightLight.Enabled = True
                    Me._tmrHightLight.Start()
                    Exit Sub
                End If
                ' Any position off the legend stops the blinking and resets the counter so the
                ' next hover starts with the highlight on.
                SetSelectedStatus(False)
                _seriesHighlight = Nothing
                _tmrHightLight.Stop()
                _tmrHightLight.Enabled = False
                _iHighLightCounter = 0
#If Not debug Then
            Catch exc As Exception
                ClientHelper.HandleException(exc)
            Finally
                ' Clears the wait cursor shown during an automatic refresh, leaving other cursors
                ' alone.
                If Me.Cursor Is Cursors.WaitCursor Then
                    Me.Cursor = Cursors.Default
                End If
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Builds a two-line tooltip for a data point: its axis label and its first Y value. Any
        ''' other element keeps the default tooltip, and errors here are dropped without a message.
        ''' </summary>
        Private Sub DundasOLAPChart_GetToolTipText(ByVal sender As Object, ByVal e As Dundas.Charting.WinControl.ToolTipEventArgs) Handles MyBase.GetToolTipText
#If Not debug Then
            Try
#End If
                Dim dp As OLAPDataPoint
                Dim sb As Text.StringBuilder
                sb = New Text.StringBuilder
                If e.HitTestResult.ChartElementType = Dundas.Charting.WinControl.ChartElementType.DataPoint Then
                    dp = e.HitTestResult.Series.Points(e.HitTestResult.PointIndex)
                    sb.Append("X-value: " & dp.AxisLabel)
                    sb.Append(Chr(10))
                    sb.Append("Y-Value : " & dp.YValues(0).ToString)
                    e.Text = sb.ToString
                End If

#If Not debug Then
            Catch exc As System.Exception
            Finally
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Ctrl is tracked by key events because mouse handlers use it for multi-select and for
        ''' inverting Expand during a double-click drill.
        ''' </summary>
        Private Sub OLAPChart_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

            Try
                If e.KeyCode = Keys.ControlKey Then
                    _bCtrlDown = True
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            Finally
            End Try
        End Sub

        Private Sub OLAPChart_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
            Try
                If e.KeyCode = Keys.ControlKey Then
                    _bCtrlDown = False
                End If

            Catch ex As Exception
                ClientHelper.HandleException(ex)
            Finally
            End Try

        End Sub

        Public Property ShowSum() As Boolean
            Get
                Return _bDrawDatapointsSum
            End Get
            Set(ByVal Value As Boolean)
                _bDrawDatapointsSum = Value
            End Set
        End Property

        ''' <summary>
        ''' Focus loss clears the Ctrl flag, since a key released while another control has focus
        ''' never reaches KeyUp here.
        ''' </summary>
        Private Sub OLAPChart_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
            _bCtrlDown = False
        End Sub

        ''' <summary>
        ''' Passes the style of the clicked sum box to ChartSumStyleBeforeSet and repaints. Indexes
        ''' outside the stored rectangles, such as -1 for a miss, are ignored.
        ''' </summary>
        Private Sub SetChartSumStyle(ByVal index As Integer)
#If Not debug Then
            Try
#End If
                If index >= 0 And index < _chartSumRectangles.Count Then
                    Dim r As New RectangleF
                    r = CType(_chartSumRectangles.Item(index), RectangleF)
                    Dim style As ChartSumStyle = CType(_chartSumStyleList.Item(index), ChartSumStyle)
                    RaiseEvent ChartSumStyleBeforeSet(Me, style)
                    Me.Invalidate()
                End If
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Searches from the last rectangle back so the box drawn last, which lies on top, wins
        ''' when boxes overlap; IndexOf then returns the first stored rectangle equal to the hit
        ''' one. Returns -1 when no box contains the point.
        ''' </summary>
        Private Function GetChartSumRectangleIndex(ByVal x As Integer, ByVal y As Integer) As Integer
            Dim index As Integer = -1
#If Not debug Then
            Try
#End If
                Dim r As New RectangleF
                Dim i As Integer
                For i = _chartSumRectangles.Count - 1 To 0 Step -1
                    r = CType(_chartSumRectangles.Item(i), RectangleF)
                    If r.Contains(x, y) Then
                        index = _chartSumRectangles.IndexOf(r)
                        Exit For
                    End If
                Next
                Return index
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Function


        ''' <summary>
        ''' Switches off value labels on zero-valued points of series that show value labels, so
        ''' empty categories carry no "0" label.
        ''' </summary>
        Public Sub FormatDatapointLabels()

            Dim dp As OLAPDataPoint
            Dim [set] As Dundas.Charting.WinControl.Series

#If Not debug Then
            Try
#End If
                For Each [set] In Me.Series
                    If [set].ShowLabelAsValue Then
                        For Each dp In [set].Points
                            If dp.GetValueY(0) = 0 Then
                                dp.ShowLabelAsValue = False
                            Else
                                Dim s As String = String.Format(Me.GetChartArea.AxisX.LabelStyle.Format, dp)
                            End If
                        Next
                    End If
                Next
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        Private Sub OLAPChart_PostPaint(ByVal sender As Object, ByVal e As Dundas.Charting.WinControl.ChartPaintEventArgs) Handles MyBase.PostPaint
#If Not debug Then
            Try
#End If
                ' The prompt is drawn at (4, 10); MouseDown measures text at that same origin to
                ' decide whether a click hit it.
                If _bDrawFormulaText Then
                    e.ChartGraphics.DrawString("Click here to enter a function.", Me.Font, System.Drawing.Brushes.Gray, New System.Drawing.PointF(4.0!, 10.0!), System.Drawing.StringFormat.GenericDefault)
                End If

                If _bDrawDatapointsSum AndAlso Me.Series.Count <> 0 Then
                    Dim bDrawSum As Boolean
                    ' Sums are drawn only when the first series is StackedColumn or StackedArea;
                    ' for every other type bDrawSum keeps its default False.
                    Select Case Me.Series.Item(0).Type
                        Case Dundas.Charting.WinControl.SeriesChartType.StackedColumn, Dundas.Charting.WinControl.SeriesChartType.StackedArea
                            bDrawSum = True
                        Case Dundas.Charting.WinControl.SeriesChartType.StackedColumn100, Dundas.Charting.WinControl.SeriesChartType.SplineArea
                            bDrawSum = False
                    End Select

                    If bDrawSum Then
                        Dim fontSize As Integer
                        Dim i As Integer
                        Dim j As Integer
                        Dim cnt As Integer
                        Dim width As Integer
                        Dim s As String
                        Dim point As New PointF
                        Dim sum As Double
                        Dim rs As System.Drawing.RectangleF
                        _chartSumRectangles.Clear()
                        cnt = Me.Series(0).Points.Count
                        ' For each category i, point i of every series is added up, so every
                        ' series must have at least as many points as the first one.
                        For i = 0 To cnt - 1
                            For j = 0 To Me.Series.Count - 1
                                sum = sum + Me.Series(j).Points(i).YValues(0)
                            Next
                            point.Y = sum
                            ' Categories sit at 1-based X positions, so category i is placed at i
                            ' + 1 before conversion to chart and then pixel coordinates.
                            point.X = i + 1
                            point.X = e.ChartGraphics.GetPositionFromAxis("Default", Dundas.Charting.WinControl.AxisName.X, point.X)
                            point.Y = e.ChartGraphics.GetPositionFromAxis("Default", Dundas.Charting.WinControl.AxisName.Y, point.Y)
                            point = e.ChartGraphics.GetAbsolutePoint(point)
                            s = sum.ToString(Me.GetChartArea.AxisX.LabelStyle.Format)
                            ' A default style named "Style1", "Style2" and so on is added for each
                            ' new category, keeping the style list at least as long as the
                            ' category count.
                            If i > _chartSumStyleList.Count - 1 Then
                                _chartSumStyleList.Add(New ChartSumStyle(("Style" + (i + 1).ToString), Color.Black, Color.White, Me.Font))
                            End If
                            Dim cs As ChartSumStyle = CType(_chartSumStyleList.Item(i), ChartSumStyle)
                            Dim sz As SizeF
                            sz = e.ChartGraphics.MeasureString(s, cs.Font)
                            width = CInt(sz.Width)
                            sz = e.ChartGraphics.MeasureString(s, cs.Font)
                            fontSize = CInt(sz.Height)
                            ' Centres the box over the stack and lifts it above the top. For
                            ' example, text measuring 30 by 12 at (200, 150) gives a box at (183,
                            ' 130) that is 34 wide and 16 high.
                            point.X = point.X - width / 2
                            point.Y = point.Y - (fontSize + 4 + 4)
                            Dim r As New RectangleF(point.X - 2, point.Y, width + 4, fontSize + 4)
                            rs = r
                            ' The rectangle is stored even when the sum is zero and nothing is
                            ' drawn, so indexes stay aligned with the style list.
                            _chartSumRectangles.Add(rs)
                            If sum <> 0 Then
                                Using br As New SolidBrush(cs.BackColor)
                                    e.ChartGraphics.FillRectangle(br, rs)
                                End Using
                                Using pn As New Pen(cs.BorderColor)
                                    e.ChartGraphics.DrawRectangle(pn, rs.X, rs.Y, rs.Width, rs.Height)
                                End Using
                                Using stringFormat As New System.Drawing.StringFormat
                                    stringFormat.LineAlignment = System.Drawing.StringAlignment.Center
                                    stringFormat.Alignment = System.Drawing.StringAlignment.Center
                                    e.ChartGraphics.DrawString(s, cs.Font, System.Drawing.Brushes.Black, rs, stringFormat)
                                End Using

                            End If
                            ' Reset for the next category, because the sum is declared outside the
                            ' loop.
                            sum = 0
                        Next
                    End If
                End If
                ' A faint tint with alpha 12 over the whole control shows that the model has
                ' changed since the last fetch.
                If _olapData.DirtyFlag Then
                    Using tint As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(12, System.Drawing.SystemColors.InactiveCaption))
                        e.ChartGraphics.FillRectangle(tint, New System.Drawing.RectangleF(0, 0, Me.Width, Me.Height))
                    End Using
                End If
#If Not debug Then
            Catch exc As Exception
                ClientHelper.HandleException(exc)
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Setting this repaints at once so the prompt appears or disappears straight away, which
        ''' SaveChartToImage relies on.
        ''' </summary>
        Public Property DrawFormulaText() As Boolean
            Get
                Return _bDrawFormulaText
            End Get
            Set(ByVal Value As Boolean)
                _bDrawFormulaText = Value
                Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Keeps the information label centred; errors are ignored because resizing can happen
        ''' during construction.
        ''' </summary>
        Private Sub OLAPChart_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
#If Not debug Then
            Try
#End If
                _info.Left = (Me.Width - _info.Width) / 2
                _info.Top = (Me.Height - _info.Height) / 2
#If Not debug Then
            Catch exc As Exception
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Ends a writeback drag: the new value is recorded with its series, the value label is
        ''' hidden, and the cursor states saved on mouse down are put back.
        ''' </summary>
        Private Sub OLAPChart_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
            Try
                If Not _dp Is Nothing Then
                    _writebackValueList.Add(_s, _dp)
                    _dp.ShowLabelAsValue = False
                    _dp = Nothing
                    CursorYEnabled(_bCursorYEnabled)
                    CursorXEnabled(_bCursorXEnabled)
                    Me.Invalidate()
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Handles every mouse press. It stops the legend blink, records the hit, and then, by
        ''' button and click count, handles sum box styling, point selection, writeback capture,
        ''' member picking, the formula prompt, series selection, pie explosion, double-click
        ''' drilling and context menus.
        ''' </summary>
        Private Sub OLAPChart_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

            Try
                Dim bCursorX As Boolean
                Dim bCursorY As Boolean
                Dim bExpandValue As Boolean
                Dim bExploded As Boolean
                Dim ht As Dundas.Charting.WinControl.HitTestResult
                Dim dp As OLAPDataPoint
                Dim da As OLAP.Constants.OLAPConstants.DrillAction
                Dim cs As ADOMD.Cellset
                Dim dim_ As String
                Dim hier As String
                Dim cnt As Integer = 0

                ' A press always ends any legend blink that hovering started.
                SetSelectedStatus(False)
                _seriesHighlight = Nothing
                _tmrHightLight.Stop()
                _tmrHightLight.Enabled = False
                _iHighLightCounter = 0

                If GetChartArea.Area3DStyle.Enable3D Then
                    ' In 3D mode the size-all cursor signals rotation and stays until mouse up; in
                    ' 2D a wait cursor covers the work below.
                    Me.Cursor = System.Windows.Forms.Cursors.SizeAll
                Else
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                End If
                Me.Focus()
                _iX = e.X
                _iY = e.Y

                bCursorX = ChartAreas.Item("Default").CursorX.UserEnabled
                bCursorY = ChartAreas.Item("Default").CursorY.UserEnabled

                Me._dp = Nothing
                RaiseEvent OLAPDataConsumerSelected(Me, New OLAPDataConsumerEventArgs(Me.Parent, Me))

                ht = HitTest(e.X, e.Y)
                Me._hitResult = ht
                Me._hitObject = ht.Object
                Dim ca As Dundas.Charting.WinControl.ChartArea = ht.ChartArea
                If Not ca Is Nothing Then
                    Me.ChartArea = ca.Name
                End If

                Dim dataPoint As OLAPDataPoint
                If Not ht.Series Is Nothing Then
                    ' A negative PointIndex means the hit was not on a point, so dataPoint stays
                    ' Nothing.
                    If ht.PointIndex >= 0 Then
                        dataPoint = ht.Series.Points(ht.PointIndex)
                    End If
                End If


                'When the left mouse button is clicked over a chartsum, pass
                'its style on so that it can be changed
                If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
                    Dim idx As Integer
                    idx = GetChartSumRectangleIndex(e.X, e.Y)
                    SetChartSumStyle(idx)
                End If

                If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
                    If Not ht.Series Is Nothing Then
                        If ht.PointIndex >= 0 Then
                            ' In writeback mode the clicked point becomes the drag target, and its
                            ' value is shown with two decimals while it moves.
                            If _bBeginWriteback Then
                                _dp = dataPoint
                                _dp.ShowLabelAsValue = True
                                _dp.LabelFormat = "# ### ### ##0.00"
                                _s = ht.Series
                            End If

                            ' Cursor states are saved and the cursors switched off so that the
                            ' click selects a point instead of starting a cursor selection.
                            If Me.CursorXEnabled Then
                                _bCursorXEnabled = True
                            Else
                                _bCursorXEnabled = False
                            End If
                            If Me.CursorYEnabled Then
                                _bCursorYEnabled = True
                            Else
                                _bCursorYEnabled = False
                            End If

                            CursorXEnabled(False)
                            CursorYEnabled(False)

                            ' Other series are always cleared, and without Ctrl the other points
                            ' of this series too; the clicked point's hatch is then toggled, so a
                            ' second click deselects it.
                            RestoreDatapoints(ht.Series)

                            If Not _bCtrlDown Then
                                RestoreDatapoints(dataPoint)
                            End If

                            If dataPoint.BackHatchStyle = Dundas.Charting.WinControl.ChartHatchStyle.Percent30 Then
                                dataPoint.BackHatchStyle = Dundas.Charting.WinControl.ChartHatchStyle.None
                            Else
                                dataPoint.BackHatchStyle = Dundas.Charting.WinControl.ChartHatchStyle.Percent30
                            End If
                            Me.Refresh()
                        End If
                    End If
                End If


                If e.Clicks = 1 And e.Button = Windows.Forms.MouseButtons.Left Then
                    If ht.ChartElementType = Dundas.Charting.WinControl.ChartElementType.LegendItem Then
                        Dim li As Dundas.Charting.WinControl.LegendItem
                        Dim fldSelected As Brinolin.OLAP.Data.DimensionContainer
                        Dim fld As String
                        Dim p As Integer
                        Dim m As ADOMD.Member
                        Dim pos As ADOMD.Position
                        Dim cap As String
                        Dim uniqueName As String
                        Dim index As Integer = 0

                        ' The legend item's series index equals the row-axis position in the cell
                        ' set, so that position gives the tuple, the caption and the innermost
                        ' member.
                        li = ht.Object
                        fld = li.Name
                        p = Me.Series.IndexOf(Me.Series(li.Name))
                        uniqueName = GetTuple(p)
                        cap = GetCaption(p)
                        pos = Me.CellSet.Axes(1).Positions(p)
                        m = pos.Members(pos.Members.Count - 1)
                        ' The row dimension at the innermost member's index supplies the dimension
                        ' and hierarchy names for the event.
                        fldSelected = _olapData.DimensionList.GetDimension(pos.Members.Count - 1, DimensionContainer.DimensionType.Row)
                        If Not fldSelected Is Nothing Then
                            dim_ = fldSelected.Dimension
                            hier = fldSelected.Hierarchy
                        End If
                        If Not _frmSort Is Nothing Then
                            _frmSort.txtTuple.Text = uniqueName
                        End If

                        If Not _frmFilter Is Nothing Then
                            _frmFilter.txtTuple.Text = uniqueName
                        End If
                        If _formulaEditor.Visible Then
                            Me._formulaEditor.AddMember(dim_, m)
                            _formulaEditor.Focus()
                        End If

                        RaiseEvent MemberSelected(Me, New MemberSelectedEventArgs(dim_, hier, cap, uniqueName))
                        Exit Sub
                    ElseIf ht.PointIndex >= 0 Then
                        ' A separate query is run on a copy of the model so the chosen member
                        ' comes from a fresh cell set without touching the cached one; it is
                        ' closed after use.
                        cs = MDXBuilder.GETOLAPData(Me._OLAPData.GetOLAPDataCopy, False)
                        Dim m As ADOMD.Member
                        ' The last member of the column position at the clicked index is the
                        ' innermost member, the one drawn as that category.
                        m = cs.Axes(0).Positions(ht.PointIndex).Members(cs.Axes(0).Positions(0).Members.Count - 1)
                        dim_ = Me.OLAPData.DimensionList.GetDimension(0, DimensionContainer.DimensionType.Col).Dimension
                        hier = Me.OLAPData.DimensionList.GetDimension(0, DimensionContainer.DimensionType.Col).Hierarchy
                        If Me._formulaEditor.Visible Then
                            Me._formulaEditor.AddMember(dim_, m)
                            Me._formulaEditor.Focus()
                        End If
                        If Not Me._frmSort Is Nothing Then
                            Me._frmSort.txtTuple.Text = m.UniqueName
                        End If
                        If Not Me._frmFilter Is Nothing Then
                            Me._frmFilter.txtTuple.Text = m.UniqueName
                        End If

                        Dim fldSelected As Brinolin.OLAP.Data.DimensionContainer
                        fldSelected = Me._OLAPData.DimensionList.GetDimension(cs.Axes(0).Positions(0).Members.Count - 1, DimensionContainer.DimensionType.Col)
                        If Not fldSelected Is Nothing Then
                            dim_ = fldSelected.Dimension
                            hier = fldSelected.Hierarchy
                        End If

                        RaiseEvent MemberSelected(Me, New MemberSelectedEventArgs(dim_, hier, m.Caption, m.UniqueName))
                        cs.Close()
                    End If

                    Dim promptSize As SizeF
                    Using g As Graphics = Me.CreateGraphics
                        promptSize = g.MeasureString("Click here to create formula.", Me.Font)
                    End Using
                    ' The hit area is the measured prompt text at (4, 10) plus a 2-pixel margin. A
                    ' click there opens the formula editor unless it landed on the axis scroll
                    ' bar.
                    If e.X < 4 + promptSize.Width + 2 And e.Y < 10 + promptSize.Height + 2 Then
                        If ht.Object Is Nothing And DrawFormulaText Then
                            Me._formulaEditor.StartEdit()
                        ElseIf ht.Object IsNot Nothing AndAlso Not ht.Object.GetType Is GetType(Dundas.Charting.WinControl.AxisScrollBar) And DrawFormulaText Then
                            Me._formulaEditor.StartEdit()
                        End If
                    ElseIf ht.PointIndex < 0 Then
                        ' A click away from any point while a formula longer than one character is
                        ' being edited asks whether to keep it; Cancel leaves the editor open.
                        If _formulaEditor.Visible And _formulaEditor.Text.Length > 1 Then
                            Dim res As DialogResult
                            res = MessageBox.Show("Do you want to add this formula to the chart?", "Claudia 2005", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                            Select Case res
                                Case DialogResult.Cancel
                                Case DialogResult.No
                                    _formulaEditor.EndEdit(False)
                                Case DialogResult.Yes
                                    _formulaEditor.EndEdit(True)
                            End Select
                        End If
                    End If

                    If ht.ChartElementType = Dundas.Charting.WinControl.ChartElementType.DataPoint Then
                        If Not SeriesSel Is Nothing Then
                            ' Clicking a point of the selected series again clears the selection;
                            ' a point of another series selects that series instead.
                            If SeriesSel.Name = ht.Series.Name Then
                                SeriesSel = Nothing
                            Else
                                SeriesSel = Me.Series(ht.Series.Name)
                            End If
                        Else
                            _SeriesSel = Me.Series(ht.Series.Name)
                        End If
                    Else
                        _SeriesSel = Nothing
                    End If
                    If Not _SeriesSel Is Nothing Then
                        ' Pie points are exploded one at a time: all explosions are cleared first,
                        ' and clicking the point that was exploded leaves none exploded.
                        If SeriesSel.Type = Dundas.Charting.WinControl.SeriesChartType.Pie Then
                            If SeriesSel.Points(ht.PointIndex).CustomAttributes = "Exploded=true" Then
                                bExploded = True
                            Else
                                bExploded = False
                            End If
                            For Each dp In SeriesSel.Points
                                dp.CustomAttributes = ""
                            Next
                            If bExploded Then
                                Exit Sub
                            End If
                            If ht.ChartElementType = Dundas.Charting.WinControl.ChartElementType.DataPoint Then
                                dp = SeriesSel.Points(ht.PointIndex)
                                dp.CustomAttributes = "Exploded = true"
                            End If
                            If ht.ChartElementType = Dundas.Charting.WinControl.ChartElementType.LegendItem Then
                                dp = SeriesSel.Points(ht.PointIndex)
                                dp.CustomAttributes = "Exploded = true"
                            End If
                        End If
                        Exit Sub
                    End If
                ElseIf e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 2 Then
                    If ht.PointIndex >= 0 Then
                        'This action is prevented because the
                        'highlighting actions cause datapoints
                        'to drill when the user double clicks them
                        ChartAreas.Item("Default").CursorX.UserEnabled = False
                        ChartAreas.Item("Default").CursorY.UserEnabled = False
                        ChartAreas.Item("Default").CursorY.UserSelection = False
                        ChartAreas.Item("Default").CursorX.UserSelection = False
                        If _olapData.UserMDX Then
                            'Do not allow this action when the user has manually created a MDX query
                            Dim res As DialogResult
                            res = MessageBox.Show("This action is not allowed since you have manually created a query." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Do you want to create a query automatically instead?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If res = DialogResult.No Then
                                Exit Sub
                            Else
                                _OLAPData.UserMDX = False
                                GetOLAPData()
                                Exit Sub
                            End If
                        End If
                        If Not ht.Series Is Nothing Then
                            If _olapData.DirtyFlag Then
                                Dim res As DialogResult
                                res = MessageBox.Show("You must refresh the chart before performing the required action." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Do you want to refresh the chart?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If res = DialogResult.Yes Then
                                    Me.GetOLAPData()
                                    Exit Sub
                                Else
                                    Exit Sub
                                End If
                            End If
                            Dim member As ADOMD.Member
                            Dim rowIndex As Integer = ht.PointIndex
                            ' The innermost member of the clicked column position decides the
                            ' direction: drilled-down members go up and others go down.
                            member = Me.CellSet.Axes(0).Positions(rowIndex).Members(Me.CellSet.Axes(0).Positions(0).Members.Count - 1)
                            If member.DrilledDown Then
                                da = OLAPConstants.DrillAction.DrillUp
                            Else
                                da = OLAPConstants.DrillAction.DrillDown
                            End If
                            ' Holding Ctrl inverts Expand for this one drill, and the old value is
                            ' put back right after.
                            If Me._bCtrlDown Then
                                bExpandValue = _olapData.Expand
                                _olapData.Expand = Not _olapData.Expand
                            End If
                            Drill(dataPoint, da)
                            If _bCtrlDown Then
                                _olapData.Expand = bExpandValue
                            End If
                        End If
                        Exit Sub
                    End If
                ElseIf e.Button = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then
                    If ht.ChartElementType = Dundas.Charting.WinControl.ChartElementType.LegendItem Then

                        Dim li As Dundas.Charting.WinControl.LegendItem
                        Dim p As Integer

                        li = CType(ht.Object, Dundas.Charting.WinControl.LegendItem)
                        p = Me.Series.IndexOf(Me.Series(li.Name))

                        Dim dimContainer As Brinolin.OLAP.Data.DimensionContainer
                        dimContainer = _OLAPData.DimensionList.GetDimension(0, DimensionContainer.DimensionType.Row)
                        ' Right-clicking a legend item opens a sort menu for that series' row
                        ' tuple.
                        Dim ctx As ContextMenu = SortMenuHelper.GetSortMenu(_OLAPData, Me, CStr(GetTuple(p)))
                        ctx.Show(Me, New System.Drawing.Point(e.X, e.Y))
                        Exit Sub
                    Else
                        Dim p As New Drawing.Point(e.X, e.Y)
                        Dim pt As Drawing.Point = p
                        If _ctxMenu Is Nothing Then
                            _ctxMenu = ControlHelper.GetContextMenu(Me)
                        Else
                            ' On reuse the last two items are removed before
                            ' BeforeContextMenuIsShown is raised again, and handlers of that event
                            ' get the menu to change before it is shown.
                            _ctxMenu.MenuItems.RemoveAt(_ctxMenu.MenuItems.Count - 1)
                            _ctxMenu.MenuItems.RemoveAt(_ctxMenu.MenuItems.Count - 1)
                        End If

                        RaiseEvent BeforeContextMenuIsShown(Me, New CustomMenuItemEventArgs(_ctxMenu))

                        Me._ctxMenu.Show(Me, pt)

                    End If
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
                Exit Sub
            Finally
                ' The 3D rotation cursor is left in place; in 2D the cursor goes back to default
                ' after every press.
                If Not Me.GetChartArea.Area3DStyle.Enable3D Then
                    Me.Cursor = Cursors.Default
                End If
            End Try
        End Sub

        ''' <summary>
        ''' The first change after a fetch marks the model dirty and repaints so the stale tint
        ''' appears; later changes find it dirty already and do nothing.
        ''' </summary>
        Private Sub _olapData_OLAPDataChanged(ByVal sender As Object, ByVal e As OLAPDataChangedEventArgs) Handles _olapData.OLAPDataChanged
            Try
                If Not _OLAPData.DirtyFlag Then
                    _OLAPData.DirtyFlag = True
                    Me.Refresh()
                End If
            Catch exc As Exception
                Brinolin.GUI.Controls.ClientHelper.HandleException(exc)
            End Try
        End Sub

        ''' <summary>
        ''' Joins the unique names of the row position's members with commas and removes the last
        ''' comma; for example, members [A].[x] and [B].[y] give "[A].[x],[B].[y]".
        ''' </summary>
        Private Function GetTuple(ByVal position As Integer) As Object
#If Not debug Then
            Try
#End If
                Dim sb As New Text.StringBuilder
                Dim mem As ADOMD.Member
                For Each mem In Me.CellSet.Axes(1).Positions(position).Members
                    sb.Append(mem.UniqueName)
                    sb.Append(",")
                Next
                If sb.ToString.Length Then
                    sb = sb.Remove(sb.Length - 1, 1)
                End If
                Return sb.ToString
#If Not debug Then
            Catch exc As System.Exception
                Throw New System.Exception(exc.Message, exc)
            End Try
#End If
        End Function

        ''' <summary>
        ''' Builds the row position's captions in the form "(Cap1,Cap2)" for the MemberSelected
        ''' event.
        ''' </summary>
        Private Function GetCaption(ByVal position As Integer) As Object
#If Not debug Then
            Try
#End If
                Dim sb As New Text.StringBuilder
                Dim mem As ADOMD.Member
                sb.Append("(")
                For Each mem In Me.CellSet.Axes(1).Positions(position).Members

                    sb.Append(mem.Caption)
                    sb.Append(",")
                Next
                If sb.ToString.Length Then
                    sb = sb.Remove(sb.Length - 1, 1)
                End If
                sb.Append(")")
                Return sb.ToString
#If Not debug Then
            Catch exc As System.Exception
                Throw New System.Exception(exc.Message, exc)
            End Try
#End If
        End Function

#End Region

#Region " Private Methods "

        Private Function IsEven(ByVal Number As Integer) As Boolean
            Try

                If Number Mod 2 = 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            Finally

            End Try
        End Function

        Private Sub _tmrHightLight_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tmrHightLight.Tick
            Try
                ' The first tick comes after the 1000 ms hover delay; from here the 250 ms step
                ' applies, and even counts show the highlight while odd counts clear it.
                _tmrHightLight.Interval = 250
                If IsEven(Me._iHighLightCounter) Then
                    Me.SetSelectedStatus(True)
                Else
                    Me.SetSelectedStatus(False)
                End If
                _iHighLightCounter += 1
            Catch exc As Exception
                ClientHelper.HandleException(exc)
            End Try
        End Sub
#End Region

    End Class

End Namespace
