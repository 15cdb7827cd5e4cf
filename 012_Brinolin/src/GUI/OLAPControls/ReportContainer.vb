' Hosts OLAP report windows in a scrollable, double-buffered panel. It lays them out either freely
' or as table rows, and relays their events to the host. AddReport first reuses a hidden report
' from a cache matched on server, database, cube and content type, and RemoveReport hides reports
' in that cache instead of destroying them. The active report is held in a WithEvents field, so
' the Handles-bound handlers follow whichever report is active, and selection changes go through
' ReportSelectedImpl. Dragging over empty space draws a rectangle whose non-zero height tells the
' next added or moved report to take its bounds. Context menus copy a report's selected data into
' an existing or new report.
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Helper
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.Helper
Imports System.IO


Namespace GUI.OLAPControls
''' <summary>
''' Most members rethrow failures as a new Exception with the same message and the original as
''' InnerException, so callers see only the outer type. UI event handlers pass failures to
''' ClientHelper.HandleException instead.
''' </summary>
Public Class ReportContainer
    Inherits System.Windows.Forms.Panel

#Region "Events"
    ''' <summary>
    ''' Raised with empty event args by both named-report AddReport overloads, before the cache is
    ''' searched.
    ''' </summary>
    Public Event ReportBeforeCreated(ByVal sender As Object, ByVal e As ReportEventArgs)
    Public Event OLAPDataChanged(ByVal sender As Object, ByVal e As ReportEventArgs)
    Public Event ReportAfterDeleted(ByVal sender As Object, ByVal e As ReportEventArgs)
    Public Event ReportBeforeDeleted(ByVal sender As Object, ByVal e As ReportEventArgs)
    Public Event ReportCreated(ByVal sender As Object, ByVal e As ReportEventArgs)
    ''' <summary>
    ''' Raised on a right click over empty space, carrying the menu that already holds "Minimize
    ''' All", so subscribers can append items before it is shown.
    ''' </summary>
    Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs)
    ''' <summary>
    ''' Raised by the "Add Report..." rectangle action. Subscribers fill the args' Cubes list, and
    ''' an empty list leads to the prompt to connect.
    ''' </summary>
    Public Event ReportAddRequest(ByVal sender As Object, ByVal e As ReportAddRequestEventArgs)
    ''' <summary>
    ''' Raised after a failed add has already removed the report from both the live list and the
    ''' cache.
    ''' </summary>
    Public Event ReportAddFailed(ByVal sender As Object, ByVal e As ReportEventArgs)
    ''' <summary>
    ''' Raised either as a relay of a report's own event, with the report replaced by _reportActive,
    ''' or directly for a report taken from the cache.
    ''' </summary>
    Public Event OLAPDataConsumerCreated(ByVal sender As Object, ByVal e As ReportEventArgs)
    Public Event OLAPDataContainerCreated(ByVal sender As Object, ByVal e As ReportEventArgs)
    Public Event ReportTitleChanged(ByVal sender As Object, ByVal e As ReportEventArgs)
    Public Event DataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ReportSelected(ByVal sender As Object, ByVal e As ReportEventArgs)
#End Region

#Region "Enums"
    ''' <summary>
    ''' FreePositioning lets reports be maximized or placed in a drawn rectangle. Table makes
    ''' PositionReports arrange them in wrapped rows and disables the rectangle.
    ''' </summary>
    Public Enum LayoutMode
        FreePositioning
        Table
    End Enum
#End Region

#Region "Private variables"
    Private _sText As String
    Private _surroundColor As Color
    Private _centerColor As Color
    ''' <summary>
    ''' WithEvents makes every Handles _reportActive clause below bind to whatever report this field
    ''' holds, and assigning the field moves those subscriptions to the new report.
    ''' </summary>
    Private WithEvents _reportActive As Report
    Private _olapBrowser As OLAPBrowser
    Private _enmLayoutMode As LayoutMode
    ''' <summary>
    ''' Live reports in insertion order, which is also the order PositionReports places them and
    ''' Resize visits them.
    ''' </summary>
    Private _reports As ArrayList
    ''' <summary>
    ''' Removed reports, kept hidden and still children of Controls with their handlers attached, so
    ''' AddReport can bring them back without recreating them.
    ''' </summary>
    Private _cachedReports As ArrayList
    Private _backColor As Color
    ''' <summary>
    ''' Anchor point of the last mouse-down in client coordinates. MouseMove measures the drag
    ''' against it, and MouseUp compares the release point with it.
    ''' </summary>
    Private _iX As Double
    Private _iY As Double
    ''' <summary>
    ''' Drag rectangle in client coordinates. A Height of zero means no rectangle, and Paint,
    ''' AddReport and RectangleAction all test that.
    ''' </summary>
    Private _rectReport As RectangleF
    Private _bMouseDown As Boolean
    Private _bShowDimensionsInTabpage As Boolean
    ''' <summary>
    ''' When True, Resize rescales each report from its stored percentage of the container size.
    ''' </summary>
    Private _bSizeInPercentage As Boolean
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Creates a private OLAPBrowser, which AddReport uses when no cubes are available and the user
    ''' chooses to connect.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            _olapBrowser = New OLAPBrowser
            Initialize()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the caller's browser instead, so several containers can share one connection object.
    ''' </summary>
    Public Sub New(ByVal olapBrowser As OLAPBrowser)
        MyBase.New()
        Try
            _olapBrowser = olapBrowser
            Initialize()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    <CustomMenuItem("Options...", 0)> _
    Public Sub Options()

    End Sub
#End Region

#Region "Properties"
    <System.ComponentModel.Browsable(True)> _
    Public Property ColorSurround() As Color
        Get
            Return _surroundColor
        End Get
        Set(ByVal Value As Color)
            ' Invalidate(False) repaints only the container surface, not the child reports.
            _surroundColor = Value
            Me.Invalidate(False)
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the field first, so ReportSelectedImpl then finds the value already
    ''' active. It only deselects the other reports and returns without raising ReportSelected.
    ''' </summary>
    Public Property ActiveReport() As Report
        Get
            Return _reportActive
        End Get
        Set(ByVal value As Report)
            _reportActive = value
            SelectedReport = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    Public Property ColorCenter() As Color
        Get
            Return _centerColor
        End Get
        Set(ByVal Value As Color)
            _centerColor = Value
            Me.Invalidate(False)
        End Set
    End Property

    Public ReadOnly Property DimensionsInTabpage() As Boolean
        Get
            Return _bShowDimensionsInTabpage
        End Get
    End Property

#End Region

#Region "Methods - public"


    ''' <summary>
    ''' Shared by both constructors. UserPaint, AllPaintingInWmPaint and DoubleBuffer make the
    ''' control paint itself off-screen in one pass, so the drag rectangle redraws without flicker.
    ''' ResizeRedraw repaints on every size change.
    ''' </summary>
    Private Sub Initialize()
        Try
            _sText = String.Empty
            _enmLayoutMode = LayoutMode.FreePositioning
            _reports = New ArrayList
            _cachedReports = New ArrayList
            _bMouseDown = False
            _bShowDimensionsInTabpage = False
            ' Percentage sizing is on by default, so the first Resize already rescales reports.
            _bSizeInPercentage = True

            SetStyle(ControlStyles.ResizeRedraw, True)
            SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            SetStyle(ControlStyles.DoubleBuffer, True)
            SetStyle(ControlStyles.UserPaint, True)

            Me.BorderStyle = BorderStyle.None
            ' Assigned through the property so the area is invalidated at once.
            Me.BackColorArea = Color.LightSteelBlue
            Me.AutoScroll = True

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the mode only. Unlike the LayoutType setter, it neither restores report states nor
    ''' repositions anything.
    ''' </summary>
    Public Sub SetLayoutType(ByVal layout As LayoutMode)
        Try
            _enmLayoutMode = layout
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Property LayoutType() As LayoutMode
        Get
            Return _enmLayoutMode
        End Get
        Set(ByVal value As LayoutMode)
            ' VB evaluates value = _enmLayoutMode = False as (value = _enmLayoutMode) = False, so
            ' reports are forced to Restored only when switching into Table from a different mode.
            If value = _enmLayoutMode = False And value = LayoutMode.Table Then
                'set all reports state to restored to correspond to the requirements of the table view
                Helper.Container.SetCtrlProperties(Me, GetType(Report), "MyReportState", Report.ReportState.Restored)
            End If
            _enmLayoutMode = value
            ' Every assignment of Table reflows the reports, even an unchanged one. Clearing the
            ' rectangle height removes any drawn area, since it cannot be used in table mode.
            If value = LayoutMode.Table Then
                PositionReports()
                _rectReport.Height = 0
                Me.Invalidate(False)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Counts only reports not flagged Deleted, through a freshly built list.
    ''' </summary>
    Public Function GetReportCount() As Integer
        Return GetReports.Count
    End Function

    ''' <summary>
    ''' Divides the container area by the summed widths of the non-deleted reports. This yields the
    ''' height each report would get if all were laid side by side to fill the area.
    ''' </summary>
    Private Function GetReportHeight() As Integer
        Dim intRep As Integer = 0
        Dim intHeight As Integer

        Try
            For Each rpt As Report In GetReports()
                intRep = intRep + rpt.Width
            Next
            ' The / operator produces a Double, and the assignment rounds it to Integer. For
            ' example, a 1000 by 600 container with reports 300 and 300 wide gives 600000 / 600 =
            ' 1000.
            intHeight = (Me.Width * Me.Height) / intRep
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
        Return intHeight
    End Function


    ''' <summary>
    ''' True as soon as any report in the live list, deleted-flagged or not, reports Resizing.
    ''' PositionReports and Resize use it to leave reports alone during a user drag.
    ''' </summary>
    Public Function ReportIsResized() As Boolean
        Dim bResized As Boolean = False
        Try
            For Each rpt As Report In _reports
                If rpt.Resizing Then
                    bResized = True
                    Exit For
                End If
            Next
            Return bResized
        Catch ex As Exception
            ' After the handler runs, the function falls through and returns the default False.
            ClientHelper.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Lays reports left to right with a 2-pixel margin and gap, wrapping to a new row when a
    ''' report would reach the right edge. Each row takes the height of its first report.
    ''' </summary>
    Public Sub PositionReports()
        Dim reportState As Report.ReportState
        Dim intMaxHeight As Integer
        Dim intLeft As Integer
        Dim intTop As Integer
        Dim bIsResized As Boolean = False
        Try

            ' Layout is suspended while many bounds change. The Finally block resumes it with a
            ' forced layout pass even when an exception escapes.
            SuspendLayout()
            bIsResized = ReportIsResized()

            intLeft = 2
            intTop = 2

            For Each rpt As Report In _reports

                ' Hidden reports, fill-docked reports and every report during a user resize are
                ' skipped. While any report is resizing, nothing moves at all.
                If rpt.Visible AndAlso bIsResized = False AndAlso rpt.Dock <> DockStyle.Fill Then

                    ' Example: Width 500 and three 200-wide reports. The first goes at 2, the
                    ' second at 204, and the third would end at 606 >= 500, so it wraps to left 2
                    ' and top 2 + row height + 2.
                    If intLeft + rpt.Width >= Width Then
                        intLeft = 2
                        intTop += intMaxHeight + 2
                    End If

                    ' The first report of each row fixes intMaxHeight, and every later report in
                    ' that row is stretched or shrunk to it.
                    If intLeft = 2 Then
                        intMaxHeight = rpt.Height
                        reportState = rpt.GetReportState
                    End If

                    ' AutoScrollPosition is negative when the panel is scrolled, so adding it
                    ' converts virtual layout coordinates into current client coordinates.
                    rpt.Left = intLeft + AutoScrollPosition.X
                    rpt.Top = intTop + AutoScrollPosition.Y
                    rpt.Height = intMaxHeight

                    intLeft += (rpt.Width + 2)
                End If
            Next

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            ResumeLayout(True)
        End Try
    End Sub

    'private methods
    Private Sub FillDashboard()
        ' Widens reports so their right edge meets the container's right edge. The last two
        ' reports in the list are always widened. Any earlier report is widened only when the next
        ' report starts lower, that is, when it ends a row.
        Dim i As Integer
        Dim rCurrent As Report
        Dim rNext As Report

        Try
            For i = 0 To _reports.Count - 1
                rCurrent = CType(_reports.Item(i), Report)
                If i < _reports.Count - 2 Then
                    rNext = CType(_reports.Item(i + 1), Report)
                    If rNext.Top > rCurrent.Top Then
                        With rCurrent
                            ' Adds the gap between the report's right edge and the container
                            ' width. For example, Left 2, Width 300 in a 500-wide container gains
                            ' 198 and ends at 500.
                            .Width += Me.Width - (rCurrent.Left + rCurrent.Width)
                        End With
                    End If
                Else
                    With rCurrent
                        .Width += Me.Width - (rCurrent.Left + rCurrent.Width)
                    End With
                End If
            Next

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stored and repainted. The Paint handler shown here draws only the drag rectangle, not this
    ''' color.
    ''' </summary>
    Public Property BackColorArea() As Color
        Get
            Return _backColor
        End Get
        Set(ByVal Value As Color)
            _backColor = Value
            Me.Invalidate(False)
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list itself, so changes made by callers alter the container's own state,
    ''' and deleted-flagged reports are included.
    ''' </summary>
    Public ReadOnly Property Reports() As ArrayList
        Get
            Return _reports
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on every call, so callers may remove reports while iterating the result.
    ''' Reports flagged Deleted are left out.
    ''' </summary>
    Public Function GetReports() As ArrayList
        Dim rep As Report
        Dim arrRep As ArrayList
        Try

            arrRep = New ArrayList

            For Each rep In _reports
                If rep.Deleted = False Then
                    arrRep.Add(rep)
                End If
            Next

            Return arrRep

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Walks Controls rather than _reports, so hidden cached reports are included. The exact type
    ''' comparison excludes subclasses of Report.
    ''' </summary>
    Public Function GetReports(ByVal content As OLAPConstants.OLAPContent) As ArrayList
        Dim ctrl As Control
        Dim rpt As Report
        Dim arrRep As ArrayList

        Try

            arrRep = New ArrayList

            For Each ctrl In Me.Controls
                If ctrl.GetType Is GetType(Report) Then
                    rpt = ctrl
                    If rpt.GetOLAPContent = content Then
                        arrRep.Add(rpt)
                    End If
                End If
            Next

            Return arrRep

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Property OLAPBrowser() As OLAPBrowser
        Get
            Return _olapBrowser
        End Get
        Set(ByVal Value As OLAPBrowser)
            _olapBrowser = Value
        End Set
    End Property

    ''' <summary>
    ''' Shows the new-report dialog for the given cubes. With no cubes, it asks the user to connect
    ''' through the OLAPBrowser and returns without a report.
    ''' </summary>
    Public Function AddReport(ByVal cubes As ArrayList, ByVal olapContent As OLAPConstants.OLAPContent)
        Dim dlg As frmNewReport
        Try
            If cubes.Count = 0 Then
                Dim res As DialogResult = MessageBox.Show("There are no available cubes." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to connect to an OLAP Server?", _
                    "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If res = DialogResult.Yes Then
                    _olapBrowser.ConnectExt()
                End If
                Exit Function
            Else
                dlg = New frmNewReport(Me, cubes, olapContent)
                dlg.ShowDialog()
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            ' dlg stays Nothing on the no-cubes path, so the dialog is disposed only when it was
            ' shown.
            If Not dlg Is Nothing Then
                dlg.Focus()
                dlg.Refresh()
                dlg.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Adds a report fed from an existing OLAPData, typically a copied selection. It reuses a
    ''' cached report when one matches, makes the report briefly active while its content is
    ''' created, places it according to layout mode and the drawn rectangle, and finally selects it.
    ''' </summary>
    Public Function AddReport(ByVal name As String, ByVal od As OLAPData, ByVal content As OLAPConstants.OLAPContent) As Report
        Dim rpt As Report = Nothing
        Dim reportCached As Boolean = False
        Try
            RaiseEvent ReportBeforeCreated(Me, New ReportEventArgs(Nothing, Nothing, Nothing))

            'is report in cache?
            If ExistsReportInCache(od.Server, od.Database, od.Cube, content) Then
                rpt = GetReportFromCache(od.Server, od.Database, od.Cube, content)
                rpt.Visible = True
                ' A cached report is already in Controls and keeps its handlers from its first
                ' creation. That is why the Controls.Add and AddHandler calls below run only for
                ' new reports.
                _cachedReports.Remove(rpt)
                _reports.Add(rpt)
                reportCached = True
            Else
                rpt = New Report(Me)
            End If
            rpt.OlapDataContainer.OLAPContent = content

            ' Applied on both paths, so a reused report is renamed if its old title now clashes.
            rpt.Text = GetUniqueName(name)
            If Not reportCached Then
                Controls.Add(rpt)
                _reports.Add(rpt)
                AddHandler rpt.ReportSelected, AddressOf Me._reportActive_ReportSelected
                AddHandler rpt.ReportTitleChanged, AddressOf Me._reportActive_ReportTitleChanged
                AddHandler rpt.OLAPDataConsumerCreated, AddressOf Me.OlapDataContainer_OLAPDataConsumerCreated
            End If
            rpt.Visible = True
            rpt.BringToFront()

            ' The new report is made active while its content is created. This way the
            ' Handles-bound relays and OlapDataContainer_OLAPDataConsumerCreated, which reports
            ' _reportActive, attribute events raised during AddContent to it.
            Dim current As Report = _reportActive
            _reportActive = rpt


            RaiseEvent ReportCreated(rpt, New ReportEventArgs(rpt, rpt.OlapDataContainer, Nothing))

            ' New reports build their consumer through AddContent. Cached ones already have one,
            ' so the consumer-created event is raised by hand and only the data is replaced.
            If Not reportCached Then
                rpt.OlapDataContainer.AddContent(od, content)
            Else
                'cascade event
                RaiseEvent OLAPDataConsumerCreated(Me, New ReportEventArgs(rpt, rpt.OlapDataContainer, rpt.OlapDataContainer.Content))
                rpt.OlapDataContainer.Content.olapdata = od
            End If

            'When the adding action has been initiated by the rectangle drawing by the user, a new report
            'will be added using the drawn rectangle's dimensions.
            If _rectReport.Height <> 0 And LayoutType = LayoutMode.FreePositioning Then
                rpt.SetReportState(Report.ReportState.Restored)
                rpt.Left = _rectReport.X
                rpt.Top = _rectReport.Y
                rpt.Width = _rectReport.Width
                rpt.Height = _rectReport.Height
                rpt.RestoreHeight = _rectReport.Height
                rpt.RestoreWidth = _rectReport.Width

                ' Zeroing Height is what removes the rectangle, and it keeps the next add from
                ' reusing it.
                _rectReport.Height = 0 'hide rectangle

                'Refresh is not sufficient to cleanup the rectangle (anomalies!)
                Me.Invalidate(False)

                'arrange reports
            ElseIf LayoutType = LayoutMode.FreePositioning Then
                rpt.SetReportState(Report.ReportState.Maximized)
            Else 'LayoutType = LayoutMode.Table
                rpt.SetReportState(Report.ReportState.Restored)
                PositionReports()
            End If

            'restore previous report
            _reportActive = current
            SelectedReport = rpt

            Return rpt

        Catch ex As Exception
            ' RemoveReport parks the report in the cache, and the next line takes it out again, so
            ' a failed report is never reused. It stays hidden in Controls.
            If Not rpt Is Nothing Then
                RemoveReport(rpt)
                _cachedReports.Remove(rpt)
                RaiseEvent ReportAddFailed(Me, New ReportEventArgs(rpt, Nothing, Nothing))
            End If

            Throw New Exception(ex.Message, ex)
        Finally
            If Not rpt Is Nothing Then
                ' Runs on success and failure so the title bar reflects the final selection state.
                rpt.pnlTitleBar.Refresh()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same flow as the OLAPData overload, but the content is built from connection names. Here the
    ''' content type is set only on new reports, and selection happens before placement. The
    ''' rectangle is cleared with a synchronous Refresh.
    ''' </summary>
    Public Function AddReport(ByVal name As String, ByVal server As String, ByVal database As String, ByVal cube As String, ByVal content As OLAPConstants.OLAPContent) As Report
        Dim rpt As Report = Nothing
        Dim reportCached As Boolean = False
        Try
            RaiseEvent ReportBeforeCreated(Me, New ReportEventArgs(Nothing, Nothing, Nothing))

            'is report in cache?
            If ExistsReportInCache(server, database, cube, content) Then
                rpt = GetReportFromCache(server, database, cube, content)
                rpt.Visible = True
                _cachedReports.Remove(rpt)
                _reports.Add(rpt)
                reportCached = True
            Else
                rpt = New Report(Me)
                rpt.OlapDataContainer.OLAPContent = content
            End If

            rpt.Text = GetUniqueName(name)
            If Not reportCached Then
                Controls.Add(rpt)
                _reports.Add(rpt)
            End If
            rpt.BringToFront()

            If Not reportCached Then
                AddHandler rpt.ReportSelected, AddressOf Me._reportActive_ReportSelected
                AddHandler rpt.ReportTitleChanged, AddressOf Me._reportActive_ReportTitleChanged
                AddHandler rpt.OLAPDataConsumerCreated, AddressOf Me.OlapDataContainer_OLAPDataConsumerCreated
            End If
            RaiseEvent ReportCreated(rpt, New ReportEventArgs(rpt, rpt.OlapDataContainer, Nothing))


            Dim current As Report = _reportActive
            _reportActive = rpt

            If Not reportCached Then
                ' Only new reports get content. A cached report keeps the data it had when it was
                ' removed.
                rpt.OlapDataContainer.AddContent(server, database, cube, content)
            Else
                'cascade event
                RaiseEvent OLAPDataConsumerCreated(Me, New ReportEventArgs(rpt, rpt.OlapDataContainer, rpt.OlapDataContainer.Content))
            End If

            'restore previous report
            _reportActive = current

            SelectedReport = rpt

            'the report will use the rectangle's dimensions if one has been drawn by the user
            If _rectReport.Height <> 0 And LayoutType = LayoutMode.FreePositioning Then
                rpt.SetReportState(Report.ReportState.Restored)
                rpt.Left = _rectReport.X
                rpt.Top = _rectReport.Y
                rpt.Width = _rectReport.Width
                rpt.Height = _rectReport.Height
                rpt.RestoreHeight = _rectReport.Height
                rpt.RestoreWidth = _rectReport.Width

                _rectReport.Height = 0 'hide rectangle

                'Refresh is not sufficient to cleanup the rectangle (anomalies!)
                Me.Refresh()
            ElseIf LayoutType = LayoutMode.FreePositioning Then
                rpt.SetReportState(Report.ReportState.Maximized)
            Else 'LayoutType = LayoutMode.Table
                rpt.SetReportState(Report.ReportState.Restored)
                PositionReports()
            End If


            Return rpt

        Catch ex As Exception
            If Not rpt Is Nothing Then
                RemoveReport(rpt)
                _cachedReports.Remove(rpt)
                RaiseEvent ReportAddFailed(Me, New ReportEventArgs(rpt, Nothing, Nothing))
            End If

            Throw New Exception(ex.Message, ex)
        Finally
            rpt.pnlTitleBar.Refresh()
        End Try
    End Function

    ''' <summary>
    ''' True when a live spreadsheet or OWC grid report uses the given server. The other content
    ''' types are not inspected.
    ''' </summary>
    Public Function ExistsReport(ByVal server As String)
        Dim bExists As Boolean = False
        Dim rep As Report
        Dim arrRep As ArrayList
        Try
            arrRep = GetReports()
            For Each rep In arrRep
                Select Case rep.OlapDataContainer.OLAPContent
                    Case OLAPConstants.OLAPContent.Spreadsheet, OLAPConstants.OLAPContent.OWCGrid
                        If rep.OlapDataContainer.Content.olapdata.server = server Then
                            bExists = True
                            Exit For
                        End If
                End Select
            Next
            Return bExists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first live report whose ReportName equals the argument exactly, with a
    ''' case-sensitive comparison, or Nothing. After Exit For, the loop variable still holds the
    ''' match.
    ''' </summary>
    Public Function FindReport(ByVal report As String) As Report
        Dim bExists As Boolean = False
        Dim rep As Report
        Dim arrRep As ArrayList
        Try
            arrRep = GetReports()
            For Each rep In arrRep
                If rep.ReportName.Equals(report) Then
                    bExists = True
                    Exit For
                End If
            Next
            If bExists Then
                Return rep
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Same scan as FindReport but returns only whether a match exists. GetUniqueName calls it once
    ''' per candidate name.
    ''' </summary>
    Public Function ExistsReportByName(ByVal report As String)
        Dim bExists As Boolean = False
        Dim rep As Report
        Dim arrRep As ArrayList
        Try
            arrRep = GetReports()
            For Each rep In arrRep
                If rep.ReportName.Equals(report) Then
                    bExists = True
                    Exit For
                End If
            Next
            Return bExists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Appends the lowest free counter to a taken name. If "Sales" and "Sales 1" exist, the first
    ''' candidate "Sales 1" is taken, so the result is "Sales 2". A free name is returned unchanged.
    ''' </summary>
    Private Function GetUniqueName(ByVal name As String) As String
        Dim bSuccess As Boolean = False
        Try
            Dim i As Integer
            Dim res As String = name

            If ExistsReportByName(name) Then
                For i = 1 To Integer.MaxValue
                    res = name & " " & i.ToString
                    If Not ExistsReportByName(res) Then
                        Exit For
                    End If
                Next
            End If

            Return res
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads the same field as ActiveReport, but the setter goes through ReportSelectedImpl, which
    ''' updates flags and title bars and raises ReportSelected.
    ''' </summary>
    Public Property SelectedReport() As Report
        Get
            Return _reportActive
        End Get
        Set(ByVal Value As Report)
            ReportSelectedImpl(Value)
        End Set
    End Property

    Private Sub OlapDataContainer_OLAPDataConsumerCreated(ByVal sender As Object, ByVal e As ReportEventArgs)
        ' Replaces the sender's report with _reportActive. This relies on AddReport making the new
        ' report active before its content is created.
        RaiseEvent OLAPDataConsumerCreated(Me, New ReportEventArgs(_reportActive, e.OLAPDatacontainer, e.OLAPDataConsumer))
    End Sub

    'Called directly or indirectly by user
    Friend Sub RemoveReport(ByVal report As Report)
        Try
            If Not report Is Nothing Then
                ' The event args describe the active report rather than the one being removed, so
                ' _reportActive and its content must be set when this runs.
                RaiseEvent ReportBeforeDeleted(report, New ReportEventArgs(_reportActive, _reportActive.OlapDataContainer, _reportActive.OlapDataContainer.content.selecteditem))
                ' The report moves to the cache but stays in Controls with its handlers attached,
                ' so AddReport can revive it.
                _reports.Remove(report)
                _cachedReports.Add(report)

                report.Visible = False
                ' The active report is cleared directly, without raising ReportSelected.
                _reportActive = Nothing
                RaiseEvent ReportAfterDeleted(report, New ReportEventArgs(report, Nothing, Nothing))
                ' In table mode, the remaining reports close the gap.
                If LayoutType = LayoutMode.Table Then
                    PositionReports()
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the cleanup timer of a spreadsheet's OLAPGrid and detaches the three handlers that
    ''' AddReport attaches. For spreadsheet reports, the content must be an OLAPGrid or the cast
    ''' throws.
    ''' </summary>
    Private Sub CleanUp(ByVal myReport As Report)
        Try
            'disable tmr if attached to report
            If myReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.Spreadsheet Then
                CType(myReport.OlapDataContainer.Content, OLAPGrid).tmrCleanup.Stop()
                CType(myReport.OlapDataContainer.Content, OLAPGrid).tmrCleanup.Enabled = False
            End If

            'detach coupled events
            RemoveHandler myReport.ReportSelected, AddressOf Me._reportActive_ReportSelected
            RemoveHandler myReport.ReportTitleChanged, AddressOf Me._reportActive_ReportTitleChanged
            RemoveHandler myReport.OLAPDataConsumerCreated, AddressOf Me.OlapDataContainer_OLAPDataConsumerCreated

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Public Sub RemoveReport()
        Try
            ' Finds the child report whose Selected property is True, which may differ from
            ' _reportActive.
            Dim rpt As Report = CType(Helper.Container.GetCtrlFromProperty(Me, GetType(Report), "Selected", True), Report)
            If Not rpt Is Nothing Then
                ' As in the other overload, the before-delete args are built from _reportActive,
                ' so it must be set.
                RaiseEvent ReportBeforeDeleted(rpt, New ReportEventArgs(_reportActive, _reportActive.OlapDataContainer, _reportActive.OlapDataContainer.content.selecteditem))
                _reports.Remove(rpt)
                rpt.Visible = False
                rpt.Selected = False
                _cachedReports.Add(rpt)
                _reportActive = Nothing
                ' Unlike the other overload, the after-delete args carry the removed report's
                ' container and content.
                RaiseEvent ReportAfterDeleted(rpt, New ReportEventArgs(rpt, rpt.OlapDataContainer, rpt.OlapDataContainer.Content))
                If LayoutType = LayoutMode.Table Then
                    PositionReports()
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Dispatches the copy-selection menu items by their Description. Text then names either the
    ''' target report or the content type.
    ''' </summary>
    Private Sub mnuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim rep As Report
        Dim reportName As String

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim header As CustomMenuItem = CType(sender, CustomMenuItem)

            reportName = header.Text
            Select Case header.Description
                Case "AddSelectionToReport"
                    ' The item text is the report's Text, while FindReport compares ReportName, so
                    ' the two must agree for a report to be found.
                    rep = Me.FindReport(header.Text)
                    AddSelectionToReport(rep)
                Case "AddSelectionToNewReport"
                    ' Spaces are stripped before parsing, so "Perspective Chart" becomes
                    ' PerspectiveChart. Each caption must spell an OLAPContent member once spaces
                    ' are removed, or Parse throws.
                    Dim olapContent As OLAPConstants.OLAPContent = CType([Enum].Parse(GetType(OLAPConstants.OLAPContent), reportName.Replace(" ", String.Empty)), OLAPConstants.OLAPContent)
                    AddSelectionToNewReport(olapContent)
            End Select

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Opens the link dialog with every other live report built on the same server, database and
    ''' cube as the active report, plus the links the active report already has.
    ''' </summary>
    Public Sub LinkedReports()
        Dim colLinked As ArrayList
        Dim colReports As New ArrayList
        Dim od As OLAPData
        Dim odRep As OLAPData
        Dim rep As Report

        Try
            od = Me._reportActive.OlapDataContainer.content.olapdata
            Dim frm As New frmReportsLinked
            Dim arrRep As ArrayList = GetReports()
            For Each rep In arrRep
                'bind all other reports from same cube to report list
                odRep = rep.OlapDataContainer.Content.olapdata
                ' The active report matches itself here and is removed afterwards, so only other
                ' reports remain.
                If od.Server = odRep.Server And od.Database = odRep.Database And od.Cube = odRep.Cube Then
                    colReports.Add(rep)
                End If
            Next

            colReports.Remove(_reportActive)
            If colReports.Count = 0 Then
                MessageBox.Show("There are no reports to link to.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf arrRep.Count = 0 Then
                MessageBox.Show("There are not any reports to link to.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            colLinked = _reportActive.OlapDataContainer.Content.LinkedReports

            frm.AddReports(_reportActive, colReports, colLinked)
            frm.ShowDialog()
            frm.Dispose()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Checks that a perspective chart can show the data: exactly one non-Measures dimension on
    ''' rows, and only the Measures dimension on columns. Both axes are checked, so up to two
    ''' messages can appear before False is returned.
    ''' </summary>
    Public Function IsPerspectiveChartValidForOlapData(ByVal od As OLAPData) As Boolean
        Dim bValid As Boolean = True
        Try
            If od.DimensionList.CountDimensions(DimensionContainer.DimensionType.Row) > 1 Then
                MessageBox.Show("The rows axis must contain only one dimension.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bValid = False
            ElseIf od.DimensionList.GetDimension(0, DimensionContainer.DimensionType.Row).Dimension = "Measures" Then
                MessageBox.Show("The rows axis cannot contain the 'Measures'-dimension.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bValid = False
            End If

            If od.DimensionList.CountDimensions(DimensionContainer.DimensionType.Col) > 1 Then
                MessageBox.Show("The column axis must contain only one dimension.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bValid = False
            ElseIf od.DimensionList.GetDimension(0, DimensionContainer.DimensionType.Col).Dimension <> "Measures" Then
                MessageBox.Show("The column axis can only contain the 'Measures'-dimension.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bValid = False
            End If

            Return bValid
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Creates a report of the chosen type from the active report's current selection. The data
    ''' must be fetched and current first. The new report copies the active report's maximized or
    ''' restored state.
    ''' </summary>
    Public Sub AddSelectionToNewReport(ByVal olapContent As OLAPConstants.OLAPContent)
        Dim odSelection As OLAPData
        Dim odConsumer As IOLAPDataConsumer
        Dim rep As Report = Nothing
        Dim ostReportState As Report.ReportState

        Try
            ' Captured before AddReport, which changes which report is active.
            ostReportState = _reportActive.MyReportState

            ' Or evaluates both operands, so the content and its olapdata must both exist even
            ' when no data has been fetched.
            If (Not Me._reportActive.OlapDataContainer.Content.DataFetched) Or Me._reportActive.OlapDataContainer.Content.olapdata.DirtyFlag Then
                MessageBox.Show("You must retrieve data before using this command.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Exit Try skips the rest of the block, which here ends the method.
                Exit Try
            End If

            odConsumer = Me._reportActive.OlapDataContainer.Content

            'get the OLAPData instance from the selected portion of the report
            odSelection = odConsumer.GetOLAPDataFromSelection()

            'test if report is up to date
            If odSelection.DirtyFlag Then
                MessageBox.Show("You must update report before using this command.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            'check if perspective chart is valid
            If olapContent = OLAPConstants.OLAPContent.PerspectiveChart Then
                If Not IsPerspectiveChartValidForOlapData(odSelection) Then
                    Exit Sub
                End If
            End If

            ' The cube name becomes the title, so repeated copies get titles such as "Sales 1" and
            ' "Sales 2" through GetUniqueName.
            rep = Me.AddReport(odSelection.Cube, odSelection, olapContent)
            ' Subscribers are notified before the new report fetches its data through GetOLAPData.
            RaiseEvent OLAPDataChanged(Me, New ReportEventArgs(rep, rep.OlapDataContainer, rep.OlapDataContainer.Content.selecteditem))

            rep.OlapDataContainer.Content.selecteditem.GetOLAPData()
            Me.SelectedReport = rep

            If ostReportState = Report.ReportState.Maximized Then
                rep.MyReportState = Report.ReportState.Maximized
            Else
                rep.MyReportState = Report.ReportState.Restored
            End If

            rep.pnlTitleBar.Refresh()

        Catch ex As Exception
            ' A report that was created before the failure is parked in the cache rather than left
            ' visible.
            If rep Is Nothing = False Then
                RemoveReport(rep)
            End If
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deep-copies OLAPData by writing it to XML in memory and reading it back. Only members the
    ''' XmlSerializer handles, public and serializable, survive the copy.
    ''' </summary>
    Private Function CopyOLAPData(ByVal od As OLAPData) As OLAPData
        Dim xsOLAPData As System.Xml.Serialization.XmlSerializer
        Dim stm As MemoryStream
        Dim odNew As OLAPData

        Try
            'instance of serializer
            xsOLAPData = New System.Xml.Serialization.XmlSerializer(GetType(OLAPData))

            stm = New MemoryStream
            'using the olapdata-serializer write the report info to the stream
            xsOLAPData.Serialize(stm, od)
            'rewind the stream
            stm.Seek(0, SeekOrigin.Begin)
            'read the report back into the structure
            odNew = CType(xsOLAPData.Deserialize(stm), OLAPData)

            Return odNew

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Replaces the target report's data with a copy of the active report's selection. Both sides
    ''' must be current and from the same cube, and a perspective chart target must pass its own
    ''' validation.
    ''' </summary>
    Public Sub AddSelectionToReport(ByVal report As Report)
        Dim odSelection As OLAPData
        Dim odNew As OLAPData
        Dim olapDataTarget As OLAPData
        Dim odConsumer As IOLAPDataConsumer

        Try
            If (Not Me._reportActive.OlapDataContainer.Content.DataFetched) Or Me._reportActive.OlapDataContainer.Content.OlapData.DirtyFlag Then
                MessageBox.Show("You must retrieve data before using this command.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            odConsumer = Me._reportActive.OlapDataContainer.Content

            'get the OLAPData instance from the selected portion of the report
            odSelection = odConsumer.GetOLAPDataFromSelection()

            'retreive olapdata from report
            olapDataTarget = report.OlapDataContainer.Content.selecteditem.olapdata

            'test if report is up to date
            If olapDataTarget.DirtyFlag Then
                MessageBox.Show("You must update report before using this command.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            'test if cubes are the same
            If odSelection.Server <> olapDataTarget.Server Or _
              odSelection.Database <> olapDataTarget.Database Or _
              odSelection.Cube <> olapDataTarget.Cube Then
                MessageBox.Show("You can only copy data between reports whose data come from the same cube.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            'check if perspective chart is valid
            If report.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.PerspectiveChart Then
                If Not IsPerspectiveChartValidForOlapData(odSelection) Then
                    Exit Sub
                End If
            End If

            'duplicate od
            odNew = CopyOLAPData(odSelection)

            ' The target is selected before its data changes, so the OLAPDataChanged and selection
            ' handlers see it as the active report.
            ReportSelectedImpl(report)
            report.OlapDataContainer.Content.selecteditem().olapdata = odNew

            RaiseEvent OLAPDataChanged(Me, New ReportEventArgs(report, report.OlapDataContainer, report.OlapDataContainer.Content.selecteditem))
            report.OlapDataContainer.Content.selecteditem.GetOLAPData()

            'selected report may be different when copying
            SelectedReport = report
            report.pnlTitleBar.Refresh()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Subscribed per report in AddReport, so a click on any live report's title selects it, not
    ''' only the active one.
    ''' </summary>
    Private Sub _reportActive_ReportSelected(ByVal sender As Object, ByVal e As ReportEventArgs)
        Try
            ReportSelectedImpl(e.Report)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears Selected and repaints the title bar of every live report except the given one.
    ''' Passing Nothing clears them all.
    ''' </summary>
    Private Sub DeselectReports(ByVal excludingReport As Report)
        Try
            For Each rep As Report In _reports
                If Not rep Is excludingReport Then
                    If rep.Selected Then
                        rep.Selected = False
                        rep.pnlTitleBar.Refresh()
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes newReport the single selected, front-most and active report and raises ReportSelected.
    ''' Selecting the already active report only deselects the others. Nothing clears the active
    ''' report without an event.
    ''' </summary>
    Private Sub ReportSelectedImpl(ByVal newReport As Report)
        Try
            DeselectReports(newReport)
            If Not newReport Is Nothing Then
                If _reportActive Is newReport Then
                    Exit Sub
                Else
                    If Not _reportActive Is Nothing Then
                        _reportActive.Selected = False
                        _reportActive.pnlTitleBar.Refresh()
                    End If
                End If

                newReport.Selected = True
                _reportActive = newReport
                newReport.BringToFront()
                ' The args are built after the field is reassigned, so they describe the new
                ' report.
                RaiseEvent ReportSelected(newReport, New ReportEventArgs(_reportActive, _reportActive.OlapDataContainer, _reportActive.OlapDataContainer.Content))
                newReport.pnlTitleBar.Refresh()
            Else
                _reportActive = Nothing
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub _reportActive_ReportTitleChanged(ByVal sender As Object, ByVal e As ReportEventArgs)
        ' Passes the original sender and args through unchanged.
        RaiseEvent ReportTitleChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Bound through WithEvents, so it runs only for the currently active report's context menu. It
    ''' appends the copy-selection submenus, whose clicks go to mnuItem_Click.
    ''' </summary>
    Private Sub _reportActive_BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs) Handles _reportActive.BeforeContextMenuIsShown
        Dim item As CustomMenuItem
        Dim contMenu As ContextMenu
        Dim arr As ArrayList
        Dim hdr As CustomMenuItem
        Dim rep As Report

        Dim arrRep As ArrayList
        Try
            contMenu = e.ContextMenu
            arrRep = GetReports()

            'add Add Selection To Report Options
            hdr = New CustomMenuItem("Add Selection To Report...", True)
            contMenu.MenuItems.Add(hdr)
            'disable add action if report is user mdx
            If Me.SelectedReport.OlapDataContainer.Content.olapdata.usermdx Then
                hdr.Enabled = False
            End If

            ' Lists every live report, the active one included, with its Text as the caption that
            ' mnuItem_Click later looks up.
            For Each rep In arrRep
                arr = New ArrayList
                item = New CustomMenuItem(rep.Text, True)
                item.Description = "AddSelectionToReport"
                hdr.MenuItems.Add(item)
                AddHandler item.Click, AddressOf mnuItem_Click
            Next

            'add Add Selection To New Report Options
            hdr = New CustomMenuItem("Add Selection To New Report", True)
            contMenu.MenuItems.Add(hdr)
            'disable add action if report is user mdx
            If Me.SelectedReport.OlapDataContainer.Content.olapdata.usermdx Then
                hdr.Enabled = False
            End If
            ' Each caption must map to an OLAPContent name once spaces are removed, as
            ' mnuItem_Click parses it.
            item = New CustomMenuItem("Chart", True)
            item.Description = "AddSelectionToNewReport"
            AddHandler item.Click, AddressOf mnuItem_Click
            hdr.MenuItems.Add(item)

            item = New CustomMenuItem("Gauge", True)
            item.Description = "AddSelectionToNewReport"
            AddHandler item.Click, AddressOf mnuItem_Click
            hdr.MenuItems.Add(item)

            item = New CustomMenuItem("Perspective Chart", True)
            item.Description = "AddSelectionToNewReport"
            AddHandler item.Click, AddressOf mnuItem_Click
            hdr.MenuItems.Add(item)

            item = New CustomMenuItem("Spreadsheet", True)
            item.Description = "AddSelectionToNewReport"
            AddHandler item.Click, AddressOf mnuItem_Click
            hdr.MenuItems.Add(item)


        Catch ex As Exception

            ClientHelper.HandleException(ex)

        End Try


    End Sub

    Private Sub _reportActive_OLAPDataContainerCreated(ByVal sender As Object, ByVal e As ReportEventArgs) Handles _reportActive.OLAPDataContainerCreated
        ' Relays the event from the active report with the same report, container and consumer.
        RaiseEvent OLAPDataContainerCreated(sender, New ReportEventArgs(e.Report, e.OLAPDatacontainer, e.OLAPDataConsumer))

    End Sub

    Private Sub _reportActive_DataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs) Handles _reportActive.DataRetrieved
        ' Relays with the container as sender and fresh empty args.
        RaiseEvent DataRetrieved(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Minimizes every non-deleted report, whatever the layout mode.
    ''' </summary>
    Public Sub MinimizeAll()
        Dim rep As Report
        Try
            For Each rep In GetReports()
                rep.SetReportState(Report.ReportState.Minimized)
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for the first cached report on the same server, database and cube with the same
    ''' content type. GetReportFromCache uses the identical test, because AddReport calls this and
    ''' then that.
    ''' </summary>
    Private Function ExistsReportInCache(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal content As OLAPConstants.OLAPContent) As Boolean
        Dim cache As Boolean = False
        Try
            For Each _rep As Report In _cachedReports
                Dim od As OLAPData = _rep.OlapDataContainer.Content.OLAPData
                If (od.Server = server And od.Database = database And od.Cube = cube) And _rep.OlapDataContainer.OLAPContent = content Then
                    cache = True
                    Exit For
                End If
            Next
            Return cache
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first cached report that matches, or Nothing.
    ''' </summary>
    Private Function GetReportFromCache(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal content As OLAPConstants.OLAPContent) As Report
        Dim cache As Boolean = False
        Dim rep As Report
        Try
            For Each _rep As Report In _cachedReports
                Dim od As OLAPData = _rep.OlapDataContainer.Content.OLAPData
                If (od.Server = server And od.Database = database And od.Cube = cube) And _rep.OlapDataContainer.OLAPContent = content Then
                    rep = _rep
                    cache = True
                    Exit For
                End If
            Next
            ' IIf evaluates both branches and returns Object, which is converted back to Report on
            ' return.
            Return IIf(cache, rep, Nothing)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Handles the container's own right-click menu. Only "Minimize All" is acted on here.
    ''' </summary>
    Private Sub ContextMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim hdr As String
        Try
            hdr = CType(sender, CustomMenuItem).Text
            Select Case hdr
                Case "Minimize All"
                    MinimizeAll()
            End Select
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Every press starts a new drag anchor. A single right click also shows the container's
    ''' context menu at the cursor.
    ''' </summary>
    Private Sub ReportContainer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim contMnu As ContextMenu
        Dim contMnuItem As CustomMenuItem
        Try
            _bMouseDown = True
            _iX = e.X
            _iY = e.Y


            ' A 1 by 1 rectangle has a non-zero height, so it counts as drawn until MouseUp or a
            ' later action clears it.
            _rectReport = New RectangleF(CSng(_iX), CSng(_iY), 1, 1)

            If e.Button = MouseButtons.Right And e.Clicks = 1 Then

                contMnu = New ContextMenu
                contMnuItem = New CustomMenuItem("Minimize All", True)
                AddHandler contMnuItem.Click, AddressOf Me.ContextMenuItem_Click
                contMnu.MenuItems.Add(contMnuItem)
                ' Subscribers can append items to contMnu before it is shown. The sender is
                ' forwarded unchanged from the mouse event.
                RaiseEvent BeforeContextMenuIsShown(sender, New CustomMenuItemEventArgs(contMnu))

                contMnu.Show(Me, New System.Drawing.Point(e.X, e.Y))
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' While the left button is held, normalizes the drag into a rectangle with a positive size,
    ''' whichever direction the mouse moves. For example, anchor (100, 50) and cursor (40, 80) give
    ''' X 40, Y 50, width 60 and height 30.
    ''' </summary>
    Private Sub ReportContainer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Dim newX As Double
        Dim newY As Double
        Try

            newX = e.X
            newY = e.Y

            If e.Button = MouseButtons.Left Then

                'lower right direction
                If newX > _iX And newY > _iY Then
                    _rectReport.X = CSng(_iX)
                    _rectReport.Y = CSng(_iY)
                    _rectReport.Height = CSng(newY - _iY)
                    _rectReport.Width = CSng(newX - _iX)
                    'upper left direction
                ElseIf newX < _iX And newY < _iY Then
                    _rectReport.X = CSng(newX)
                    _rectReport.Y = CSng(newY)
                    _rectReport.Height = CSng(_iY - newY)
                    _rectReport.Width = CSng(_iX - newX)
                    'upper right direction
                ElseIf newX > _iX And newY < _iY Then
                    _rectReport.X = CSng(_iX)
                    _rectReport.Y = CSng(newY)
                    _rectReport.Height = CSng(_iY - newY)
                    _rectReport.Width = CSng(newX - _iX)
                    'lower left direction
                ElseIf newX < _iX And newY > _iY Then
                    _rectReport.X = CSng(newX)
                    _rectReport.Y = CSng(_iY)
                    _rectReport.Height = CSng(newY - _iY)
                    _rectReport.Width = CSng(_iX - newX)
                End If

                ' Only the container surface is repainted, not the reports under the rectangle.
                Me.Invalidate(False)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws the drag rectangle with a translucent fill, a border and a centered hint. The hint
    ''' uses the same 24 by 200 minimum that MouseUp applies before offering a menu.
    ''' </summary>
    Private Sub ReportContainer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim sf As New StringFormat
        Dim strText As String


        Try
            If _rectReport.Height <> 0 Then
                'rectangle fill
                Using br As New SolidBrush(Color.FromArgb(100, Color.LightSteelBlue))
                    e.Graphics.FillRectangle(br, _rectReport)
                End Using
                'rectangle border 
                e.Graphics.DrawRectangle(Pens.SteelBlue, New Rectangle(CInt(_rectReport.X), CInt(_rectReport.Y), CInt(_rectReport.Width), CInt(_rectReport.Height)))
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                sf.Trimming = StringTrimming.EllipsisCharacter
                If LayoutType = LayoutMode.FreePositioning Then
                    ' Either dimension below the minimum fails. For example, 150 wide by 30 high
                    ' shows "Size not OK." because 150 < 200.
                    If _rectReport.Height < 24 Or _rectReport.Width < 200 Then
                        strText = "Size not OK."
                    Else
                        strText = "Size OK."
                    End If
                Else
                    ' In table mode the rectangle is still drawn during the drag, but only to say
                    ' that it cannot be used.
                    strText = "Cannot be used since 'Dashboard View' is activated."
                End If
                e.Graphics.DrawString(strText, Me.Font, Brushes.Black, _rectReport, sf)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Handles the two rectangle menu items. Both rely on _rectReport still holding the drawn
    ''' bounds.
    ''' </summary>
    Private Sub RectangleAction(ByVal sender As Object, ByVal e As EventArgs)
        Dim evt As ReportAddRequestEventArgs
        Dim hdr As CustomMenuItem
        Try
            hdr = sender
            Select Case hdr.Text
                'add
                Case "Add Report..."
                    evt = New ReportAddRequestEventArgs
                    RaiseEvent ReportAddRequest(Me, evt)
                    ' The rectangle is left untouched here, so an AddReport call that follows
                    ' while its Height is non-zero places the new report in the drawn area.
                    AddReport(evt.Cubes, OLAPConstants.OLAPContent.Spreadsheet)
                    'move
                Case "Move Report"
                    If Not SelectedReport Is Nothing Then
                        ' The report is hidden while its bounds change and shown again afterwards,
                        ' so it reappears once at the new location. Restore sizes are updated to
                        ' match.
                        SelectedReport.Visible = False
                        SelectedReport.Left = CInt(_rectReport.X)
                        SelectedReport.Top = CInt(_rectReport.Y)
                        SelectedReport.Height = CInt(_rectReport.Height)
                        SelectedReport.Width = CInt(_rectReport.Width)
                        SelectedReport.RestoreHeight = CInt(_rectReport.Height)
                        SelectedReport.RestoreWidth = CInt(_rectReport.Width)
                        SelectedReport.Visible = True
                        _rectReport.Height = 0
                        Me.Invalidate(False)
                    End If
            End Select

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the drawn rectangle from outside, so a later add opens maximized instead of in the
    ''' old area.
    ''' </summary>
    Public Sub HideRectangleAction()
        Try
            _rectReport.Height = 0
            Me.Invalidate(False)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Ends a drag. A release at the anchor point discards the rectangle. In free mode, a rectangle
    ''' of at least 200 wide by 24 high keeps its bounds and offers Add or Move. Anything else is
    ''' cleared.
    ''' </summary>
    Private Sub ReportContainer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        Dim contMnu As ContextMenu
        Dim contMnuItem As CustomMenuItem
        Try
            'no valid mouseup has occured
            If e.X = _iX And e.Y = _iY Then
                _rectReport.Height = 0
                _rectReport.Width = 0
                Me.Invalidate()
                Exit Sub
            Else
                If LayoutType = LayoutMode.FreePositioning Then
                    'check if any dimensions
                    If _rectReport.Height > 0 And _rectReport.Width > 0 Then
                        'check dimension of report area
                        If _rectReport.Height >= 24 And _rectReport.Width >= 200 Then
                            contMnu = New ContextMenu
                            contMnuItem = New CustomMenuItem("Add Report...", True)
                            AddHandler contMnuItem.Click, AddressOf Me.RectangleAction
                            contMnu.MenuItems.Add(contMnuItem)
                            contMnuItem = New CustomMenuItem("Move Report", True)
                            AddHandler contMnuItem.Click, AddressOf Me.RectangleAction
                            contMnu.MenuItems.Add(contMnuItem)
                            ' The rectangle stays set while the menu is open, so the chosen action
                            ' can read its bounds.
                            contMnu.Show(Me, New System.Drawing.Point(e.X, e.Y))
                        Else
                            _rectReport.Height = 0
                            _rectReport.Width = 0
                        End If
                    Else
                        _rectReport.Height = 0
                        _rectReport.Width = 0
                    End If
                Else
                    _rectReport.Height = 0
                    _rectReport.Width = 0
                End If
            End If
            _bMouseDown = False
            Me.Invalidate(False)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' On every resize, rescales reports by their stored percentages and then reflows them in table
    ''' mode. Both steps are skipped while a user resize is in progress.
    ''' </summary>
    Private Sub ReportContainer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim rpt As Report
        Try
            'reset height and with using percentage values
            If _bSizeInPercentage = True And Not ReportIsResized() Then
                ' Each report that does not fill the container gets its stored fraction of the new
                ' size. For example, a HeightInPercent of 0.5 in a 600-high container gives 300.
                For i As Integer = _reports.Count - 1 To 0 Step -1

                    rpt = _reports(i)

                    If rpt.Dock <> DockStyle.Fill Then
                        rpt.Height = CInt(rpt.HeightInPercent * Me.Height)
                        rpt.Width = CInt(rpt.WidthInPercent * Me.Width)
                    End If
                Next
            End If

            'position reports
            If _enmLayoutMode = ReportContainer.LayoutMode.Table And Not ReportIsResized() Then
                PositionReports()
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
