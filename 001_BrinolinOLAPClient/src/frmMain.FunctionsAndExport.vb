' Implements the main form's commands for the selected report: adding, editing and removing
' calculated functions (formulas), exporting reports to Office, exporting dimension members, and
' forwarding navigation actions to the report's content control. Most commands start from
' _frmProject.reportContainer.SelectedReport and its OlapDataContainer.Content, whose OLAPData
' holds the formula list, the filter and sort tuples and the per-dimension except-sets. The add,
' edit and remove commands first turn a hand-written MDX query into the designed form through
' ConvertManualQuery, and they stop if that fails. After a change, Content.GetOLAPData() reruns
' the query. Errors are either reported through ClientHelper.HandleException or wrapped and
' rethrown to the caller.
Imports Brinolin.General.Helper
Imports Brinolin.GUI.Helper
Imports Brinolin.OLAP.Office2
Imports Brinolin.OLAP.Helper
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Constants

Partial Public Class frmMain
    Inherits Form

#Region "Add Function To Report"

    ''' <summary>
    ''' Adds a function from the user's function tree to the selected report by building a Formula
    ''' and handing it to a non-modal frmAddFormula in Add mode; the report's formula list is not
    ''' changed in this method.
    ''' </summary>
    Public Sub AddFunctionToReport()
        Try

            Dim _myReport As Report = _frmProject.reportContainer.SelectedReport
            Dim _olapdata As OLAPData = _myReport.OlapDataContainer.Content.olapdata

            ' A report driven by manual MDX is converted first; when ConvertManualQuery returns
            ' False the command is abandoned, and on success the flag is cleared and the content
            ' reloaded so later steps work on the regenerated query.
            If _olapdata.UserMDX = True Then
                If ConvertManualQuery(_olapdata) = True Then
                    _olapdata.UserMDX = False
                    _myReport.OlapDataContainer.Content.GetOLAPData()
                Else
                    Exit Sub
                End If
            End If

            Dim _myDimensionGroupList As ArrayList = New ArrayList

            ' When the function tree holds no functions, a message is shown instead of the picker.
            Dim _myFunctionList As ArrayList = _frmProject.MyFunctionsTree.GetFunctions

            If _myFunctionList.Count = 0 Then

                MessageBox.Show("There are not any functions to add.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Else
                ' The picker returns the chosen function name, or Nothing when the user cancels.
                Dim _funcName As String = ControlHelper.GetItem("Claudia 2005", "Add Function To Report", "Functions:", _myFunctionList)
                If _funcName Is Nothing Then
                    Exit Sub
                Else
                    Dim _oControl As Object
                    ' Each branch casts the content to the control type that matches OLAPContent,
                    ' so a mismatch raises InvalidCastException, which the Catch below wraps and
                    ' rethrows.
                    Select Case _frmProject.reportContainer.SelectedReport.OlapDataContainer.OLAPContent
                        Case OLAPConstants.OLAPContent.Spreadsheet
                            _oControl = CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, OLAPGrid)
                        Case OLAPConstants.OLAPContent.Chart
                            _oControl = CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, OLAPChart)
                        Case OLAPConstants.OLAPContent.PerspectiveChart
                            _oControl = CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, PerspectiveChart)
                        Case OLAPConstants.OLAPContent.Gauge
                            _oControl = CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, OLAPGauge)
                    End Select

                    ' _oControl is declared As Object, so OLAPData is resolved by late binding at
                    ' run time; the data is reread from the control that frmAddFormula will work
                    ' on.
                    _olapdata = _oControl.OLAPData

                    Dim _formulaText As String = _frmProject.MyFunctionsTree.GetFormula(_funcName)

                    Dim _isAdvanced As Boolean = _frmProject.MyFunctionsTree.IsAdvanced(_funcName)

                    Dim _formula As Formula = New Formula

                    _formula.Advanced = _isAdvanced

                    ' The GetVariable check skips names already added, so a variable list such as
                    ' a, b, a yields two FormulaVariables, each created with an empty first
                    ' argument and the name as the second.
                    Dim _variations As ArrayList = FormulaHelper.GetVariables(_formulaText, _isAdvanced)

                    Dim _tempFunctionVariable As FormulaVariable
                    For Each _s As String In _variations
                        If _formula.GetVariable(_s) Is Nothing Then
                            _tempFunctionVariable = New FormulaVariable(String.Empty, _s)
                            _formula.AddVariable(_tempFunctionVariable)
                        End If
                    Next

                    ' Dimensions are read from the OLAP browser for the report's server, database
                    ' and cube, and each node is reduced to its dimension and hierarchy pair for
                    ' the formula dialog.
                    Dim _dimensionGroups As ArrayList = _frmProject.olapBrowser.GetDimensions(_olapdata.Server, _olapdata.Database, _olapdata.Cube)
                    Dim _dimensionGroup As OLAPNode
                    For Each _dimensionGroup In _dimensionGroups
                        _myDimensionGroupList.Add(New DimensionGroup(_dimensionGroup.Dimension, _dimensionGroup.Hierarchy))
                    Next

                    _formula.FormulaName = _funcName
                    _formula.Formula = _formulaText

                    Dim _frmAddFormula As New frmAddFormula(_oControl, _myDimensionGroupList, _formula, Brinolin.GUI.OLAPControls.frmAddFormula.FormulaMode.Add)

                    ' Setting Owner ties the dialog to the project form; Show returns at once, so
                    ' this method ends while the dialog is still open.
                    _frmAddFormula.Owner = _frmProject

                    _frmAddFormula.Show()

                End If

            End If

        Catch ex As Exception
            ' Unlike most commands here, errors are wrapped and rethrown, so the caller must
            ' handle them.
            Throw New ApplicationException(ex.Message, ex)
        End Try

    End Sub

#End Region

#Region "Remove Function From Report"

    ''' <summary>
    ''' Removes a chosen formula from the selected report, together with the formulas whose
    ''' variables refer to it, then clears except-sets, filter and sort that mention it and reruns
    ''' the query.
    ''' </summary>
    Public Sub RemoveFunctionFromReport()
        Try
            Dim _myReport As Report = _frmProject.reportContainer.SelectedReport
            Dim _olapData As OLAPData = _myReport.OlapDataContainer.Content.olapdata

            If _olapData.UserMDX = True Then
                If ConvertManualQuery(_olapData) = True Then
                    _olapData.UserMDX = False
                    _myReport.OlapDataContainer.Content.GetOLAPData()
                Else
                    Exit Sub
                End If
            End If

            Dim _formulas As ArrayList
            Dim _formula As Formula

            Dim _formulaNames As ArrayList = New ArrayList

            ' Names are collected for the picker before the count check, so an empty list simply
            ' passes through this loop.
            _formulas = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData.FormulaList

            For Each _formula In _formulas
                _formulaNames.Add(_formula.FormulaName)
            Next

            If _formulas.Count > 0 Then

                _olapData = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData

                Dim _formulaName As String = ControlHelper.GetItem("Claudia 2005", "Remove Function From Report", "Functions:", _formulaNames)

                If _formulaName Is Nothing Then
                    Exit Sub
                Else
                    ' A cancelled picker (Nothing) and an empty name both end the command without
                    ' any change.
                    If _formulaName.Length = 0 Then
                        Exit Sub
                    End If
                End If

                ' _f is kept after removal because its unique name is still needed to find the
                ' except-sets, filter and sort entries that mention it.
                Dim _f As Formula = _olapData.FormulaList.FindByFormulaName(_formulaName)

                Dim _referredToForumla As Boolean = False

                Dim _fvariable As FormulaVariable

                ' A variable in any formula whose unique name equals the chosen formula's unique
                ' name marks it as referenced; the loops keep running after a match because only
                ' the flag is needed.
                For Each _formula In _olapData.FormulaList
                    For Each _fvariable In _formula.FormulaVariables
                        ' Here the match is exact equality, unlike the substring matches used
                        ' for except-sets, filter and sort below.
                        If _fvariable.UniqueName = _f.GetUniqueName Then
                            _referredToForumla = True
                        End If
                    Next
                Next

                If _referredToForumla Then
                    Dim _res As DialogResult = MessageBox.Show("This function is referenced by other functions." & vbCrLf & vbCrLf & "If you remove this function, the functions referencing this function will also be removed." & vbCrLf & vbCrLf & "Do you still want to delete this function?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If _res = DialogResult.Yes Then
                        ' Dependants are removed first, while the chosen formula is still in the
                        ' list so RemoveReferencedFunctions can find it by name, then the formula
                        ' itself is removed.
                        RemoveReferencedFunctions(_olapData, _formulaName)
                        _olapData.RemoveFormula(_formulaName)
                    Else
                        ' Choosing No stops before any formula is removed, and the except-sets,
                        ' filter and sort below stay as they are.
                        Exit Sub
                    End If
                Else
                    _olapData.RemoveFormula(_formulaName)
                End If

                Dim _dimensionContainer As DimensionContainer
                Dim _mdxset As MDXSet
                Dim _mdxsetlist As ArrayList

                ' In each dimension only the first except-set whose unique name contains the
                ' formula's unique name is removed; Exit For is needed because the next step of
                ' For Each over an ArrayList changed by Remove would throw.
                For Each _dimensionContainer In _olapData.DimensionList
                    _mdxsetlist = _dimensionContainer.MDXExceptList
                    For Each _mdxset In _mdxsetlist
                        If _mdxset.uniqueName.IndexOf(_f.GetUniqueName) >= 0 Then
                            _dimensionContainer.MDXExceptList.Remove(_mdxset)
                            Exit For
                        End If
                    Next
                Next

                'Fix for bug #1371

                If _olapData.FilterTuple.IndexOf(_f.GetUniqueName) >= 0 Then
                    ' A filter or sort tuple that contains the formula's unique name is switched
                    ' off by its mode rather than edited, so a sort on the removed function leaves
                    ' SortDir at NONE.
                    _olapData.FilterType = OLAPData.FilterMode.None
                End If

                If _olapData.SortTuple.IndexOf(_f.GetUniqueName) >= 0 Then
                    _olapData.SortDir = OLAPData.SortDirection.NONE
                End If

                ' Reruns the query so the report reflects the removed formula and the cleared
                ' settings.
                _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.GetOLAPData()

            Else
                MessageBox.Show("There are not any functions to remove.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Recursively removes every formula whose variables refer to formulaName, along with its
    ''' filter, sort and except-set references; the named formula itself is left for the caller to
    ''' remove.
    ''' </summary>
    Private Sub RemoveReferencedFunctions(ByVal od As OLAPData, ByVal formulaName As String)
        Try
            Dim _formula As Formula = od.FormulaList.FindByFormulaName(formulaName)

            If Not (_formula Is Nothing) Then
                Dim i As Integer
                ' The list is walked by index from the end so that removing _f at the current
                ' position does not shift the entries still to be visited.
                For i = od.FormulaList.Count - 1 To 0 Step -1
                    Dim _f As Formula = CType(od.FormulaList(i), Formula)

                    For Each _fvar As FormulaVariable In _f.FormulaVariables
                        If _fvar.UniqueName.Equals(_formula.GetUniqueName) Then
                            ' Recursion removes the formulas that depend on _f first, so in a
                            ' chain where C uses B and B uses A, removing A clears C before B.
                            RemoveReferencedFunctions(od, _f.FormulaName)

                            'Fix for bug #1371

                            If od.FilterTuple.IndexOf(_f.GetUniqueName) >= 0 Then
                                od.FilterType = OLAPData.FilterMode.None
                            End If

                            If od.SortTuple.IndexOf(_f.GetUniqueName) >= 0 Then
                                od.SortDir = OLAPData.SortDirection.NONE
                            End If

                            Dim _dc As DimensionContainer
                            Dim _mdxset As MDXSet

                            For Each _dc In od.DimensionList
                                Dim _sets As ArrayList = _dc.MDXExceptList
                                For Each _mdxset In _sets
                                    If _mdxset.uniqueName.IndexOf(_f.GetUniqueName) >= 0 Then
                                        _dc.MDXExceptList.Remove(_mdxset)
                                        Exit For
                                    End If
                                Next
                            Next

                            ' _f is removed only after its own dependants and references are gone.
                            od.FormulaList.Remove(_f)
                        End If
                    Next
                Next
            End If

        Catch ex As Exception
            ' Errors are reported here and not rethrown, so RemoveFunctionFromReport goes on to
            ' RemoveFormula even after a failure in this step.
            ClientHelper.HandleException(ex)
        End Try

    End Sub

#End Region

#Region "New Function Category"
    Public Sub NewFunctionCategory()
        Try
            _frmProject.MyFunctionsTree.AddCategory()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub
#End Region

#Region "Export Selected Report To Excel"
    ''' <summary>
    ''' Exports only the selected report to Excel, refusing a report that holds no fetched data.
    ''' </summary>
    Public Sub ExportSelectedReportToExcel()

        Try
            ' GetDataInReport runs before the DataFetched check, so a report not yet queried gets
            ' a chance to load its data.
            _frmProject.GetDataInReport()

            If Not _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DataFetched Then
                MessageBox.Show("Report cannot be exported to Excel since it does not contain any data.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The export form receives all reports but is set up in code: target application,
            ' selected report by its Text, and the report name passed to SetSheet with position 1,
            ' then ExportToOffice runs.
            Dim _frmOfficeExport As Office2.frmOfficeExport = New Office2.frmOfficeExport(_frmProject._officeExportFactory, _frmProject.reportContainer.GetReports())

            _frmOfficeExport.SetOfficeApp("Excel")

            _frmOfficeExport.SelectReport(_frmProject.reportContainer.SelectedReport.Text)

            _frmOfficeExport.GetOfficeGrid().SetSheet(_frmProject.reportContainer.SelectedReport.ReportName, 1)

            _frmOfficeExport.ExportToOffice()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Export Selected Report To Powerpoint"
    ''' <summary>
    ''' Follows the same sequence as the Excel export, with the report name passed to SetSlide
    ''' instead of SetSheet.
    ''' </summary>
    Public Sub ExportSelectedReportToPowerpoint()

        Try
            _frmProject.GetDataInReport()

            If Not _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DataFetched Then
                MessageBox.Show("Report cannot be exported to Powerpoint since it does not contain any data.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim _frmOfficeExport As Office2.frmOfficeExport = New Office2.frmOfficeExport(_frmProject._officeExportFactory, _frmProject.reportContainer.GetReports())

            _frmOfficeExport.SetOfficeApp("Powerpoint")

            _frmOfficeExport.SelectReport(_frmProject.reportContainer.SelectedReport.Text)

            _frmOfficeExport.GetOfficeGrid().SetSlide(_frmProject.reportContainer.SelectedReport.ReportName, 1)

            _frmOfficeExport.ExportToOffice()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub

#End Region

#Region "Export To Office"
    ''' <summary>
    ''' Opens the full export dialog modally for all reports, or shows a message when there are
    ''' none.
    ''' </summary>
    Public Sub ExportToOffice()
        Try
            Dim _reportsToExport As ArrayList
            Dim _frmOfficeExport As frmOfficeExport

            'check _reportsToExport count first. If count = 0 the it is useless to
            ' open an empty Export Report to Office form
            _reportsToExport = _frmProject.reportContainer.GetReports()

            If _reportsToExport.Count = 0 Then
                MessageBox.Show("There are no reports to export.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' Uses the OfficeExportFactory property here, where the single-report exports use
                ' the _officeExportFactory field.
                _frmOfficeExport = New frmOfficeExport(_frmProject.OfficeExportFactory, _reportsToExport)

                _frmOfficeExport.ShowDialog()
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Edit Function Category"
    Public Sub EditFunctionCategory()
        Try
            _frmProject.MyFunctionsTree.EditCategory()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub
#End Region

#Region "Export Dimension Members To Text File"

    ''' <summary>
    ''' Shows the dimension export dialog modally, wired so that a dimension change in the dialog
    ''' refills its level list through DimensionChangedEvent; the dialog is disposed after it
    ''' closes.
    ''' </summary>
    Public Sub ExportDimensionMembersToTextfile()
        Try
            Dim _activeOLAPData As OLAPData = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
            Dim _frmExportDimensionToTextfile As New frmExportDimensionToTextfile(_frmProject.GetDimensionGroupsIncludingLayoutManager(), _activeOLAPData)
            AddHandler _frmExportDimensionToTextfile.DimensionChangedEvent, AddressOf DimensionChangedEvent

            ' Levels are filled once for the initial dimension group before the dialog is shown.
            _frmExportDimensionToTextfile.FillLevels(_frmExportDimensionToTextfile.DimensionGroup)

            _frmExportDimensionToTextfile.ShowDialog()
            _frmExportDimensionToTextfile.Dispose()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles a dimension change from the export dialog by loading the levels of the newly chosen
    ''' dimension and hierarchy from the cube of the current OLAP data.
    ''' </summary>
    Public Sub DimensionChangedEvent(ByVal sender As Object, ByVal e As EventArgs)
        Try

            'do nothing if the Member Explorer is not selected
            If _frmProject._DimensionManager.ActiveExplorer Is Nothing Then
                Exit Sub
            End If

            ' sender is held As Object, so DimensionGroup, Levels and FillLevels are bound late
            ' and any sender exposing those members works.
            Dim frm As Object = sender

            Dim od As OLAPData = _frmProject.GetOlapData()
            Dim _dimensionGroup As DimensionGroup = frm.DimensionGroup
            Dim levels As ArrayList = GetLevels(od.Server, od.Database, od.Cube, _dimensionGroup.Dimension, _dimensionGroup.Hierarchy)
            ' Levels is assigned before FillLevels is called with the same dimension group.
            frm.Levels = levels
            frm.FillLevels(_dimensionGroup)

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "Calculated Cells"

    ''' <summary>
    ''' Calculated Cells
    ''' </summary>
    Public Sub CalculatedCells()
        Try


        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub


#End Region

#Region "Gauge Options"

    ''' <summary>
    ''' Opens the gauge options modally only when the selected report shows a gauge; any other
    ''' content type does nothing.
    ''' </summary>
    Public Sub GaugeOptions()
        Try
            If _frmProject.reportContainer.SelectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.Gauge Then
                Dim _oGauge As OLAPGauge = CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, OLAPGauge)
                Dim _frmGaugeOptions As frmGaugeOptions = New frmGaugeOptions(_oGauge, _oGauge.GaugeOptionsTabpage)
                _frmGaugeOptions.ShowDialog()

            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region
#Region "Move functions"

    Public Sub MoveFunctions()
        Try
            _frmProject.MyFunctionsTree.MoveFunctions()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub
#End Region
#Region "Delete Function Category"
    Public Sub DeleteFunctionCategory()
        Try
            _frmProject.MyFunctionsTree.DeleteCategory()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub
#End Region

#Region "Edit Function In Report"

    ''' <summary>
    ''' Lets the user pick an existing formula of the selected report and opens frmAddFormula in
    ''' Edit mode on that Formula object.
    ''' </summary>
    Public Sub EditFunctionInReport()
        Try

            Dim _myReport As Report = _frmProject.reportContainer.SelectedReport
            Dim _olapData As OLAPData = _myReport.OlapDataContainer.Content.olapdata

            If _olapData.UserMDX = True Then
                If ConvertManualQuery(_olapData) = True Then
                    _olapData.UserMDX = False
                    _myReport.OlapDataContainer.Content.GetOLAPData()
                Else
                    Exit Sub
                End If
            End If

            Dim _formulas As ArrayList

            _formulas = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData.FormulaList

            If _formulas.Count > 0 Then

                ' The picker here receives the formula list itself and its result is assigned to a
                ' Formula, so the chosen list element is returned rather than a name.
                Dim _formula As Formula = ControlHelper.GetItem("Claudia 2005", "Edit Function In Report", "Functions:", _formulas)

                If _formula Is Nothing Then
                    Exit Sub
                End If

                Dim _oControl As Object = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content
                _olapData = _oControl.olapdata

                ' Dimension groups come from the dimension manager here, whereas adding a function
                ' builds them from the OLAP browser.
                Dim _dimensionGroups As ArrayList = _frmProject._DimensionManager.GetDimensionGroups()

                Dim _frmAddFormula As New frmAddFormula(_oControl, _dimensionGroups, _formula, Brinolin.GUI.OLAPControls.frmAddFormula.FormulaMode.Edit)

                _frmAddFormula.Owner = _frmProject

                _frmAddFormula.Show()

            Else
                MessageBox.Show("There are not any functions to edit.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub

#End Region

#Region "Drill Down"
    ''' <summary>
    ''' Drill down, drill up and contract run only when IsSelectedReportOlapDataConsumer is true,
    ''' and they rethrow errors wrapped in ApplicationException.
    ''' </summary>
    Public Sub DrillDown()
        Try
            If IsSelectedReportOlapDataConsumer() Then
                _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DrillDown()
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try

    End Sub
#End Region

#Region "Drill Up"
    Public Sub DrillUp()
        Try

            If IsSelectedReportOlapDataConsumer() Then
                _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DrillUp()
            End If

        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub
#End Region

#Region "Contract member"

    Public Sub ContractMember()
        Try
            If IsSelectedReportOlapDataConsumer() Then
                _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.Contract()
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try

    End Sub
#End Region

#Region "Isolate"

    ''' <summary>
    ''' Isolate and Eliminate call the content directly, without the consumer check used by the
    ''' drill commands.
    ''' </summary>
    Public Sub Isolate()
        Try
            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.Isolate()


        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)

        End Try
    End Sub

#End Region


#Region "Eliminate"

    Public Sub Eliminate()
        Try

            _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.Eliminate()


        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

#End Region

#Region "ResetColumnWidths"
    ''' <summary>
    ''' Resets column widths only for spreadsheet reports; errors are wrapped in a plain Exception
    ''' and rethrown.
    ''' </summary>
    Public Sub ResetColumnWidths()

        Try
            If IsSelectedReportSpreadsheet() Then

                Dim _grid As OLAPGrid = CType(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, OLAPGrid)
                _grid.ResetColumnWidths()

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

#End Region

End Class
