' Implements commands and toggle properties that the main form exposes for functions, projects,
' reports, sheets, OLAP server connections and writeback. Nearly every member reaches through
' _frmProject to the selected report's OlapDataContainer.Content, often through an Object
' variable, so the member called is resolved at run time. Most commands pass exceptions to
' ClientHelper.HandleException, while the OLAP server, move-report, expand and IntelliChart
' members wrap and rethrow, so their callers must handle the failure. Writeback runs in order:
' CanBeginWriteback gates BeginWriteback, then CanCommit gates CommitWriteback or CancelWriteback.
' Members without a Try, such as the quadrant properties, need _frmProject and a selected report
' to exist.
Imports System.ComponentModel

Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Helper
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.Controls


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "DePaul"

#Region "Functions"


    ''' <summary>
    ''' Deletes through the project's function tree; errors go to the shared handler rather than to
    ''' the caller.
    ''' </summary>
    Public Sub DeleteFunction()
        Try
            _frmProject.MyFunctionsTree.DeleteFunction()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Public Sub ImportFunctions()
        Try
            _frmProject.MyFunctionsTree.ImportFunctions()
        Catch ex As Exception
            ' Import errors are shown to the user as an informational message with the innermost
            ' exception's text, not sent through ClientHelper.
            MessageBox.Show(ex.GetBaseException.Message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Public Sub EditFunction()
        Try
            _frmProject.MyFunctionsTree.EditFunction()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "Project"

    ''' <summary>
    ''' Replaces any open project with a new MDI child project window, and returns without creating
    ''' one if the user cancels closing the current project.
    ''' </summary>
    Public Sub NewProject()
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim result As DialogResult
            ' With no project open, Yes stands in as the close result, so the window is always
            ' created.
            If IsProjectOpen() Then
                result = CloseProjectImpl()
            Else
                result = DialogResult.Yes
            End If
            ' Any result except Cancel (Yes or No from closing) goes on to create the project.
            If Not (result = DialogResult.Cancel) Then
                _frmProject = New frmProject
                _frmProject.MdiParent = Me
                _frmProject.Show()
                _frmProject.Splitter3.Enabled = False
                ' The Closing handler is attached after Show, so _frmProject_Closing only sees
                ' closes that happen after creation finishes.
                AddHandler _frmProject.Closing, New System.ComponentModel.CancelEventHandler(AddressOf _frmProject_Closing)
            End If
            ' Runs whether or not a project was created, so the toolbar reflects the current state
            ' even after a cancel.
            RefreshToolbar()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "Reports"
    ''' <summary>
    ''' True only when the selected report is an OLAP data consumer that is already in writeback
    ''' mode. The content is late-bound, so GetBeginWriteback is resolved on whatever content type
    ''' is loaded.
    ''' </summary>
    Public Function CanCommit() As Boolean
        Try
            If IsSelectedReportOlapDataConsumer() Then
                Dim content As Object = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content
                If content.GetBeginWriteback() Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch Ex As Exception
            ' After the handler runs, the function falls off its end and returns the Boolean
            ' default, False.
            ClientHelper.HandleException(Ex)
        End Try
    End Function

    ''' <summary>
    ''' The inverse of CanCommit, except that a perspective chart is excluded, so such a report may
    ''' be committable but never begins writeback from here. On an exception it also returns False.
    ''' </summary>
    Public Function CanBeginWriteback() As Boolean
        Try
            'If BeginWriteBack then canbeginwriteback is false

            If IsSelectedReportOlapDataConsumerExcludingPerspectiveChart() Then
                Dim content As Object = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content
                If Not content.GetBeginWriteback() Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Function

    ''' <summary>
    ''' Puts the selected content into writeback mode, after which CanCommit returns True and
    ''' CanBeginWriteback returns False.
    ''' </summary>
    Public Sub BeginWriteback()
        Try
            Dim content As Object = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content
            content.BeginWriteback()
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub

    Public Sub CommitWriteback()
        Dim content As Object
        Try
            Me.Cursor = Cursors.WaitCursor
            content = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content
            ' True ends writeback and keeps the changes; CancelWriteback passes False to end it
            ' and drop them.
            content.EndWriteback(True)
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub CancelWriteback()
        Dim content As Object
        Try
            content = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content
            content.EndWriteback(False)
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Late-bound call on the selected content; a content type without this member raises an
    ''' exception, which goes to the handler.
    ''' </summary>
    Public Sub RevertToOriginalValue()
        Try
            Dim content As Object = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content
            content.RevertToOriginalValue()
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an MDX query from the current selection, runs it, and hands the data and cellset to
    ''' the chart, which then adds a series.
    ''' </summary>
    Public Sub AddSeries()
        Try
            Dim selectionData As OLAPData = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.GetOLAPDataFromSelection
            Dim mdx As String = MDXBuilder.GetMDX(selectionData, False)
            ' The cellset is fetched before anything is assigned, so a failing query leaves the
            ' content unchanged.
            Dim cs As ADOMD.Cellset = MDXBuilder.GetCellSet(selectionData, mdx)
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData = selectionData
            ' The cast requires the content to be an OLAPChart; any other content raises
            ' InvalidCastException, which goes to the handler.
            CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, OLAPChart).CellSet = cs
            CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, OLAPChart).AddSeries()
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub

    Public Sub SaveChartToImage()
        Try
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.SaveChartToImage()
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation first; DeleteReportImpl below removes the report without asking.
    ''' </summary>
    Public Sub DeleteReport()
        Dim result As DialogResult
        Try
            If IsReportSelected() Then
                result = MessageBox.Show("Are you sure you want to delete this report?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.Yes Then
                    _frmProject.reportContainer.RemoveReport()
                End If
            End If
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the selected report's member names in a modal dialog, or an information message when
    ''' no report is selected or the list is empty.
    ''' </summary>
    Public Sub MemberNames()
        Try
            Dim selectedReport As Brinolin.GUI.OLAPControls.Report = _frmProject.reportContainer.SelectedReport
            If selectedReport Is Nothing Then
                MessageBox.Show("There is no report selected.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The list is read here for the count and read again below to fill the dialog.
            If selectedReport.OlapDataContainer.Content.GetMemberNameList().Count = 0 Then
                MessageBox.Show("No member names have been added.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim f As New frmMemberName()
            f.MemberNameList = selectedReport.OlapDataContainer.Content.GetMemberNameList()
            f.AddMemberNames()
            f.ShowDialog()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Overloads Sub DeleteReportImpl()
        Try
            If IsReportSelected() Then
                _frmProject.reportContainer.RemoveReport()
            End If
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub
#End Region

#Region "Options"
    ''' <summary>
    ''' With no report selected, selectedReport stays Nothing and the options form is built with
    ''' Nothing.
    ''' </summary>
    Public Sub Options()
        Dim frmOptions As frmOptions
        Dim selectedReport As Brinolin.GUI.OLAPControls.Report
        Try
            If IsReportSelected() Then
                selectedReport = _frmProject.reportContainer.SelectedReport
            End If
            frmOptions = New frmOptions(selectedReport)
            frmOptions.ShowDialog()
            ' A form shown with ShowDialog is hidden, not disposed, when closed, so it is disposed
            ' here; an exception in ShowDialog skips this line.
            frmOptions.Dispose()
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub
#End Region

#Region "OLAP Server"
    Public Sub DisconnectOlapServer()
        Try
            _frmProject.olapBrowser.Disconnect()
        Catch Ex As Exception
            ' Wraps the error with the same message and the original as inner exception, leaving
            ' display to the caller.
            Throw New System.ApplicationException(Ex.Message, Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a dialog that moves the current sheet's reports to another sheet, after checking that
    ''' there are reports and at least one other sheet.
    ''' </summary>
    Public Sub MoveReports()
        Dim reports As ArrayList
        Dim f As frmMoveReports
        Dim page As Tabpage
        Dim allTabpages As ArrayList
        Dim otherTabpages As ArrayList

        Try
            reports = _frmProject._relations.GetReports(_frmProject.tabSheets.GetSelectedTabpage)
            If reports.Count = 0 Then
                MessageBox.Show("There are no reports to move.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            otherTabpages = New ArrayList
            allTabpages = _frmProject.tabSheets.Tabpages
            ' With one sheet there is no target; for example, three sheets give two targets in
            ' otherTabpages.
            If allTabpages.Count <= 1 Then
                MessageBox.Show("There does not exist a sheet where you can move your reports to.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            For Each page In allTabpages
                ' Compares by reference, so only the selected tab page object itself is left out.
                If Not page Is _frmProject.tabSheets.GetSelectedTabpage() Then
                    otherTabpages.Add(page)
                End If
            Next
            f = New frmMoveReports(reports, otherTabpages)
            f.ShowDialog()
        Catch Ex As Exception
            Throw New System.ApplicationException(Ex.Message, Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Failures are rethrown as ApplicationException like the other server commands, not shown
    ''' here.
    ''' </summary>
    Public Sub ConnectToOlapServer()
        Try
            _frmProject.olapBrowser.ConnectExt()

        Catch Ex As Exception
            Throw New System.ApplicationException(Ex.Message, Ex)
        End Try
    End Sub

    Public Sub RefreshOlapServers()
        Try
            _frmProject.olapBrowser.RefreshBrowser()
        Catch Ex As Exception
            Throw New System.ApplicationException(Ex.Message, Ex)
        End Try
    End Sub
#End Region

#Region "Sheets"

    ''' <summary>
    ''' Sheet commands delegate to the tab control and report errors through the shared handler.
    ''' </summary>
    Public Sub AddSheet()
        Try
            _frmProject.tabSheets.AddTab()
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub

    Public Sub DeleteSheet()
        Try
            _frmProject.tabSheets.RemoveTab()
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub

    Public Sub MoveSheet()
        Try
            _frmProject.tabSheets.MoveTabpage()
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls ShowFormatting late-bound on the selected content, so a content type without it raises
    ''' an exception that goes to the handler.
    ''' </summary>
    Public Sub SpreadsheetOptions()
        Try
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.ShowFormatting()
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub

    Public Sub RenameSheet()
        Try
            _frmProject.tabSheets.RenameTab()
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub
#End Region

#Region "Toggle Properties"
    ' toggle implementation
    ' toggles can not be set apart from querying.

    ' when querying we do the querying but we don't
    ' need to return the value. Instead we need to inverse
    ' the setting in the appsettings object
    Public Property AutoExecute() As Boolean
        Get
            Return AppSettings.AutoExecute
        End Get
        Set(ByVal value As Boolean)
            ' this value is assigned while performing a query
            AppSettings.AutoExecute = Not AppSettings.AutoExecute
            ' The stored setting is inverted whatever value is passed, while the passed value is
            ' what each report receives. For example, stored True and a caller setting False gives
            ' stored False and every consumer report False.
            AutoExecuteImpl(value)
        End Set
    End Property

    ''' <summary>
    ''' Pushes the value to every report whose content is a chart, spreadsheet, pivot or perspective
    ''' chart; reports with no content are skipped.
    ''' </summary>
    Private Sub AutoExecuteImpl(ByVal autoExecute As Boolean)
        Try
            Dim currentReport As Brinolin.GUI.OLAPControls.Report
            For Each currentReport In _frmProject.reportContainer.GetReports
                Select Case currentReport.OlapDataContainer.OLAPContent
                    Case OLAPConstants.OLAPContent.None
                        ' if we change the olap data consumer in the future
                        ' we have to do it manually over here
                    Case OLAPConstants.OLAPContent.Chart, _
                         OLAPConstants.OLAPContent.Spreadsheet, _
                         OLAPConstants.OLAPContent.OlapPivot, _
                         OLAPConstants.OLAPContent.PerspectiveChart
                        currentReport.OlapDataContainer.Content.AutoExecute = autoExecute
                End Select
            Next
        Catch Ex As Exception
            ClientHelper.HandleException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' No guard or Try: with no project or no selected report, the exception reaches the caller.
    ''' </summary>
    Public Property ShowOnlyLastDimension() As Boolean
        Get
            Return _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.ShowOnlyLastDimension
        End Get
        Set(ByVal value As Boolean)
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.ShowOnlyLastDimension = value
        End Set
    End Property

    Public Property RemoveEmptyRows() As Boolean
        Get
            ' AndAlso stops at the first False, so with no project or a non-consumer report the
            ' getter returns False without touching the content. It reads the data's
            ' removeEmptyCols flag.
            Return IsProjectOpen() AndAlso (IsSelectedReportOlapDataConsumer AndAlso _
               _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData.removeEmptyCols)
        End Get
        Set(ByVal value As Boolean)
            ' Writes the data's RemoveEmptyCols flag and mirrors the value to the layout manager's
            ' RemoveEmptyRows, so both stay in step.
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData.RemoveEmptyCols = value
            _frmProject.layoutManagerContainer.RemoveEmptyRows = value
        End Set
    End Property

    Public Property RemoveEmptyColumns() As Boolean
        Get
            ' Same short-circuit as RemoveEmptyRows, but reads the data's RemoveEmptyRows flag.
            Return IsProjectOpen() AndAlso (IsSelectedReportOlapDataConsumer AndAlso _
               _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData.RemoveEmptyRows)
        End Get
        Set(ByVal value As Boolean)
            ' Writes the data's RemoveEmptyRows flag and mirrors the value to the layout manager's
            ' RemoveEmptyCols.
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData.RemoveEmptyRows = value
            _frmProject.layoutManagerContainer.RemoveEmptyCols = value
        End Set
    End Property

    ''' <summary>
    ''' Expands only when the selected report is an OLAP data consumer; otherwise it does nothing.
    ''' </summary>
    Public Sub ExpandMember()
        Try
            If IsSelectedReportOlapDataConsumer() Then
                _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.Expand()
            End If
        Catch Ex As Exception
            Throw New System.ApplicationException(Ex.Message, Ex)
        End Try
    End Sub

    Public Property Expand() As Boolean
        Get
            If Not IsProjectOpen() Then
                Return False
            End If
            ' The project check above keeps this from reaching _frmProject when no project is
            ' open.
            Return IsSelectedReportOlapDataConsumer() AndAlso _
                   _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData.Expand
        End Get
        Set(ByVal value As Boolean)
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData.Expand = value
        End Set
    End Property

    ''' <summary>
    ''' Drill and Expand share one flag: Drill is its inverse. Setting Drill True stores Expand
    ''' False, so Drill then reads True and Expand reads False.
    ''' </summary>
    Public Property Drill() As Boolean
        Get
            Return IsProjectOpen() AndAlso (IsSelectedReportOlapDataConsumer AndAlso Not _
                   _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData.Expand)
        End Get
        Set(ByVal value As Boolean)
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData.Expand = Not value
        End Set
    End Property

    ''' <summary>
    ''' Each quadrant, zoom and None property passes straight through to the selected content with
    ''' no guard, so a missing project or report raises an exception to the caller.
    ''' </summary>
    Public Property FirstQuadrant() As Boolean
        Get
            Return _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.FirstQuadrant
        End Get
        Set(ByVal value As Boolean)
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.FirstQuadrant = value
        End Set
    End Property

    Public Property SecondQuadrant() As Boolean
        Get
            Return _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.SecondQuadrant
        End Get
        Set(ByVal value As Boolean)
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.SecondQuadrant = value
        End Set
    End Property

    Public Property ThirdQuadrant() As Boolean
        Get
            Return _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.ThirdQuadrant
        End Get
        Set(ByVal value As Boolean)
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.ThirdQuadrant = value
        End Set
    End Property

    Public Property FourthQuadrant() As Boolean
        Get
            Return _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.FourthQuadrant
        End Get
        Set(ByVal value As Boolean)
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.FourthQuadrant = value
        End Set
    End Property

    Public Property ZoomArea() As Boolean
        Get
            Return _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.ZoomArea
        End Get
        Set(ByVal value As Boolean)
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.ZoomArea = value
        End Set
    End Property

    Public Property None() As Boolean
        Get
            Return _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.None
        End Get
        Set(ByVal value As Boolean)
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.None = value
        End Set
    End Property

#End Region

#End Region

#Region " IntelliChart "

    ''' <summary>
    ''' Returns the IntelliChart value, rewrapping any exception as System.Exception with the same
    ''' message and the original as inner exception.
    ''' </summary>
    Public Function IsIntelliChartVisible() As Boolean
        Try
            Return IntelliChart
        Catch Ex As Exception
            Throw New System.Exception(Ex.Message, Ex)
        End Try
    End Function

#End Region

End Class
