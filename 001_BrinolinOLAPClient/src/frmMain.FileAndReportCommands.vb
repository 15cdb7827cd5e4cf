' Implements the main window's commands for the open project and its selected report. Boolean
' queries decide which report commands apply, and other members open dialogs for percentages, MDX
' and chart options, toggle the IntelliMath, IntelliChart and Excel-mode panels, print, retrieve
' data, and open, close or exit projects. The report commands reach the active report through
' _frmProject.reportContainer.SelectedReport, and the queries check the selected report's kind
' before reading its OlapDataContainer. Exceptions go to ClientHelper.HandleException instead of
' propagating, so a Boolean function that throws returns the VB default False. Opening a project
' and exiting both run CloseProjectImpl first and go ahead only when it does not return Cancel.
Option Strict Off
Option Explicit On 

Imports Brinolin.GUI.OLAPControls
Imports Brinolin.Data
Imports C1.Win.C1FlexGrid
Imports C1.Common.Data
Imports System.ComponentModel
Imports System.IO
Imports Brinolin.Admin.Registration
Imports Brinolin.OLAP.Office
Imports office = Microsoft.Office.Core
Imports OCom = Microsoft.Vbe.Interop.VBProjects
Imports Microsoft.Win32
Imports Microsoft.Vbe.Interop
Imports System.Threading
Imports Brinolin.OLAP.Controls
Imports Brinolin.GUI.Printing
Imports Brinolin.OLAP.Data
Imports Brinolin.Admin.Registration.Helper
Imports Brinolin.GUI.Controls
Imports Brinolin.Updater
Imports System.Web.Mail
Imports Brinolin.OLAP.Constants

Partial Public Class frmMain
  Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

  ''' <summary>
  ''' True only when the selected report is an OLAP data consumer, its container holds content, and
  ''' that content has DataFetched set; each failed check returns False. IsReportEliminator and
  ''' IsReportNavigator use it as their first gate.
  ''' </summary>
  Public Function IsDataRetrievedInOLAPDataConsumer() As Boolean
    Try
      If IsSelectedReportOlapDataConsumer() Then
        Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
        ' Content is tested for Nothing before DataFetched is read, so a container without content
        ' counts as having no data instead of throwing.
        If Not selectedReport.OlapDataContainer.Content Is Nothing Then
          If selectedReport.OlapDataContainer.Content.DataFetched Then
            Return True
          End If
          Return False
        End If
        Return False
      End If
      Return False
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Function

  ''' <summary>
  ''' Requires fetched data, then accepts only spreadsheet and chart content; perspective charts,
  ''' gauges and every other content kind give False.
  ''' </summary>
  Public Function IsReportEliminator() As Boolean
    Try
      If IsDataRetrievedInOLAPDataConsumer() Then
        Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
        Select Case selectedReport.OlapDataContainer.OLAPContent
          Case OLAPConstants.OLAPContent.Spreadsheet, OLAPConstants.OLAPContent.Chart, OLAPConstants.OLAPContent.Spreadsheet
            Return True
          Case OLAPConstants.OLAPContent.PerspectiveChart, OLAPConstants.OLAPContent.Gauge
            Return False
          Case Else
            Return False
        End Select
      End If
      Return False
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Function

  ''' <summary>
  ''' Uses the same content-kind rule as IsReportEliminator, but it is gated only by
  ''' IsReportSelected, so it can return True before any data has been fetched.
  ''' </summary>
  Public Function CanRestoreEliminatedMembers() As Boolean
    Try
      If IsReportSelected() Then
        Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
        Select Case selectedReport.OlapDataContainer.OLAPContent
          Case OLAPConstants.OLAPContent.Spreadsheet, OLAPConstants.OLAPContent.Chart, OLAPConstants.OLAPContent.Spreadsheet
            Return True
          Case OLAPConstants.OLAPContent.PerspectiveChart, OLAPConstants.OLAPContent.Gauge
            Return False
          Case Else
            Return False
        End Select
      End If
      Return False
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Function

  ''' <summary>
  ''' Reduces to IsSelectedReportOlapDataConsumer; unlike the neighbouring queries, it does not
  ''' check whether data was fetched.
  ''' </summary>
  Public Function IsReportCalculable() As Boolean
    Try
      If IsSelectedReportOlapDataConsumer() Then
        Return True
      End If
      Return False
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Function

  ''' <summary>
  ''' Fetched data plus content of kind Spreadsheet or Chart; any other kind gives False.
  ''' </summary>
  Public Function IsReportNavigator() As Boolean
    Try
      If IsDataRetrievedInOLAPDataConsumer() Then
        Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
        Select Case selectedReport.OlapDataContainer.OLAPContent
          Case OLAPConstants.OLAPContent.Spreadsheet, OLAPConstants.OLAPContent.Chart
            Return True
          Case Else
            Return False
        End Select
      End If
      Return False
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Function

  ''' <summary>
  ''' Same steps as IsDataRetrievedInOLAPDataConsumer, except that the gate is
  ''' IsSelectedReportOlapDataConsumerExcludingPerspectiveChart.
  ''' </summary>
  Public Function IsDataRetrievedInOLAPDataConsumerExcludingPerspectiveChart() As Boolean
    Try
      If IsSelectedReportOlapDataConsumerExcludingPerspectiveChart() Then
        Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
        If Not selectedReport.OlapDataContainer.Content Is Nothing Then
          If selectedReport.OlapDataContainer.Content.DataFetched Then
            Return True
          End If
          Return False
        End If
        Return False
      End If
      Return False
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Function

  ''' <summary>
  ''' All three conditions must hold: content exists, its kind is Spreadsheet and DataFetched is
  ''' set. For example, a chart with fetched data returns False here.
  ''' </summary>
  Public Function IsDataRetrievedInSpreadsheet() As Boolean
    Try
      If IsSelectedReportOlapDataConsumer() Then
        Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
        If Not selectedReport.OlapDataContainer.Content Is Nothing Then
          If selectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.Spreadsheet Then
            If selectedReport.OlapDataContainer.Content.DataFetched Then
              Return True
            End If
            Return False
          End If
          Return False
        End If
        Return False
      End If
      Return False
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Function

  ''' <summary>
  ''' Mirror of IsDataRetrievedInSpreadsheet with the kind test changed to Chart.
  ''' </summary>
  Public Function IsDataRetrievedInChart() As Boolean
    Try
      If IsSelectedReportOlapDataConsumer() Then
        Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
        If Not selectedReport.OlapDataContainer.Content Is Nothing Then
          If selectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.Chart Then
            If selectedReport.OlapDataContainer.Content.DataFetched Then
              Return True
            End If
            Return False
          End If
          Return False
        End If
        Return False
      End If
      Return False
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Function

  ''' <summary>
  ''' Opens the percentage dialog on the selected report's OLAPData. A hand-typed query (UserMDX)
  ''' must first be converted by ApplicationHelper.ConvertManualQuery; if the conversion does not
  ''' succeed, the method returns without showing the dialog.
  ''' </summary>
  Public Sub Percent()
    Try
      Dim data As OLAPData = CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata, OLAPData)
      Dim frm As frmPercentage
      Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
      data = CType(selectedReport.OlapDataContainer.Content.olapdata, OLAPData)
      If data.UserMDX Then
        If ApplicationHelper.ConvertManualQuery(data) Then
          ' After a successful conversion the flag is cleared and the data is fetched again, so
          ' the dialog works on results of the converted query rather than the typed one.
          data.UserMDX = False
          selectedReport.OlapDataContainer.Content.GetOLAPData()
        Else
          Exit Sub
        End If
      End If
      frm = New frmPercentage(data)
      frm.ShowDialog()
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Get is True only when the selected report is a spreadsheet and the IntelliMath form exists and
  ''' is visible. Set True creates a fresh form, and Set False closes it and clears the reference.
  ''' </summary>
  Public Property IntelliMath() As Boolean
    Get
      If IsSelectedReportSpreadsheet() Then
        If _frmProject._frmIntelliMath Is Nothing Then
          Return False
        End If
        If _frmProject._frmIntelliMath.Visible Then
          Return True
        End If
        Return False
      End If
      Return False
    End Get
    Set(ByVal Value As Boolean)
      If Value Then
        If IsSelectedReportSpreadsheet() Then
          ' Each Set True on a spreadsheet replaces the stored reference with a new instance.
          _frmProject._frmIntelliMath = New frmIntelliMath
          _frmProject._frmIntelliMath.Show()
          ' As an owned form of the project window, it stays above that window and is minimized
          ' along with it.
          _frmProject.AddOwnedForm(_frmProject._frmIntelliMath)
          ' Calling the grid's selection handler with the current selection as both the old and
          ' the new range simulates a selection change, so panels that follow the selection
          ' refresh at once.
          _frmProject._olapGrid_AfterSelChange(_frmProject._olapGrid, New RangeEventArgs(_frmProject._olapGrid.Selection, _frmProject._olapGrid.Selection))
          _frmProject.SetIntelliMathData(_frmProject._olapGrid.Selection)
          _frmProject.SetIntelliMathData(_frmProject._olapGrid.Selection)
        End If
      ElseIf Not _frmProject._frmIntelliMath Is Nothing Then
        ' Reached only when Value is False and a form exists; Set True on a non-spreadsheet report
        ' does nothing at all.
        _frmProject._frmIntelliMath.Close()
        _frmProject._frmIntelliMath = Nothing
      End If
    End Set
  End Property

  ''' <summary>
  ''' Get reads the Excel form's visibility, but Set only calls ExcelModeImpl, which does not change
  ''' that visibility.
  ''' </summary>
  Public Property ExcelMode() As Boolean
    Get
      Return _frmExcel.Visible
    End Get
    Set(ByVal Value As Boolean)
      ExcelModeImpl(Value)
    End Set
  End Property

  ''' <summary>
  ''' When the mode is switched on and the dimension manager has not been released, it is released
  ''' and re-hosted filling TabPage2 of the Excel form. Switching off does nothing here.
  ''' </summary>
  Private Sub ExcelModeImpl(ByVal value As Boolean)
    Try
      If value AndAlso Not _frmProject.usrfrmDimensionManager.GetReleased() Then
        _frmProject.usrfrmDimensionManager.Release()
        ' A Form must stop being top-level before it can be added to another control's Controls
        ' collection; WinForms throws otherwise.
        _frmProject.usrfrmDimensionManager.TopLevel = False
        _frmExcel.TabPage2.Controls.Add(_frmProject.usrfrmDimensionManager)
        _frmProject.usrfrmDimensionManager.Dock = DockStyle.Fill
      End If
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Opens only while IntelliChart reports visible, and hides the background-image label, text box
  ''' and browse button before showing the dialog modally.
  ''' </summary>
  Public Sub IntelliChartOptions()
    Try
      If IntelliChart Then
        Dim frm As New frmChartOptions(_frmProject._intelliChart, 0)
        frm.lblChartImage.Visible = False
        frm.txtBackgroundImage.Visible = False
        frm.cmdImageBrowse.Visible = False
        frm.ShowDialog()
      End If
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Get, with a project open, is True when the docked panel is visible, or when the chart control
  ''' is released and itself visible. Set shows the docked panel only for an unreleased control with
  ''' Value True; a released control is shown through its own Visible.
  ''' </summary>
  Public Property IntelliChart() As Boolean
    Get
      If IsProjectOpen() Then
        If _frmProject.pnlIntelliChart.Visible Then
          Return True
        End If
        Return _frmProject.usrfrmIntelliChart.GetReleased() AndAlso _frmProject.usrfrmIntelliChart.Visible
      End If
      Return False
    End Get
    Set(ByVal Value As Boolean)
      If Not _frmProject.usrfrmIntelliChart.GetReleased() And Value Then
        _frmProject.pnlIntelliChart.Visible = True
      Else
        _frmProject.pnlIntelliChart.Visible = False
      End If
      _frmProject.usrfrmIntelliChart.Visible = Value
      ' Because And binds tighter than AndAlso, this reads (Value And data retrieved) AndAlso grid
      ' exists. The refresh replays the current grid selection so the chart shows it straight
      ' away.
      If Value And IsDataRetrievedInOLAPDataConsumer() AndAlso Not _frmProject._olapGrid Is Nothing Then
        _frmProject._olapGrid_AfterSelChange(_frmProject._olapGrid, New RangeEventArgs(_frmProject._olapGrid.Selection, _frmProject._olapGrid.Selection))
      End If
      ' The splitter is enabled only while the docked panel is visible, and the flag records that
      ' same visibility.
      _frmProject._bIntelliChartVisible = _frmProject.pnlIntelliChart.Visible
      _frmProject.Splitter4.Enabled = _frmProject.pnlIntelliChart.Visible
    End Set
  End Property

  ''' <summary>
  ''' Shows the MDX editor modally on the selected report's OLAPData. Its CustomQueryEvent
  ''' re-fetches the report data, and the editor is disposed once the dialog closes.
  ''' </summary>
  Public Sub MDXEditor()
    Try
      If IsSelectedReportOlapDataConsumer() Then
        Dim mdx As New frmMDX(CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData, OLAPData))
        AddHandler mdx.CustomQueryEvent, AddressOf mdx_CustomQuerySet
        mdx.ShowDialog()
        mdx.Dispose()
      End If
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Re-runs the selected report's query so its view reflects the query set in the editor.
  ''' </summary>
  Public Sub mdx_CustomQuerySet(ByVal sender As Object, ByVal e As System.EventArgs)
    Try
      _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.GetOLAPData()
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  Public Sub PageSetup()
    Try
      ' PageSetup, PrintPreview and Print pass the same project-level printing document to the
      ' selected report, so all three work on one document object.
      _frmProject.reportContainer.SelectedReport.PrintSettings(_frmProject._olapPrintingDocument)
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  Public Sub PrintPreview()
    Try
      _frmProject.reportContainer.SelectedReport.PrintPreview(_frmProject._olapPrintingDocument)
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  Public Sub Print()
    Try
      _frmProject.reportContainer.SelectedReport.Print(_frmProject._olapPrintingDocument)
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

#If CLAUDIASERVER Then
  ''' <summary>
  ''' Server edition only. There is no report server to publish to yet, so the user is told so.
  ''' </summary>
  Public Sub PublishReport()
    MessageBox.Show("Publishing reports is not available.", Constant.FORMTEXT, MessageBoxButtons.OK, MessageBoxIcon.Information)
  End Sub
#End If

  Public Sub TransposeChart()
    Try
      ' The cast is made without a kind check, so content that is not a PerspectiveChart raises
      ' InvalidCastException, which HandleException handles.
      CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, PerspectiveChart).TransposeChart()
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Fetches data for the selected consumer. Timing and the busy picture apply only while the
  ''' status bar is visible.
  ''' </summary>
  Public Sub RetrieveData()
    Dim seconds As Double
    Dim startTime As DateTime
    Try
      If IsSelectedReportOlapDataConsumer() Then
        If stBar.Visible Then
          startTime = DateTime.Now
          picRetrievingData.Visible = True
        End If
        ' DoEvents lets the busy picture paint before the fetch blocks the UI thread.
        Application.DoEvents()
        Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
        selectedReport.OlapDataContainer.Content.Visible = True
        selectedReport.OlapDataContainer.Content.selecteditem.GetOLAPData()
        If stBar.Visible Then
          Dim endTime As DateTime = DateTime.Now
          Dim span As TimeSpan = endTime.Subtract(startTime)
          Dim part As Integer = span.Minutes
          ' Elapsed time is minutes*60 + seconds + milliseconds/1000. For example, 1 min 5 s 250
          ' ms gives 60 + 5 + 0.25 = 65.25, shown as "Data retrieved in 65.25 seconds."
          seconds = part * 60
          part = span.Seconds
          seconds += part
          seconds += span.Milliseconds / 1000
          lblTime.Text = "Data retrieved in "
          lblTime.Text &= Math.Round(seconds, 2).ToString() & " seconds."
          lblTime.Visible = True
          tmrPerf.Enabled = True
        End If
      End If
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    Finally
      ' The busy picture is hidden in Finally, so a failed fetch cannot leave it on screen.
      picRetrievingData.Visible = False
    End Try
  End Sub

  ''' <summary>
  ''' Asks for a .cla file first, then closes any open project. The new file is opened only if
  ''' neither the file dialog nor the close was cancelled; the initial Yes lets the open go ahead
  ''' when no project was open.
  ''' </summary>
  Public Sub OpenProject()
    Dim dlg As OpenFileDialog
    Dim result As DialogResult = DialogResult.Yes
    Try
      Me.Cursor = Cursors.WaitCursor
      dlg = New OpenFileDialog
      dlg.Filter = "Claudia files (*.cla)|*.cla"
      result = dlg.ShowDialog()
      If result <> DialogResult.Cancel Then
        If IsProjectOpen() Then
          result = CloseProjectImpl()
        End If
        If result <> DialogResult.Cancel Then
          Dim fileName As String = dlg.FileName
          OpenProjectImpl(fileName)
        End If
      End If
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    Finally
      Me.Cursor = Cursors.Default
    End Try
  End Sub

  ''' <summary>
  ''' Creates a project form if none exists and suspends its layout while Project.Open loads the
  ''' file. Errors are reported in a message box rather than through HandleException.
  ''' </summary>
  Private Sub OpenProjectImpl(ByVal fileName As String)
    Try
      If Not IsProjectOpen() Then
        NewProject()
      End If
      _frmProject.SuspendLayout()
      Project.Open(fileName)
    Catch ex As Exception
      Dim message As String
      ' A base exception that is a null-reference message is reported as an invalid project file;
      ' any other error shows its own base message.
      If ex.GetBaseException().Message = "Object reference not set to an instance of an object." Then
        message = "The file is not a valid project file." & vbCrLf & vbCrLf & "If you cannot find the reason for the error, contact Brinolin for assistance at http://www.brinolin.example"
      Else
        message = ex.GetBaseException().Message
      End If
      MessageBox.Show("The project could not be opened." & vbCrLf & vbCrLf & "Detailed message: " & message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
    Finally
      ' Layout is resumed only when a project form exists, which pairs it with the SuspendLayout
      ' in the Try block.
      If IsProjectOpen() Then
        _frmProject.ResumeLayout(True)
      End If
    End Try
  End Sub

  Public Sub [Exit]()
    Try
      ' Exits the application only when closing the project was not cancelled, so a Cancel answer
      ' to the save prompt keeps the application running.
      Dim result As DialogResult = CloseProjectImpl()
      If result <> DialogResult.Cancel Then
        Application.Exit()
      End If
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Returns Yes when no project was open or it was closed, Cancel when the user cancelled, and the
  ''' save result when saving did not succeed. After a handled exception it returns
  ''' DialogResult.Cancel, so callers keep the project open.
  ''' </summary>
  Private Function CloseProjectImpl() As DialogResult
    Try
      Me.Cursor = Cursors.WaitCursor
      Dim result As DialogResult = DialogResult.Yes
      If IsProjectOpen() Then
        ' A project with no reports is closed without asking, even if it is dirty.
        If _frmProject.reportContainer.GetReports().Count <> 0 Then
          If _frmProject.IsDirty Then
            result = MessageBox.Show("Do you want to save the current project?", "Claudia 2005", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Select Case result
              Case DialogResult.Yes
                ' The project form is closed only when saving returns Yes; otherwise the project
                ' stays open and the save result is returned.
                result = _frmProject.SaveProjectImpl()
                If result = DialogResult.Yes Then
                  ' The handler is detached before Close so that _frmProject_Closing is not raised
                  ' for this programmatic close.
                  RemoveHandler _frmProject.Closing, AddressOf _frmProject_Closing
                  _frmProject.Close()
                  _frmProject = Nothing
                End If
              ' No discards the changes; Cancel falls through the Select, leaves the project open
              ' and is returned as is.
              Case DialogResult.No
                RemoveHandler _frmProject.Closing, AddressOf _frmProject_Closing
                _frmProject.Close()
                _frmProject = Nothing
            End Select
          Else
            result = DialogResult.Yes
            RemoveHandler _frmProject.Closing, AddressOf _frmProject_Closing
            _frmProject.Close()
            _frmProject = Nothing
          End If
        Else
          result = DialogResult.Yes
          RemoveHandler _frmProject.Closing, AddressOf _frmProject_Closing
          _frmProject.Close()
          _frmProject = Nothing
        End If
      End If
      Return result
    Catch ex As Exception
      ClientHelper.HandleException(ex)
      Return DialogResult.Cancel
    Finally
      Me.Cursor = Cursors.Default
    End Try
  End Function

  Public Sub CloseProject()
    Try
      ' The DialogResult is discarded, so a cancelled close simply leaves the project open.
      CloseProjectImpl()
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    Finally
      Me.Cursor = Cursors.Default
    End Try
  End Sub

  Public Sub ShowInPrimaryYAxis()
    Try
      ' Acts only when the selected report is a chart, then passes the call on to the OLAPChart
      ' content.
      If IsSelectedReportChart() Then
        CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, OLAPChart).ShowInPrimaryYAxis()
      End If
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  Public Sub ShowInSecondaryYAxis()
    Try
      ' Same guard as ShowInPrimaryYAxis, passing the call on to the chart's secondary-axis
      ' method.
      If IsSelectedReportChart() Then
        CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, OLAPChart).ShowInSecondaryYAxis()
      End If
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

End Class
