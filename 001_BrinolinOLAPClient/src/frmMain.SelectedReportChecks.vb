' Gathers the checks and commands that act on the report currently selected in the open project
' window held in _frmProject. Most predicates call IsProjectOpen and then IsReportSelected before
' reading the selected report's OLAPContent, so menu and toolbar logic can call them safely when
' no project is open. Toolbar buttons are built from the leaf items of the menu tree. Their
' mouse-down handler either opens the undo/redo step list or marks the project dirty, and then
' refreshes the toolbar. The calculation and linked-report commands first turn a hand-written MDX
' query into a designed one, and they stop if that conversion fails.
Imports Brinolin.General.Attributes
Imports Brinolin.GUI.Controls.ClientHelper
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Constants.OLAPConstants
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Client.ApplicationHelper
Imports Brinolin.OLAP.Controls
Imports Brinolin.OLAP.Helper
Imports Brinolin.XML.Helper
Imports System.String
Imports System.IO
Imports System.Math
Imports System.Web
Partial Public Class frmMain
  Inherits System.Windows.Forms.Form

#Region " Vars "
#End Region


#Region " Events "
#End Region ' Events

#Region " Methods "
  ''' <summary>
  ''' Set only while the step list is shown modally by ShowUndoRedoList, and cleared again once the
  ''' dialog closes, so ResetUndoRedo has nothing to refresh at other times.
  ''' </summary>
  Private undoRedoForm As frmUndoRedo
  ''' <summary>
  ''' Recurses through submenus. Only leaf items that have an image become toolbar buttons, and each
  ''' button takes the menu item's MethodInfo and Instance. Every entry is cast to OLAPMenuitem, so
  ''' any other item type raises an exception. HandleException catches it, and the rest of the
  ''' collection is then skipped.
  ''' </summary>
  Private Sub CreateToolbar(ByVal mnuItemCollection As Menu.MenuItemCollection)
    Try
      For Each olapItem As OLAPMenuitem In mnuItemCollection
        ' Count is used as a Boolean here, so any nonzero count counts as having children.
        If olapItem.MenuItems.Count Then
          CreateToolbar(olapItem.MenuItems)
        Else
          If Not olapItem.Image Is Nothing Then
            Dim item As New CustomToolBarItem(_tbMain, olapItem.Text, olapItem.Image)
            item.MethodInfo = olapItem.MethodInfo
            item.Instance = olapItem.Instance
            _tbMain.ToolBarItems.Add(_tbMain, item)
            ' MouseDown is used rather than Click so that ToolBarItemClicked can see which mouse
            ' button was pressed, including the right button.
            AddHandler item.MouseDown, AddressOf Me.ToolBarItemClicked
          End If
        End If
      Next
    Catch ex As Exception
      HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Rolls the selected report to the step picked in the list and passes the resulting OLAPData to
  ''' HandleUndoRedo. UpdateLinkedReports is saved and switched off for the duration, so jumping
  ''' between steps does not push changes to linked reports.
  ''' </summary>
  Private Sub frmUndoRedo_CurrentStepChanged(ByVal sender As Object, ByVal e As StepChangedEventArgs)
    Dim updateLinkedReports As Boolean
    Try
      If IsReportSelected() Then
        updateLinkedReports = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.UpdateLinkedReports
        _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.UpdateLinkedReports = False
        Dim olap As OLAPData = _frmProject.reportContainer.SelectedReport.UndoRedoToStep(e.CurrentStep)
        Me.HandleUndoRedo(olap)
      End If
    Catch ex As Exception
      HandleException(ex)
    Finally
      ' Restoring the flag in Finally means it is put back even when UndoRedoToStep or
      ' HandleUndoRedo throws.
      _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.UpdateLinkedReports = updateLinkedReports
    End Try
  End Sub

  ''' <summary>
  ''' Lets other code bring the open step list in line with the selected report's current
  ''' UndoRedoSteps and CurrentStep. It acts only when a report is selected and the list is both
  ''' created and visible.
  ''' </summary>
  Public Sub ResetUndoRedo()
    Try
      If IsReportSelected() Then
        If Not undoRedoForm Is Nothing Then
          If undoRedoForm.Visible = True Then
            Dim olapReport As Report = _frmProject.reportContainer.SelectedReport
            undoRedoForm.Reset(olapReport.UndoRedoSteps, olapReport.CurrentStep)
          End If
        End If
      End If
    Catch ex As Exception
      HandleException(ex)
    End Try
  End Sub
  
  ''' <summary>
  ''' Shows the step list as a modal dialog owned by the project window, with its top-left corner at
  ''' the current screen cursor position. ShowDialog blocks here, and step changes arrive through
  ''' frmUndoRedo_CurrentStepChanged in the meantime. After the dialog closes it is disposed and the
  ''' field is cleared.
  ''' </summary>
  Private Sub ShowUndoRedoList(ByVal x As Integer, ByVal y As Integer)
    Dim selectedReport As Report
    Try
      If IsReportSelected() Then
        selectedReport = _frmProject.reportContainer.SelectedReport
        undoRedoForm = New frmUndoRedo(selectedReport.UndoRedoSteps, selectedReport.CurrentStep)
        undoRedoForm.Owner = _frmProject
        AddHandler undoRedoForm.CurrentStepChanged, AddressOf Me.frmUndoRedo_CurrentStepChanged
        undoRedoForm.Left = MousePosition.X
        undoRedoForm.Top = MousePosition.Y
        undoRedoForm.ShowDialog()
        undoRedoForm.Dispose()
        undoRedoForm = Nothing
      End If
    Catch ex As Exception
      HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Dispatches on the button text, which is late-bound through Object. "Exit" and "Close Project"
  ''' do nothing here. A right-click on "Undo" or "Redo" opens the step list, and a left-click on
  ''' them changes nothing here. Every other button marks the project dirty. RefreshToolbar runs for
  ''' all of these whenever a project is open.
  ''' </summary>
  Private Sub ToolBarItemClicked(ByVal sender As Object, ByVal e As MouseEventArgs)
    Try
      If Not _frmProject Is Nothing Then

        Select Case sender.text
          Case "Exit", "Close Project"
          Case "Undo", "Redo"
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
              ShowUndoRedoList(e.X, e.Y)
            End If
          Case Else
            _frmProject.IsDirty = True
        End Select
        RefreshToolbar()
      End If
    Catch ex As Exception
      HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Checks each of the five tool windows and changes only those whose GetReleased is True, setting
  ''' their Owner to Nothing and then back to the project window. It reads _frmProject without a
  ''' null check, so a missing project ends in HandleException.
  ''' </summary>
  Public Sub FixReleasedForms()
    Try
      'this entire procedure is necessary to fix the owner / modality problem of forms after they
      'have been released from the cache.

      If _frmProject.usrfrmDatabaseExplorer.GetReleased Then
        _frmProject.usrfrmDatabaseExplorer.Owner = Nothing
        _frmProject.usrfrmDatabaseExplorer.Owner = _frmProject
      End If

      If _frmProject.usrfrmDimensionManager.GetReleased Then
        _frmProject.usrfrmDimensionManager.Owner = Nothing
        _frmProject.usrfrmDimensionManager.Owner = _frmProject
      End If

      If _frmProject.usrfrmIntelliChart.GetReleased Then
        _frmProject.usrfrmIntelliChart.Owner = Nothing
        _frmProject.usrfrmIntelliChart.Owner = _frmProject
      End If

      If _frmProject.usrfrmLayoutManager.GetReleased Then
        _frmProject.usrfrmLayoutManager.Owner = Nothing
        _frmProject.usrfrmLayoutManager.Owner = _frmProject
      End If

      If _frmProject.usrfrmSearchPanel.GetReleased Then
        _frmProject.usrfrmSearchPanel.Owner = Nothing
        _frmProject.usrfrmSearchPanel.Owner = _frmProject
      End If

    Catch ex As Exception
      HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' The toolbar items are refreshed and the menu Select events are raised before anything else.
  ''' The project-dependent steps run only when _frmProject exists: disabling Splitter3, restoring
  ''' tool-window owners and starting the education movie.
  ''' </summary>
  Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      _tbMain.RefreshItems()
      Call RefreshToolbar()
      SelectMenuitems()
      If Not _frmProject Is Nothing Then
        _frmProject.Splitter3.Enabled = False
        Call FixReleasedForms()
        StartEducationMovie()
      End If
    Catch ex As Exception
      HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Drops the last backslash-separated segment and keeps a trailing backslash. For example,
  ''' "C:\App\bin" splits into C:, App, bin, and the first two are rejoined as "C:\App\". "C:\App\"
  ''' yields "C:\App\" unchanged, because the empty last segment is the one dropped. A string with
  ''' no backslash yields an empty string.
  ''' </summary>
  Private Function GetPath(ByVal fullPath As String) As String
    Dim vals As String()
    Dim i As Integer

    Try
      vals = fullPath.Split("\"c)

      fullPath = String.Empty
      For i = 0 To vals.GetLength(0) - 2
        fullPath += vals(i) & "\"
      Next

      Return fullPath
    Catch ex As Exception
      ' Rethrows with the same message and keeps the original exception as InnerException, so the
      ' caller decides how to report it.
      Throw New Exception(ex.Message, ex)
    End Try
  End Function
  ''' <summary>
  ''' Calls PerformSelect on every top-level menu item, from last to first, which raises each item's
  ''' Select event. Every top-level item must be an OLAPMenuitem, or the cast throws.
  ''' </summary>
  Private Sub SelectMenuitems()
    Try
      Dim item As OLAPMenuitem
      For i As Integer = mnuMain.MenuItems.Count - 1 To 0 Step -1
        item = CType(mnuMain.MenuItems(i), OLAPMenuitem)
        item.PerformSelect()
      Next
    Catch ex As Exception
      HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Creates the storage directory first. After that, each of the four file types is created only
  ''' when it is missing, so existing files are left as they are. CreateCache runs on every call.
  ''' Failures are rethrown rather than handled here.
  ''' </summary>
  Friend Sub InitializeIsolatedStorage()
    Try
      If Not IsolatedStorageHelper.DirectoryExists() Then IsolatedStorageHelper.CreateDirectory()

      If Not IsolatedStorageHelper.FileExists(IsolatedStorageHelper.FileType.UDF) Then IsolatedStorageHelper.CreateFile(IsolatedStorageHelper.FileType.UDF)
      If Not IsolatedStorageHelper.FileExists(IsolatedStorageHelper.FileType.appSettings) Then IsolatedStorageHelper.CreateFile(IsolatedStorageHelper.FileType.appSettings)
      If Not IsolatedStorageHelper.FileExists(IsolatedStorageHelper.FileType.MDXFunctions) Then IsolatedStorageHelper.CreateFile(IsolatedStorageHelper.FileType.MDXFunctions)
      If Not IsolatedStorageHelper.FileExists(IsolatedStorageHelper.FileType.MemberNames) Then IsolatedStorageHelper.CreateFile(IsolatedStorageHelper.FileType.MemberNames)
      IsolatedStorageHelper.CreateCache()
    Catch ex As Exception
      Throw New Exception(ex.Message, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Has no selection check, so with no project or no selected report the null reference goes to
  ''' HandleException.
  ''' </summary>
  Public Sub SetHeading()
    Try
      _frmProject.reportContainer.SelectedReport.SetTitle()
    Catch ex As Exception
      HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Returns a Boolean value based on whether a report that is currently in view is of content ReportDesigner or not. Will
  ''' return false if a project is not open.
  ''' </summary>
  ''' <returns>a Boolean value indicating whether the current report in view is of content ReportDesigner</returns>
  Public Function IsSelectedReportReportDesigner() As Boolean
    Try
      If IsProjectOpen() Then
        If IsReportSelected() Then
          If _frmProject.reportContainer.SelectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.ReportDesigner Then
            Return True
          Else
            Return False
          End If
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      ' Wraps failures in ApplicationException instead of handling them, so menu-state callers see
      ' the error.
      Throw New ApplicationException(ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' Returns a Boolean value based on whether a report that is currently in view is of content ReportDesigner or not. Will
  ''' return false if a project is not open.
  ''' </summary>
  ''' <returns>a Boolean value indicating whether the current report in view is not of content ReportDesigner</returns>
  Public Function IsSelectedReportNotReportDesigner() As Boolean
    ' Despite the shared wording of the summary, this returns True only when a report is selected
    ' and its content is something other than ReportDesigner. With no project or no selection it
    ' returns False, just like IsSelectedReportReportDesigner, so the two functions are not simple
    ' negations of each other.
    Try
      If IsProjectOpen() Then
        If IsReportSelected() Then
          If _frmProject.reportContainer.SelectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.ReportDesigner Then
            Return False
          Else
            Return True
          End If
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      Throw New ApplicationException(ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' Returns a boolen value based on whether a report that is currently in view is a chart. Will return
  ''' false if a project is not open.
  ''' </summary>
  ''' <returns>a Boolean value indicating whether the current report in view is a chart.</returns>
  Public Function IsSelectedReportChart() As Boolean
    ' True only for Chart content. PerspectiveChart is a separate content value and gives False
    ' here.
    Try
      If IsProjectOpen() Then
        If IsReportSelected() Then
          If _frmProject.reportContainer.SelectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.Chart Then
            Return True
          Else
            Return False
          End If
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      Throw New ApplicationException(ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' Returns a boolen value based on whether a report that is currently in view is of a Type that consumes OLAP
  ''' data. Will return false if a project is not open.
  ''' </summary>
  ''' <returns>a Boolean value indicating whether the current report in view consumes OLAP data.</returns>
  Public Function IsSelectedReportOlapDataConsumer() As Object
    ' Declared as Object, so callers receive a boxed Boolean. Five content kinds count as OLAP
    ' consumers: PerspectiveChart, Chart, Spreadsheet, Textbox and Gauge.
    Try
      If IsProjectOpen() Then
        If IsReportSelected() Then
          Select Case _frmProject.reportContainer.SelectedReport.OlapDataContainer.OLAPContent
            Case OLAPConstants.OLAPContent.PerspectiveChart, _
                 OLAPConstants.OLAPContent.Chart, _
                 OLAPConstants.OLAPContent.Spreadsheet, _
                 OLAPConstants.OLAPContent.Textbox, _
                 OLAPConstants.OLAPContent.Gauge
              Return True
            Case Else
              Return False
          End Select
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      Throw New ApplicationException(ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' True only when three conditions hold: the report is writeback-capable, CanCommit allows it,
  ''' and the content is Spreadsheet. A Chart passes the first test but fails the last. If an
  ''' exception is handled here, control falls off the end and the Boolean default, False, is
  ''' returned.
  ''' </summary>
  Public Function CanRevertToOriginalValue() As Boolean
    Try
      If IsSelectedReportWriteback() Then
        If CanCommit() Then
          If _frmProject.reportContainer.SelectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.Spreadsheet Then
            Return True
          Else
            Return False
          End If
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      HandleException(ex)
    End Try
  End Function

  ''' <summary>
  ''' Treats only Spreadsheet and Chart content as writeback-capable. It returns False when no
  ''' project is open or no report is selected.
  ''' </summary>
  Public Function IsSelectedReportWriteback() As Boolean
    Try
      If IsProjectOpen() Then
        If IsReportSelected() Then
          Select Case _frmProject.reportContainer.SelectedReport.OlapDataContainer.OLAPContent
            Case OLAPConstants.OLAPContent.Spreadsheet, OLAPConstants.OLAPContent.Chart
              Return True
            Case Else
              Return False
          End Select
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      Throw New ApplicationException(ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' Returns a boolen value based on whether a report that is currently in view is of a Type that consumes OLAP
  ''' data excluding the Chart which can be a peripective chart. Will return false if a project is not open.
  ''' </summary>
  ''' <returns>a Boolean value indicating whether the current report in view consumes OLAP data and is not a chart.</returns>
  Public Function IsSelectedReportOlapDataConsumerExcludingPerspectiveChart() As Boolean
    ' Accepts the same two kinds as IsSelectedReportWriteback, Spreadsheet and Chart. Compared
    ' with IsSelectedReportOlapDataConsumer, it leaves out PerspectiveChart, Textbox and Gauge.
    Try
      If IsProjectOpen() Then
        If IsReportSelected() Then
          Select Case _frmProject.reportContainer.SelectedReport.OlapDataContainer.OLAPContent
            Case OLAPConstants.OLAPContent.Spreadsheet, OLAPConstants.OLAPContent.Chart
              Return True
            Case Else
              Return False
          End Select
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      Throw New ApplicationException(ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' Maps each OLAPNode returned by the browser to its Hierarchy, keeping their order. When the
  ''' browser returns Nothing, the result is an empty list rather than Nothing.
  ''' </summary>
  Private Function GetHierarchies(ByVal server As String, ByVal database As String, ByVal cube As String) As ArrayList
    Try
      Dim arrResult As New ArrayList
      Dim oNode As OLAPNode
      Dim arrDimensions As ArrayList = _frmProject.olapBrowser.GetDimensions(server, database, cube)

      If Not arrDimensions Is Nothing Then
        For Each oNode In arrDimensions
          arrResult.Add(oNode.Hierarchy)
        Next
      End If

      Return arrResult

    Catch ex As Exception
      Throw New ApplicationException(ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' Same walk as GetHierarchies, but collects each node's Dimension. It also returns an empty list
  ''' when the browser finds nothing.
  ''' </summary>
  Public Function GetDimensions(ByVal server As String, ByVal database As String, ByVal cube As String) As ArrayList
    Try
      Dim arrResult As New ArrayList
      Dim oNode As OLAPNode
      Dim arrDimensions As ArrayList = _frmProject.olapBrowser.GetDimensions(server, database, cube)

      If Not arrDimensions Is Nothing Then
        For Each oNode In arrDimensions
          arrResult.Add(oNode.Dimension)
        Next
      End If

      Return arrResult

    Catch ex As Exception
      Throw New ApplicationException(ex.Message, ex)
    End Try
  End Function


  ''' <summary>
  ''' A plain wrapper over _bLearningMode with no side effects on set.
  ''' </summary>
  Public Property LearningMode As Boolean
    Get
      Return _bLearningMode
    End Get
    Set(ByVal Value As Boolean)
      _bLearningMode = Value
    End Set
  End Property


  ''' <summary>
  ''' The four arithmetic commands differ only in the Calculation value they pass to DoCalculation.
  ''' Exceptions from DoCalculation are not caught in these commands.
  ''' </summary>
  Public Sub Add()
    DoCalculation(Calculation.Add)
  End Sub

  Public Sub Subtract()
    DoCalculation(Calculation.Subtract)
  End Sub

  Public Sub Divide()
    DoCalculation(Calculation.Divide)
  End Sub

  Public Sub Multiply()
    DoCalculation(Calculation.Multiplication)
  End Sub

  ''' <summary>
  ''' Looks for the help file in a Help folder under the parent of the startup folder. For example,
  ''' a startup path of "C:\App\bin" gives "C:\App\Help\" plus the file name. If the file is
  ''' missing, a message is shown instead of throwing.
  ''' </summary>
  Public Sub Swedish()
    Try
      Dim strFileName As String = GetPath(Application.StartupPath) & "Help\ClaudiaWinHelpSWE.chm"
      If File.Exists(strFileName) Then
        Help.ShowHelp(Me, strFileName)
      Else
        MessageBox.Show("The file '" & strFileName & "' cannot be found." & _
              ControlChars.CrLf & ControlChars.CrLf & _
              "Please, contact Brinolin. For information visit 'http://www.brinolin.example'.", _
              "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If
    Catch ex As Exception
      HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Same lookup as Swedish; only the help file name differs.
  ''' </summary>
  Public Sub English()
    Try
      Dim strFileName As String = GetPath(Application.StartupPath) & "Help\ClaudiaWinHelpEng.chm"
      If File.Exists(strFileName) Then
        Help.ShowHelp(Me, strFileName)
      Else
        MessageBox.Show("The file '" & strFileName & "' cannot be found." & _
              ControlChars.CrLf & ControlChars.CrLf & _
              "Please, contact Brinolin. For information visit 'http://www.brinolin.example'.", _
              "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If
    Catch ex As Exception
      HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' A report driven by hand-written MDX must be converted before a formula can be added. If
  ''' ConvertManualQuery fails, the command stops without a message. After a successful conversion
  ''' the report refetches its data. A two-variable formula template is then opened in frmAddFormula
  ''' in Add mode, as long as dimension groups are available.
  ''' </summary>
  Private Sub DoCalculation(ByVal calc As Calculation)
    Try

      Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
      Dim reportData As OLAPData = selectedReport.OlapDataContainer.Content.olapdata()
      If reportData.UserMDX Then
        If ConvertManualQuery(reportData) Then
          reportData.UserMDX = False
          selectedReport.OlapDataContainer.Content.GetOLAPData()
        Else
          Exit Sub
        End If
      End If
      Dim arrHierarchies As ArrayList

      Dim newFormula As New Formula()

      Select Case calc
        Case Calculation.Add
          newFormula.Formula = "Member1+Member2"
          newFormula.FormulaName = "Add"
        Case Calculation.Divide
          newFormula.Formula = "Member1/Member2"
          newFormula.FormulaName = "Divide"
        Case Calculation.Multiplication
          newFormula.Formula = "Member1*Member2"
          newFormula.FormulaName = "Multiply"
        Case Calculation.Subtract
          newFormula.Formula = "Member1-Member2"
          newFormula.FormulaName = "Subtract"
      End Select

      newFormula.Enabled = True

      ' default variables
      Dim variable As FormulaVariable
      ' The variable names must match the tokens Member1 and Member2 used in the formula strings
      ' above.
      variable = New FormulaVariable(String.Empty, "Member1")
      newFormula.GetVariables.Add(variable)

      variable = New FormulaVariable(String.Empty, "Member2")
      newFormula.GetVariables.Add(variable)

      ' Read again because GetOLAPData may have run above, so the cube named in the message comes
      ' from the report's current data.
      reportData = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata()
      arrHierarchies = _frmProject.GetDimensionGroupsIncludingLayoutManager()
      If arrHierarchies.Count Then
        Dim frmaf As New frmAddFormula(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, arrHierarchies, newFormula, frmAddFormula.FormulaMode.Add)
        frmaf.Owner = _frmProject
        ' Shown modeless, so DoCalculation returns while the formula dialog is still open. The
        ' owner keeps the dialog tied to the project window.
        frmaf.Show()
      Else
        MessageBox.Show("The cube '" & reportData.Cube & "' does not contain any dimensions or it has not been connected to." & _
            ControlChars.CrLf & ControlChars.CrLf & _
            "Please, reconnect to server and try again.", _
            "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If
    Catch ex As Exception
      ' Wrapped and rethrown, so the exception reaches whoever called Add, Subtract, Divide or
      ' Multiply.
      Throw New ApplicationException(ex.Message, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Returns a boolen value based on whether a report that is currently in view is of content Spreadsheet or not. Will return
  ''' false if a project is not open.
  ''' </summary>
  ''' <returns>a Boolean value indicating whether the current report in view is of content Spreadsheet.</returns>
  Public Function IsSelectedReportSpreadsheet() As Boolean
    Try
      If IsProjectOpen() Then
        If IsReportSelected() Then
          If _frmProject.reportContainer.SelectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.Spreadsheet Then
            Return True
          Else
            Return False
          End If
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      Throw New ApplicationException(ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' Returns a Boolean value based on whether a report is currently selected or not. Will return false if a project
  ''' is not open.
  ''' </summary>
  ''' <returns>a Boolean value indicating whether a report is currently selected or not.</returns>
  Public Function IsReportSelected() As Boolean
    ' Base check used by most of the predicates here. It assumes reportContainer exists whenever
    ' _frmProject does, and tests only whether SelectedReport is Nothing.
    Try
      If IsProjectOpen() Then
        If _frmProject.reportContainer.SelectedReport Is Nothing Then
          Return False
        Else
          Return True
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      Throw New ApplicationException(ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' Returns a Boolean value based on whether a project is open or not.
  ''' </summary>
  ''' <returns>a Boolean value indicating whether a project is open or not</returns>
  Public Function IsProjectOpen() As Boolean
    ' Tests only whether the project window reference is set; the project's own state is not
    ' inspected.
    Try
      If _frmProject Is Nothing Then
        Return False
      Else
        Return True
      End If
    Catch ex As Exception
      HandleException(ex)
    End Try
  End Function

  ''' <summary>
  ''' Applies the same manual-MDX conversion guard as DoCalculation before handing over to
  ''' reportContainer.LinkedReports. Unlike DoCalculation, errors are handled here rather than
  ''' rethrown.
  ''' </summary>
  Public Sub LinkedReports()
    Try
      Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
      Dim reportData As OLAPData = selectedReport.OlapDataContainer.Content.olapdata()

      If reportData.UserMDX Then
        If ConvertManualQuery(reportData) Then
          reportData.UserMDX = False
          selectedReport.OlapDataContainer.Content.GetOLAPData()
        Else
          Exit Sub
        End If
      End If

      _frmProject.reportContainer.LinkedReports()
    Catch ex As Exception
      HandleException(ex)
    End Try
  End Sub

    ''' <summary>
    ''' Returns a boxed Boolean taken from DataFetched on the selected report's content, whatever
    ''' kind of report that is. It does not call IsReportSelected. Any exception is handled here,
    ''' and the function then returns Nothing.
    ''' </summary>
    Public Function HasDataBeenRetrievedInChart() As Object
        Try
            If _frmProject Is Nothing Then
                Return False
            ElseIf _frmProject.reportContainer.SelectedReport.OlapDataContainer Is Nothing Then
                Return False
            Else
                If _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DataFetched Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Same checks and the same DataFetched read as HasDataBeenRetrievedInChart.
    ''' </summary>
    Public Function HasDataBeenRetrievedInReport() As Object
        Try
            If _frmProject Is Nothing Then
                Return False
            ElseIf _frmProject.reportContainer.SelectedReport.OlapDataContainer Is Nothing Then
                Return False
            Else
                If _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DataFetched Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Function
#End Region ' Methods


End Class
