' Menu and toolbar actions of the main form that act on the open project (_frmProject) and its
' selected report: filter, sort, drill-through, notes, view options, saving, and the
' dimension-explorer commands that replace a dimension's sets with the children of chosen members
' or with the members of levels. Most handlers reach the report through
' _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content and pass any exception to
' ClientHelper.HandleException rather than letting it escape. The Select... commands first turn a
' manual MDX query into a structured one with ApplicationHelper.ConvertManualQuery, giving up if
' that fails. They then rewrite the report's OLAPData and refresh the explorer. The Keep...
' commands pass the active explorer's OLAPData to the same routines and finish with SetRows.
' SelectChildrenImpl serves all four children commands. It takes its members either from a query
' of the current sets or, when the explorer is dirty, from the explorer's own selection.
Imports ADODB
Imports ADOMD

Imports Brinolin.OLAP.Constants.OLAPConstants
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.OLAPControls.Toolbar
Imports Brinolin.GUI.OLAPControls.StandardForms
Imports Brinolin.OLAP.Helper
Imports Brinolin.OLAP.Controls
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Helper
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Controls.Helpers
Imports VB = Microsoft.VisualBasic

Imports Claudia.Windows
Imports Claudia.Windows.Info

Partial Public Class frmMain
	Inherits Form

#Region "Menu Costructor"

#Region "Menu Item Selected Event"

#Region "Filter Related"

	''' <summary>
	''' Opens the filter dialog of the selected report's content and, when a dialog comes back,
	''' subscribes frmFilter_Changed so the slider follows later filter edits.
	''' </summary>
	Sub Filter()
		Try
			Dim frm As frmFilter = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.ShowFilter
			If Not frm Is Nothing Then
				AddHandler frm.Changed, AddressOf frmFilter_Changed
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' Shows the selected report's filter on the filter slider, in the same steps as Project.Open.
	''' </summary>
	Friend Sub frmFilter_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			If Not IsSelectedReportOlapDataConsumer() OrElse _frmProject.olapFilterSlider Is Nothing Then Exit Sub
			Dim od As OLAPData = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData
			' The slider writes its own values back into od on every change, so the bounds are read first.
			Dim fLower As Double = od.FilterLowerValue
			Dim fUpper As Double = od.FilterUpperValue
			Dim mode As OLAPData.FilterMode = od.GetFilterMode
			_frmProject.olapFilterSlider.SetFilter(mode.ToString)
			' Any mode other than None sets the lower bound, and only Between also sets the upper
			' one. For example, Between with bounds 10 and 50 gives a slider from 10 to 50. A
			' bound outside the Decimal range makes CDec throw, and that exception goes to the
			' handler below.
			If mode <> OLAPData.FilterMode.None Then _frmProject.olapFilterSlider.clSlider.SetSliderMinValue(CDec(fLower))
			If mode = OLAPData.FilterMode.Between Then _frmProject.olapFilterSlider.clSlider.SetSliderMaxValue(CDec(fUpper))
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

#End Region

#Region "Dimension Manager Related"

	''' <summary>
	''' Does nothing when the selected report does not consume OLAP data, and perspective charts are
	''' refused with a message instead of being handed to the layout manager.
	''' </summary>
	Sub SwitchDimensions()
		Try
			If IsSelectedReportOlapDataConsumer() Then
				If _frmProject.reportContainer.SelectedReport.OlapDataContainer.OLAPContent = OLAPConstants.OLAPContent.PerspectiveChart Then
					MessageBox.Show("You cannot switch dimensions in a report of type 'Perspective Chart'.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Else
					_frmProject._layoutManager.SwitchDimensions()
				End If
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

#End Region

#Region "Sort Buttons"

	''' <summary>
	''' No report check is made here, so with no selected report the resulting exception is reported
	''' through HandleException.
	''' </summary>
	Sub Sort()
		Try
			_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.ShowSort()
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

#End Region

#Region "Options Menu"

	''' <summary>
	''' The getter reads the bar-chart flag of the selected report's content.
	''' </summary>
	Property ShowBarChart() As Boolean
		Get
			Return CBool(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DrawBarChartInGrid)
		End Get
		Set(ByVal Value As Boolean)
			_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DrawBarChartInGrid = Not _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DrawBarChartInGrid
		End Set
	End Property

	''' <summary>
	''' Backed by the application settings, so the browser panel choice is kept outside the project.
	''' </summary>
	Property Explorer() As Boolean
		Get
			Return AppSettings.OLAPBrowser
		End Get
		Set(ByVal Value As Boolean)
			AppSettings.OLAPBrowser = Value
			_frmProject.pnlBrowser.Visible = Value
			' Reports are repositioned only in free-positioning layout, after the browser panel
			' has been shown or hidden; table layout is left as it is.
			If _frmProject.reportContainer.LayoutType = ReportContainer.LayoutMode.FreePositioning Then
				_frmProject.reportContainer.PositionReports()
			End If
		End Set
	End Property

	Property RememberExpandedMembers() As Boolean
		Get
			' Returns False with no open project or a non-OLAP report, so the menu state can be
			' read without touching SelectedReport.
			If Not IsProjectOpen() Then
				Return False
			Else
				If Not IsSelectedReportOlapDataConsumer() Then
					Return False
				Else
					Return CBool(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata.KeepExpandedMembers)
				End If
			End If
		End Get
		Set(ByVal Value As Boolean)
			_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata.KeepExpandedMembers = Not _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata.KeepExpandedMembers
		End Set
	End Property

	Property ShowPercentageFigures() As Boolean
		Get
			Return CBool(_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DrawPercentageFigures)
		End Get
		Set(ByVal Value As Boolean)
			_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DrawPercentageFigures = Not _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DrawPercentageFigures
		End Set
	End Property

	Sub SortingAndFiltering()
		Try
			_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.sortandfilter()
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' True for every layout other than Table while a project is open; False with no project.
	''' </summary>
	Property DashboardView() As Boolean
		Get
			If IsProjectOpen() Then
				If _frmProject.reportContainer.LayoutType = ReportContainer.LayoutMode.Table Then
					Return False
				Else
					Return True
				End If
			Else
				Return False
			End If
		End Get
		Set(ByVal Value As Boolean)
			' Without a selected report the assignment is ignored. True selects FreePositioning
			' and False selects Table.
			If IsReportSelected() Then
				If Value Then
					_frmProject.reportContainer.LayoutType = ReportContainer.LayoutMode.FreePositioning
				Else
					_frmProject.reportContainer.LayoutType = ReportContainer.LayoutMode.Table
				End If
			End If
		End Set
	End Property

#End Region

#Region "Notes"

	Sub ReportNotes()
		Try
			_frmProject.reportContainer.SelectedReport.ShowNotes()
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

#End Region

#Region "Drill To Detail"

	Sub DrillToDetail()
		Try
			_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.DrillThrough()
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	Sub CellProperties()
		Try
			_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.ShowCellProperties()
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

#End Region

#Region "Dimension Manager"

	Property DimensionManager() As Boolean
		Get
			' With no open project the panel counts as hidden.
			If Not IsProjectOpen() Then
				Return False
			Else
				Return _frmProject.DimensionsVisible
			End If
		End Get
		Set(ByVal Value As Boolean)
			_frmProject.DimensionsVisible = Value
		End Set
	End Property

	Property Tools() As Boolean
		Get
			If Not IsProjectOpen() Then
				Return False
			Else
				Return _frmProject.ToolsVisible
			End If
		End Get
		Set(ByVal Value As Boolean)
			_frmProject.ToolsVisible = Value
			' The tools setting is also stored in AppSettings, unlike DimensionsVisible above.
			AppSettings.Tools = Value
		End Set
	End Property

#End Region

#End Region

#Region "Save Project Procedures"

	''' <summary>
	''' Acts only when a report exists. After a confirmed dialog it saves, adds the file to the
	''' recent projects and rebuilds the recent-projects menu from that list.
	''' </summary>
	Sub SaveProjectAs()
		Try
			If ExistsReport() Then
				Dim res As DialogResult

				Dim saveas As New SaveFileDialog
				saveas.Filter = "Claudia files (*.cla)|*.cla"
				res = saveas.ShowDialog()
				If res = DialogResult.OK Then
					Dim file As String
					file = saveas.FileName
					SaveProjectImpl(file)
					AppSettings.AddProject(file)
					CreateProjectMenu(_mnuRecentProjects)
				End If
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	Sub SaveProject()
		Try
			If ExistsReport() Then
				' A project that has never been saved goes through the same .cla dialog as
				' SaveProjectAs. Otherwise it is written back to its current file without a
				' prompt.
				If Not _frmProject.HasBeenSaved Then
					Dim res As DialogResult
					Dim saveas As New SaveFileDialog
					saveas.Filter = "Claudia files (*.cla)|*.cla"
					res = saveas.ShowDialog()
					If res = DialogResult.OK Then
						Dim file As String
						file = saveas.FileName
						SaveProjectImpl(file)
						AppSettings.AddProject(file)
					End If
				Else
					SaveProjectImpl(_frmProject.File)
				End If
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

#End Region

#Region "Keep Children Procedures"

	Sub KeepChildren()
		Try
			Dim activeExplorer As DimensionMemberContainer = _frmProject._DimensionManager.ActiveExplorer
			If Not activeExplorer Is Nothing Then
				If activeExplorer.Dimension = "Measures" Then
					MessageBox.Show("You are not allowed to perform this action when the 'Measures' dimension is selected.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Else
					' The report's data is passed to SelectChildrenImpl as its member source and
					' the explorer's data as the target that receives the new sets. The report's
					' copy of the dimension is then cleared, and the explorer's rows are rebuilt.
					Dim odMembers As OLAPData = activeExplorer.OLAPData
					Dim odChange As OLAPData = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
					SelectChildrenImpl(odChange, odMembers, activeExplorer.Dimension, activeExplorer.Hierarchy, False)
					odChange.ClearDimension(activeExplorer.Dimension, activeExplorer.Hierarchy)
					activeExplorer.SetRows()
				End If
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	Sub RefreshSelectedDimension()
		Try
			_frmProject._DimensionManager.RefreshSelectedDimension()
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	Sub RefreshAllDimensions()
		Try
			_frmProject._DimensionManager.RefreshDimensions()
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' The wait cursor is restored in Finally, so every early exit and every error path also resets
	''' it.
	''' </summary>
	Sub SelectChildren()
		Try
			Me.Cursor = Cursors.WaitCursor
			Dim activeExplorer As DimensionMemberContainer
			Dim ods As OLAPData
			Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
			ods = selectedReport.OlapDataContainer.Content.olapdata
			activeExplorer = _frmProject._DimensionManager.ActiveExplorer

			' Stops quietly when the explorer's dimension is not in the report's query and the
			' explorer holds no pending selection, since there would be nothing to take children
			' from.
			If Not ods.DimensionList.ExistsDimension(activeExplorer.Dimension, activeExplorer.Hierarchy) And Not activeExplorer.IsDirty Then Exit Sub

			If activeExplorer.Dimension = "Measures" Then
				MessageBox.Show("You are not allowed to perform this action when the 'Measures' dimension is selected.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Exit Sub
			End If

			'IF MANUAL QUERY IS TRUE => CONVERT!!!
			If ods.UserMDX Then
				' A manual query must be converted before sets can be rewritten. If conversion is
				' declined or fails, the command ends with the query untouched.
				If ApplicationHelper.ConvertManualQuery(ods) Then
					ods.UserMDX = False
					selectedReport.OlapDataContainer.Content.GetOLAPData()
				Else
					Exit Sub
				End If
			End If

			If Not activeExplorer Is Nothing Then
				' The report's data is read again after the possible conversion and query run.
				ods = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
				' The same object is both source and target, so the report's own sets for this
				' dimension are replaced by the children sets.
				SelectChildrenImpl(ods, ods, activeExplorer.Dimension, activeExplorer.Hierarchy, False)
				' Clearing IsDirty and refreshing happen before the query is re-run, so the
				' explorer no longer offers the selection that has just been applied.
				activeExplorer.IsDirty = False
				activeExplorer.Refresh()
				_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.GetOLAPData()
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		Finally
			Me.Cursor = Cursors.Default
		End Try
	End Sub

	''' <summary>
	''' Builds the list of sets for one dimension and writes it into odChange. Errors are reported
	''' here and not rethrown, so callers carry on with their own next steps.
	''' </summary>
	Private Sub SelectChildrenImpl(ByVal odMembers As OLAPData, _
								   ByVal odChange As OLAPData, _
								   ByVal dimension As String, _
								   ByVal hierarchy As String, _
								   ByVal includeParentMember As Boolean)
		Try
			Dim arr As New ArrayList
			Dim mdxl As MDXList
			Dim odObject As OLAPData
			Dim m As ADOMD.Member

			Dim dimcontainer As DimensionMemberContainer = _frmProject._DimensionManager.GetDimension(dimension, hierarchy)
			Dim odDimension As DimensionContainer = odMembers.DimensionList.GetDimension(dimension, hierarchy)
			Dim lvl As Integer
			Dim lvlUniqueName As String
			' A clean explorer means the members come from the current query. KeepDimension is
			' applied to the object returned by GetOLAPDataCopy rather than to odMembers, and the
			' method stops if the dimension is absent.
			If Not dimcontainer.IsDirty Then
				odObject = odMembers.GetOLAPDataCopy
				If Not odObject.DimensionList.ExistsDimension(dimension, hierarchy) Then
					Exit Sub
				Else
					odObject.KeepDimension(dimension, hierarchy)
				End If
				Dim cs As ADOMD.Cellset
				' Only the first member of each position on axis 0 is used. Each becomes a
				' KeepChildren set with its unique name and level depth, for example member X at
				' depth 2 gives MDXSet(X, X, KeepChildren, 2).
				cs = MDXBuilder.GETOLAPData(odObject, True)

				mdxl = New MDXList

				For i As Integer = 0 To cs.Axes(0).Positions.Count - 1
					m = cs.Axes(0).Positions(i).Members(0)
					lvlUniqueName = m.UniqueName
					lvl = m.LevelDepth
					mdxl.Add(New MDXSet(lvlUniqueName, lvlUniqueName, DrillAction.KeepChildren, lvl))
				Next
			Else
				' A dirty explorer supplies the members the user picked, and all of them are used
				' in the loop below whatever their drill action.
				mdxl = dimcontainer.GetSelectedMembers
			End If

			Dim ms As MDXSet
			Dim tmpSet As MDXSet

			' Walking backwards reverses the order. For selection [A, B] the result is
			' [B.Children, A.Children]. With includeParentMember it is [B, B.Children, A,
			' A.Children]. Only KeepChildren sets, or the members picked in the explorer, contribute.
			For j As Integer = mdxl.Count - 1 To 0 Step -1
				ms = CType(mdxl(j), MDXSet)
				If ms.DrillAction = DrillAction.KeepChildren Or dimcontainer.IsDirty Then
					If includeParentMember = True Then
						tmpSet = New MDXSet(ms.uniqueName, ms.uniqueName, DrillAction.KeepChildren, ms.LevelDepth)
						arr.Add(tmpSet)
					End If
					tmpSet = New MDXSet(ms.uniqueName, ms.uniqueName & ".Children", DrillAction.DrillDown, ms.LevelDepth)
					arr.Add(tmpSet)
				End If
			Next
			' With no sets collected, odChange keeps its existing sets for the dimension.
			' Otherwise the dimension is cleared first so the new sets replace the old ones
			' instead of adding to them.
			If arr.Count Then
				odChange.ClearDimension(dimension, hierarchy)
				odChange.AddSets(dimension, dimcontainer.Hierarchy, arr)
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' Same steps as KeepChildren, but each parent member is kept ahead of its children.
	''' </summary>
	Sub KeepChildrenIncludingParentMember()
		Try
			Dim activeExplorer As DimensionMemberContainer = _frmProject._DimensionManager.ActiveExplorer
			If Not activeExplorer Is Nothing Then
				If activeExplorer.Dimension = "Measures" Then
					MessageBox.Show("You are not allowed to perform this action when the 'Measures' dimension is selected.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Else
					Dim odMembers As OLAPData = activeExplorer.OLAPData
					Dim odChange As OLAPData = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
					SelectChildrenImpl(odChange, odMembers, activeExplorer.Dimension, activeExplorer.Hierarchy, True)
					odChange.ClearDimension(activeExplorer.Dimension, activeExplorer.Hierarchy)
					activeExplorer.SetRows()
				End If
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try

	End Sub

	''' <summary>
	''' Same sequence as SelectChildren with the parent members included, but without the wait
	''' cursor.
	''' </summary>
	Sub SelectChildrenIncludingParentMember()
		Try
			Dim activeExplorer As DimensionMemberContainer
			Dim ods As OLAPData
			Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
			ods = selectedReport.OlapDataContainer.Content.olapdata
			activeExplorer = _frmProject._DimensionManager.ActiveExplorer

			If Not ods.DimensionList.ExistsDimension(activeExplorer.Dimension, activeExplorer.Hierarchy) And Not activeExplorer.IsDirty Then Exit Sub

			If activeExplorer.Dimension = "Measures" Then
				MessageBox.Show("You are not allowed to perform this action when the 'Measures' dimension is selected.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Exit Sub
			End If

			'IF MANUAL QUERY IS TRUE => CONVERT!!!
			If ods.UserMDX Then
				If ApplicationHelper.ConvertManualQuery(ods) Then
					ods.UserMDX = False
					selectedReport.OlapDataContainer.Content.GetOLAPData()
				Else
					Exit Sub
				End If
			End If

			If Not activeExplorer Is Nothing Then
				ods = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
				SelectChildrenImpl(ods, ods, activeExplorer.Dimension, activeExplorer.Hierarchy, True)
				activeExplorer.IsDirty = False
				activeExplorer.Refresh()
				_frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.GetOLAPData()
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

#End Region

#Region "Levels"

	''' <summary>
	''' Works like KeepChildren, taking the report's data as first argument and the explorer's data
	''' as second, but leaves the report's dimension in place before rebuilding the explorer rows.
	''' </summary>
	Sub KeepMembersInCurrentLevel()
		Try
			Dim activeExplorer As DimensionMemberContainer = _frmProject._DimensionManager.ActiveExplorer
			If Not activeExplorer Is Nothing Then
				If activeExplorer.Dimension = "Measures" Then
					MessageBox.Show("You are not allowed to perform this action when the 'Measures' dimension is selected.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Else
					Dim odMembers As OLAPData = activeExplorer.OLAPData
					Dim odChange As OLAPData = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
					SelectMembersInCurrentLevelImpl(odChange, odMembers, activeExplorer.Dimension, activeExplorer.Hierarchy)
					activeExplorer.SetRows()
				End If
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' Only the active explorer's data is changed here; the text passed along is the caption for
	''' that level operation.
	''' </summary>
	Sub KeepMembersInLevel()
		Try
			Dim activeExplorer As DimensionMemberContainer = _frmProject._DimensionManager.ActiveExplorer
			If activeExplorer Is Nothing Then Exit Sub

			If activeExplorer.Dimension = "Measures" Then
				MessageBox.Show("You are not allowed to perform this action when the 'Measures' dimension is selected.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Exit Sub
			End If

			SelectMembersInLevelImpl(activeExplorer.OLAPData, "Keep Members In Level(s)")
			activeExplorer.SetRows()
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	Sub SelectMembersInLevel()
		Try
			Dim activeExplorer As DimensionMemberContainer
			Dim ods As OLAPData
			Dim selectedReport As Report = _frmProject.reportContainer.SelectedReport
			ods = selectedReport.OlapDataContainer.Content.olapdata

			'IF MANUAL QUERY IS TRUE => CONVERT!!!
			If ods.UserMDX Then
				If ApplicationHelper.ConvertManualQuery(ods) Then
					ods.UserMDX = False
					selectedReport.OlapDataContainer.Content.GetOLAPData()
				Else
					Exit Sub
				End If
			End If

			activeExplorer = _frmProject._DimensionManager.ActiveExplorer
			If Not activeExplorer Is Nothing Then
				If activeExplorer.Dimension = "Measures" Then
					MessageBox.Show("You are not allowed to perform this action when the 'Measures' dimension is selected.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Else
					' The report's data is read again after any conversion, then the level
					' selection is applied to it and the explorer's pending selection is cleared.
					ods = _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.olapdata
					SelectMembersInLevelImpl(ods, "Select Members In Level(s)")
					activeExplorer.IsDirty = False
					activeExplorer.Refresh()
				End If
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' Returns level names in the order the metadata recordset yields them. Any failure is rethrown
	''' as a new Exception carrying the same message with the original as inner exception.
	''' </summary>
	Private Function GetLevels(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String, ByVal hierarchy As String) As ArrayList
		Dim lvls As New ArrayList
		Dim rs As Recordset
		Dim level As String

		Try
			' The shared metadata helper is pointed at the project's connection before each
			' lookup, so it queries the same source as the open project.
			OLAPMetaData.ConnectionObj = _frmProject.GetOlapData().Conn
			' An empty hierarchy selects the overload without a hierarchy argument. A Nothing
			' hierarchy makes Length throw, and that error is wrapped by the handler below.
			If hierarchy.Length = 0 Then
				rs = OLAPMetaData.GetLevels(server, database, cube, dimension, Nothing)
			Else
				rs = OLAPMetaData.GetLevels(server, database, cube, dimension, hierarchy, Nothing)
			End If

			Do While Not rs.EOF
				level = CStr(rs.Fields("LEVEL_NAME").Value)
				lvls.Add(level)
				rs.MoveNext()
			Loop
			rs.Close()
			Return lvls
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

#End Region

#End Region

End Class
