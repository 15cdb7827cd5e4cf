' Handles the project form's interface events: removing and changing dimensions, the filter
' slider, the suppress-empty settings, tab and report selection, searching and the start helper.
' Most handlers take the selected report from reportContainer and find its RelationCollection in
' _relations to reach its dimension manager. They then update the report's OLAPData flags and set
' _bIsDirty. Panel visibility is split into Enabled and Visible properties whose setters call the
' Impl methods. When CubeBrowser or LayoutManagerVisibleImpl hides its own panel, it turns the
' other panel on. The Window and Add Selection To Report menus are rebuilt from reportContainer's
' reports and are tied to those reports only by caption text.
Option Explicit On

Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Data
Imports adodb
Imports adomd
Imports C1.C1PrintDocument
Imports C1.Win.C1Chart
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports System.Text
Imports System.Web
Imports ex = Microsoft.Office.Interop.Excel
Imports Microsoft.Vbe.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Win32
Imports C1.C1Excel
Imports Brinolin.OLAP.Controls
Imports Brinolin.OLAP.Office.Excel
Imports Brinolin.XML.Helper
Imports Brinolin.GUI.Helper

Partial Public Class frmProject
	Inherits System.Windows.Forms.Form

#Region " GUI Events "

#Region " Dimension Events "
	''' <summary>
	''' Runs when the layout manager drops a dimension from an axis. It removes that dimension from
	''' the selected item's OLAPData, flags the data as changed, then refreshes the matching entry
	''' in the report's dimension manager so the GUI shows the removal.
	''' </summary>
	Private Sub _layoutManager_dragPanelRemoved(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.LayoutManagerEventArgs) Handles _layoutManager.DimensionRemoved
		Try
			Dim odata As OLAPData = CType(reportContainer.SelectedReport.OlapDataContainer.Content.selecteditem.OLAPData, OLAPData)
			Dim axistype As DimensionContainer.DimensionType
			' axistype is only worked out here and is not read again in this method.
			If e.Axis = OLAPConstants.Axis.Column Then
				axistype = DimensionContainer.DimensionType.Col
			ElseIf e.Axis = OLAPConstants.Axis.Row Then
				axistype = DimensionContainer.DimensionType.Row
			End If

			' Remove dimension
			odata.UserMDX = False

			' Only the right button passes True as the third argument of Remove. The left button
			' and any other button both pass False.
			If e.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
				' Remove dimension and all hierarchies
				odata.DimensionList.Remove(e.Dimension, e.Hierarchy, False)
			ElseIf e.MouseButtons = System.Windows.Forms.MouseButtons.Right Then
				' Remove dimension with or without hierarchies
				odata.DimensionList.Remove(e.Dimension, e.Hierarchy, True)
			Else
				odata.DimensionList.Remove(e.Dimension, e.Hierarchy, False)
			End If

			' Set dirtyflag to true
			reportContainer.SelectedReport.OlapDataContainer.Content.olapdata.Dirtyflag = True
			_bIsDirty = True

			'REFRESH THE DIMENSION MANAGER
			'----------------------------------------
			Dim axes As RelationCollection = _relations.FindRelationCollection(reportContainer.SelectedReport)
			' A report with no relation collection has no dimension manager, so the removal stands
			' without a GUI refresh. The same applies when the manager does not hold this
			' dimension and hierarchy pair.
			If Not axes Is Nothing Then
				Dim dimension As DimensionMemberContainer = _
					axes.DimensionManager.GetDimension(e.Dimension, e.Hierarchy)

				'IF LEVELCONTAINER IS NOT IMPORTANT, THEN UPDATE GUI!
				'---------------------------------------------------
				If Not dimension Is Nothing Then
					dimension.Refresh()
				End If

			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' Each click on this view toggles the main form's explorer panel on mouse down. The new state
	''' is not kept here; it is read back from Main._frmMain.
	''' </summary>
	Private Sub vwOLAPBrowser_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vwOLAPBrowser.MouseDown
		Try
			Main._frmMain.Explorer = Not Main._frmMain.Explorer
			_bIsDirty = True
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	Private Sub vwCubeBrowser_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vwCubeBrowser.MouseDown
		Try
			' Layout is suspended for the toggle and resumed in Finally, so it resumes even when
			' the toggle throws.
			Me.SuspendLayout()
			Main._frmMain.DatabaseExplorer = Not Main._frmMain.DatabaseExplorer
			_bIsDirty = True
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		Finally
			Me.ResumeLayout(True)
		End Try
	End Sub

	Private Sub vwLayoutManager_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vwLayoutManager.MouseDown
		Try
			Main._frmMain.LayoutManager = Not Main._frmMain.LayoutManager
			_bIsDirty = True
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	Private Sub vwFilterSlider_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vwFilterSlider.MouseDown
		Try
			Main._frmMain.Tools = Not Main._frmMain.Tools
			' The field is read back from pnlHelper rather than from the toggled value, so
			' _bToolsVisible matches what the panel actually shows.
			_bToolsVisible = pnlHelper.Visible

			' Task frames depend on the selected report's content type, so they are reset only
			' when a report is selected.
			If Not reportContainer.SelectedReport Is Nothing Then
				SetTaskFrames(reportContainer.SelectedReport.OlapDataContainer.OLAPContent)
			End If

			_bIsDirty = True
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' Runs when the dimension manager reports a change. It first ends any pending writeback on
	''' spreadsheet and chart content, then marks the data dirty and refreshes the content.
	''' </summary>
	Private Sub DimensionManager_DimensionChanged(ByVal sender As System.Object, ByVal e As Brinolin.GUI.OLAPControls.DimensionChangedEventArgs) Handles _DimensionManager.DimensionChanged
		Try
			' GET CURRENT ODATA OBJECT
			'----------------------------------------
			Dim odata As OLAPData = GetOlapData()

			' IF CONTENT IS A GRID OR CHART, THEN STOP WRITEBACK
			'----------------------------------------------------
			Select Case reportContainer.SelectedReport.OlapDataContainer.OLAPContent
				Case OLAPConstants.OLAPContent.Spreadsheet, OLAPConstants.OLAPContent.Chart
					' EndWriteBack(False) is called only when GetBeginWriteBack reports an open
					' writeback, so nothing is ended when none is active.
					If CBool(reportContainer.SelectedReport.OlapDataContainer.Content.GetBeginWriteBack()) = True Then
						' STOP WRITEBACK JUST TO BE SURE
						reportContainer.SelectedReport.OlapDataContainer.Content.EndWriteBack(False)
					End If
			End Select

			' SET DIRTYFLAG TO TRUE
			'----------------------------------------
			Select Case reportContainer.SelectedReport.OlapDataContainer.OLAPContent
				Case OLAPConstants.OLAPContent.Spreadsheet, OLAPConstants.OLAPContent.Chart, OLAPConstants.OLAPContent.Gauge, OLAPConstants.OLAPContent.ClusterChart, OLAPConstants.OLAPContent.Pivot
					' The refresh runs only on the change of DirtyFlag from False to True. A
					' second dimension change while the flag is still set does not refresh again.
					If odata.DirtyFlag = False Then
						odata.DirtyFlag = True
						reportContainer.SelectedReport.OlapDataContainer.Content.Refresh()
					End If
			End Select

			'SET ISDIRTY FLAG TO TRUE
			'----------------------------------------
			_bIsDirty = True

		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try

	End Sub
	''' <summary>
	''' Enabled gates Visible. When disabled, the panel is hidden whatever DimensionsVisible holds.
	''' When enabled again, the stored visible wish is applied. Example: DimensionsVisible = True
	''' while disabled only stores True; a later DimensionsEnabled = True then shows the panel.
	''' </summary>
	Public Property DimensionsEnabled() As Boolean
		Get
			Return _bDimensionsEnabled
		End Get
		Set(ByVal Value As Boolean)
			_bDimensionsEnabled = Value

			If Value = True Then
				DimensionsVisibleImpl(_bDimensionsVisible)
			Else
				DimensionsVisibleImpl(Value)
			End If
		End Set
	End Property
	Public Property DimensionsVisible() As Boolean
		Get
			Return _bDimensionsVisible
		End Get
		Set(ByVal Value As Boolean)
			' The wish is always stored, even while disabled, so re-enabling can restore it.
			_bDimensionsVisible = Value

			If DimensionsEnabled = True Then
				DimensionsVisibleImpl(Value)
			End If
		End Set
	End Property

	Public Sub DimensionsVisibleImpl(ByVal visible As Boolean)
		Try
			pnlDimensions.Visible = visible
		Catch ex As Exception
			' Failures are rethrown as ApplicationException with the original as inner exception,
			' so callers see the same message.
			Throw New ApplicationException(ex.Message, ex)
		End Try
	End Sub
#End Region
	''' <summary>
	''' Same gating as DimensionsEnabled, applied to the layout manager panel through
	''' LayoutManagerVisibleImpl.
	''' </summary>
	Public Property LayoutManagerEnabled() As Boolean
		Get
			Return _bLayoutManagerEnabled
		End Get
		Set(ByVal Value As Boolean)
			_bLayoutManagerEnabled = Value

			If Value = True Then
				LayoutManagerVisibleImpl(_bLayoutManagerVisible)
			Else
				LayoutManagerVisibleImpl(Value)
			End If
		End Set
	End Property
	''' <summary>
	''' Unlike the other panels, Tools has no Enabled gate; setting it applies the value to
	''' pnlHelper at once.
	''' </summary>
	Public Property ToolsVisible() As Boolean
		Get
			Return _bToolsVisible
		End Get
		Set(ByVal Value As Boolean)
			_bToolsVisible = Value
			ToolsImpl(Value)

		End Set
	End Property
	Public Sub ToolsImpl(ByVal value As Boolean)
		pnlHelper.Visible = value

	End Sub
	Public Property LayoutManagerVisible() As Boolean
		Get
			Return _bLayoutManagerVisible
		End Get
		Set(ByVal Value As Boolean)
			_bLayoutManagerVisible = Value

			If LayoutManagerEnabled = True Then
				LayoutManagerVisibleImpl(Value)
			End If
		End Set
	End Property
	''' <summary>
	''' Showing docks pnlTop to the top and lets pnlReport fill the rest. Hiding forces CubeBrowser
	''' on and lets pnlTop fill the form, so the space is not left empty. Any exception, including
	''' from SetSplitterVisibility, is swallowed.
	''' </summary>
	Private Sub LayoutManagerVisibleImpl(ByVal visible As Boolean)
		Try
			pnlReport.Visible = visible

			If visible = True Then
				pnlTop.Dock = DockStyle.Top
				pnlReport.Dock = DockStyle.Fill
			Else
				CubeBrowser = True
				pnlTop.Dock = DockStyle.Fill
			End If


			' The main form recomputes its splitters after every change here, since the set of
			' visible panels has changed.
			Main._frmMain.SetSplitterVisibility()
		Catch
		End Try
	End Sub
	''' <summary>
	''' Builds a comma-separated list of the unique names of the members at the first position of
	''' axis 1. Example: members A and B give "A,B". The trailing comma is dropped by the Remove
	''' call. With no members, Length - 1 is -1, and that Remove throws and is rethrown wrapped.
	''' </summary>
	Private Function GetTuple(ByVal cs As ADOMD.Cellset) As Object
		Try
			Dim s As New System.Text.StringBuilder
			For Each memb As ADOMD.Member In cs.Axes(1).Positions(0).Members
				s.Append(memb.UniqueName)
				s.Append(",")
			Next
			s = s.Remove(s.Length - 1, 1)
			Return s.ToString

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

#Region " OLAP Events "

	''' <summary>
	''' Copies the filter slider's settings into the selected report's OLAPData. This applies only
	''' for spreadsheet, chart, pivot and crosstab content; other content types and a missing report
	''' are left alone.
	''' </summary>
	Public Sub OlapFilterSlider_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim bIsDefault As Boolean = True
		Try
			If Not reportContainer.SelectedReport Is Nothing Then
				Select Case reportContainer.SelectedReport.OlapDataContainer.OLAPContent
					Case OLAPConstants.OLAPContent.Spreadsheet, OLAPConstants.OLAPContent.Chart, OLAPConstants.OLAPContent.Pivot, OLAPConstants.OLAPContent.Crosstab
						Dim odata As OLAPData = CType(reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData, OLAPData)
						' The combo text is parsed as a FilterMode name after stripping spaces.
						' For example, an item "Top Count" becomes "TopCount". Text that matches
						' no member makes Enum.Parse throw, and that is reported through
						' HandleException.
						Dim fildervalue As Brinolin.OLAP.Constants.OLAPConstants.FilterMode = _
							CType([Enum].Parse(GetType(Brinolin.OLAP.Constants.OLAPConstants.FilterMode), _
							Convert.ToString(olapFilterSlider.FilterTypes.SelectedItem).Replace(" ", "")), Brinolin.OLAP.Constants.OLAPConstants.FilterMode)

						If Not odata.FilterType = OLAPData.FilterMode.None Then
							bIsDefault = False
						End If

						' Only when the data had no filter before and a real filter is now chosen
						' is the tuple reset to the default measure. The slider is updated to
						' match, so an existing filter keeps its tuple.
						If bIsDefault And Not fildervalue = Brinolin.OLAP.Constants.OLAPConstants.FilterMode.None Then
							odata.FilterTuple = "[Measures].DefaultMember"
							olapFilterSlider.FilterTuple = odata.FilterTuple
						End If
						' A tuple without "Measures" in it gets the default measure as its filter
						' measure.
						If odata.FilterTuple.IndexOf("Measures") < 0 Then
							odata.FilterMeasure = "[Measures].DefaultMember"
						End If

						Dim val As Double
						Select Case fildervalue
							' Count filters are rounded to whole numbers. Math.Round uses banker's
							' rounding, so a slider value of 12.6 gives 13 and 12.5 gives 12.
							' Value filters keep four decimals, so 3.14159 becomes 3.1416.
							Case OLAPConstants.FilterMode.TopCount, OLAPConstants.FilterMode.BottomCount
								val = ClientHelper.ParseDouble(olapFilterSlider.Slider.GetSliderMinValue(), System.Globalization.NumberStyles.Float)
								odata.FilterLowerValue = Math.Round(val, 0)
							Case OLAPConstants.FilterMode.Above, OLAPConstants.FilterMode.Below, _
								OLAPConstants.FilterMode.None
								val = ClientHelper.ParseDouble(olapFilterSlider.Slider.GetSliderMinValue(), System.Globalization.NumberStyles.Float)
								odata.FilterLowerValue = Math.Round(val, 4)
							' Between is the only mode that also reads the slider's maximum into
							' FilterUpperValue. The other modes leave the upper value as it was.
							Case OLAPConstants.FilterMode.Between
								val = ClientHelper.ParseDouble(olapFilterSlider.Slider.GetSliderMinValue(), System.Globalization.NumberStyles.Float)
								Dim val1 As Double = ClientHelper.ParseDouble(olapFilterSlider.Slider.GetSliderMaxValue(), System.Globalization.NumberStyles.Float)
								odata.FilterLowerValue = Math.Round(val, 4)
								odata.FilterUpperValue = Math.Round(val1, 4)
						End Select

						' FilterType is written last, after the values it governs.
						odata.FilterType = fildervalue
						_bIsDirty = True
				End Select
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

#End Region

#Region "Supress Empty Events"
	''' <summary>
	''' Copies the layout manager's suppress-empty choices for rows and columns into the selected
	''' report's data. It sets DirtyFlag so the changed data is marked for the content to pick up.
	''' It has no Handles clause here.
	''' </summary>
	Private Sub chkSuppressEmpty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

		Try
			' GET ODATA
			Dim odataContainer As OLAPData = CType(reportContainer.SelectedReport.OlapDataContainer.Content.OLAPData, OLAPData)
			' SET LAYOUT MANAGER PROPERTIES
			odataContainer.RemoveEmptyCols = layoutManagerContainer.RemoveEmptyCols
			odataContainer.RemoveEmptyRows = layoutManagerContainer.RemoveEmptyRows
			odataContainer.DirtyFlag = True

			_bIsDirty = True

		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub
#End Region


#End Region
#Region " GUI Events (OLD) "
	''' <summary>
	''' On a tab switch, every report is hidden and only the reports related to the new tab are
	''' shown. The tab's remembered report, or else its first report, becomes selected. A tab with
	''' no reports disables the GUI, clears the selection, hides the intelli-chart and disables the
	''' menus. Errors are rethrown wrapped rather than handled here.
	''' </summary>
	Private Sub tabSheets_SelectedTabChanged(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.SelectedTabChangeEventArgs) Handles tabSheets.SelectedTabChanged

		Dim bClose As Boolean = False

		Try
			_tabPage = e.Tabpage

			'SET IMAGE

			If Not Main._frmMain Is Nothing Then
				If Not Main._frmMain._frmProject Is Nothing Then
					' In presentation mode, the container background is replaced with the image
					' registered for the tab's caption. Nothing changes if either the registration
					' or the image load yields Nothing.
					If Main._frmMain.IsInPresentationMode Then
						Dim presentationImage As PresentationImage = GetPresentationImage(tabSheets.GetSelectedTabpage.Text)
						If Not presentationImage Is Nothing Then
							Dim image As Image = GetImage(presentationImage.imagePath, True)
							If Not image Is Nothing Then
								reportContainer.BackgroundImage = image
							End If
						End If
					End If
				End If
			End If

			' Get Reports
			'------------------------------------
			Dim relations As ArrayList = _relations.FindRelationCollections(e.Tabpage)

			' Hide all Sheets
			'------------------------------------
			Dim reports As ArrayList = reportContainer.GetReports()
			For Each rep As Report In reports
				rep.Visible = False
			Next

			'shows only the reports that belongs to the selected tab
			'---------------------------------------------------------
			For Each relation As RelationCollection In relations
				relation.Report.Visible = True
			Next

			If relations.Count <> 0 Then
				SetGUI(True)
				' Get selected report from the collection of axes and
				' show it on the reportcontainer.
				'------------------------------------------------------
				Dim selectedReport As Report = _relations.GetSelectedReport(e.Tabpage)


				If Not selectedReport Is Nothing Then
					reportContainer.SelectedReport = selectedReport
				Else ' Get First Chart
					reportContainer.SelectedReport = CType(relations(0), RelationCollection).Report
				End If

				reportContainer.SelectedReport.Visible = True

				' Refresh the layout to show the selected
				'report properly on the screen.
				reportContainer.LayoutType = reportContainer.LayoutType

				' Show the intelliChart form if necessary
				'---------------------------------------------------------

				Main._frmMain.IntelliChart = _bIntelliChartVisible
			Else

				' Disable gui
				'----------------------------------------------------------
				SetGUI(False)

				' Clear Selected report
				'----------------------------------------------------------
				reportContainer.SelectedReport = Nothing

				' Close the intelliChart form if it exists
				'---------------------------------------------------------
				If Not Main._frmMain Is Nothing Then
					If Not Main._frmMain._frmProject Is Nothing Then
						If Not usrfrmIntelliChart Is Nothing Then
							' A released intelli-chart is a standalone form and is hidden
							' directly. Otherwise it sits in pnlIntelliChart, and the panel is
							' hidden instead.
							If usrfrmIntelliChart.GetReleased Then
								usrfrmIntelliChart.Visible = False
							Else
								Main._frmMain._frmProject.pnlIntelliChart.Visible = False
							End If
						End If
					End If
				End If

				'Disable the menus
				'----------------------------------------------------------
				DisableMenus()
			End If

			' Refresh the toolbar
			'----------------------------------------------
			Try
				' Toolbar refresh failures are swallowed so they cannot undo the tab switch that
				' already happened.
				If Not Main._frmMain Is Nothing Then
					Main._frmMain.RefreshToolbar()
				End If
			Catch ex As Exception
			End Try

			_bIsDirty = True

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try

	End Sub

	''' <summary>
	''' Maps the search panel's mode text to a SearchMode and searches the active explorer of the
	''' selected report's dimension manager. Without an active explorer the user gets a message
	''' instead.
	''' </summary>
	Private Sub SearchPanel_SearchEvent(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.SearchEventArgs) Handles searchPanel.SearchEvent
		Try
			If Main._frmMain.ExistsReport Then
				Dim axes As RelationCollection = _relations.FindRelationCollection(reportContainer.SelectedReport)
				Dim _DimensionManager As Brinolin.GUI.OLAPControls.DimensionManager = axes.DimensionManager

				If Not _DimensionManager.ActiveExplorer Is Nothing Then
					' Search for first occurence of
					' Convert string to CONSTANT
					Dim searchMode As Constant.SearchMode

					' The mode texts are matched exactly. Any other text leaves searchMode at its
					' default value.
					If e.SearchType = "Starts With" Then
						searchMode = Constant.SearchMode.Left
					ElseIf e.SearchType = "Ends With" Then
						searchMode = Constant.SearchMode.Right
					ElseIf e.SearchType = "Contains" Then
						searchMode = Constant.SearchMode.Instr
					End If

					_DimensionManager.ActiveExplorer.Search(e.SearchText, searchMode, e.ClearSearch)
					_bIsDirty = True
				Else
					MessageBox.Show("A dimension must be selected first before searching.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
			End If
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' Forwards each start-helper action to the browser or the main form. Actions not listed are
	''' ignored.
	''' </summary>
	Private Sub ClaudiaWinHelper_Clicked(ByVal sender As Object, ByVal e As Brinolin.GUI.OLAPControls.HelperEventArgs) Handles ClaudiaWinHelper.Clicked

		' Check which item is clicked
		'----------------------------------------
		Try
			Select Case e.Action
				Case HelperEventArgs.ActionType.ConnectToServer
					olapBrowser.ConnectExt()
				Case HelperEventArgs.ActionType.CreateReport
					Main._frmMain.NewSpreadsheet()
				Case HelperEventArgs.ActionType.OpenProject
					Main._frmMain.OpenProject()
				Case HelperEventArgs.ActionType.WatchEducationMovie
					Main._frmMain.EducationMovie()
			End Select
		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try

	End Sub

	''' <summary>
	''' Before a report is deleted, its related managers and the report itself are hidden. Every
	''' form-level reference that may point at its controls or data is cleared, and its cube node in
	''' the OLAP browser is collapsed.
	''' </summary>
	Private Sub ReportContainer_ReportBeforeDeleted(ByVal sender As System.Object, ByVal e As Brinolin.GUI.OLAPControls.ReportEventArgs) Handles reportContainer.ReportBeforeDeleted
		Try
			Dim relation As RelationCollection = _relations.FindRelationCollection(e.OLAPDataConsumer)
			If Not relation Is Nothing Then
				relation.LayoutManager.Visible = False
				relation.ColorSlider.Visible = False
				relation.DimensionManager.Visible = False
				relation.Report.Visible = False

				_layoutManager = Nothing
				_DimensionManager = Nothing
				_od = Nothing
				_olapChart = Nothing
				_olapGrid = Nothing
				_olapGauge = Nothing
				_perspectiveChart = Nothing
				olapdataConsumer = Nothing
				' Collapse cube
				Dim server As String = CType(relation.Report.OlapDataContainer.Content.olapdata.Server, String)
				Dim database As String = CType(relation.Report.OlapDataContainer.Content.olapdata.database, String)
				Dim cube As String = CType(relation.Report.OlapDataContainer.Content.olapdata.cube, String)

				' The cube node is found by server, database and cube names read from the report's
				' data. If it is not in the browser, nothing is collapsed.
				Dim cubeNode As OLAPNode = olapBrowser.GetCube(server, database, cube)
				If Not cubeNode Is Nothing Then
					cubeNode.Collapse()
				End If
			End If

			_bIsDirty = True

		Catch ex As Exception
			ClientHelper.HandleException(ex)
		End Try

	End Sub
#End Region

#Region " GUI Routines (OLD) "
	''' <summary>
	''' Returns True when any report's relation collection belongs to the selected tab. Every report
	''' is checked, with no early exit.
	''' </summary>
	Private Function ReportExists() As Boolean
		Dim retVal As Boolean = False
		Try
			' Check to see if the any report exists.
			'--------------------------------------------------------
			Dim reports As ArrayList = reportContainer.GetReports()

			Dim axes As RelationCollection
			For Each report As Report In reports
				axes = _relations.FindRelationCollection(report)

				If Not axes Is Nothing AndAlso axes.Tabpage Is tabSheets.GetSelectedTabpage Then
					retVal = True
				End If
			Next
			Return retVal
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try

	End Function

	Private Sub ClearWindowMenu()
		Try
			If Not Main._frmMain Is Nothing Then
				' FindMainMenuItem's result is used directly, so the Window item is expected to
				' exist whenever the main form does.
				Dim m As OLAPMenuitem = Main._frmMain.FindMainMenuItem("&Window")
				m.MenuItems.Clear()
			End If
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub
	''' <summary>
	''' Rebuilds the Window menu with one item per report, across all tabs, each captioned with the
	''' report text. Content types other than the four listed get no image. The menu is disabled
	''' when there are no reports.
	''' </summary>
	Public Sub CreateWindowMenu()

		Try
			ClearWindowMenu()

			Dim window As OLAPMenuitem = Main._frmMain.FindMainMenuItem("&Window")

			' Fill the window menu with all the reports 
			' of the current tabsheet
			'-------------------------------------------------
			Dim reports As ArrayList = reportContainer.GetReports()

			Dim cm As OLAPMenuitem
			For Each rpt As Report In reports
				cm = New OLAPMenuitem(rpt.Text, True)
				cm.DrawRightImage = True

				' Set Image
				'---------------------------------------------------
				Select Case rpt.OlapDataContainer.OLAPContent
					Case OLAPConstants.OLAPContent.Chart
						cm.Image = Main._frmMain.imgList.Images(39)
					Case OLAPConstants.OLAPContent.Pivot
						cm.Image = Main._frmMain.imgList.Images(48)
					Case OLAPConstants.OLAPContent.ClusterChart
						cm.Image = Main._frmMain.imgList.Images(61)
					Case OLAPConstants.OLAPContent.Spreadsheet
						cm.Image = Main._frmMain.imgList.Images(38)
				End Select

				'Add Menu Item
				'-----------------------------------------------
				window.MenuItems.Add(cm)
				' New handlers are attached to each fresh item. The old items were removed by
				' ClearWindowMenu first, so each report appears once per rebuild.
				AddHandler cm.Click, AddressOf WindowMenuItem_Click

				AddHandler cm.CheckedEvent, AddressOf WindowMenuItem_CheckedEvent
			Next

			If reports.Count = 0 Then
				window.Enabled = False
			Else
				window.Enabled = True
			End If

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try

	End Sub

	''' <summary>
	''' Fills Report > Add Selection To Report with one item per report. The item's caption is
	''' the report name that AddSelectionToReport looks up.
	''' </summary>
	Public Sub AddReportToMenuItem()
		Try
			Dim entry As OLAPMenuitem = Main._frmMain._mnuItemAddSelectionToReport
			' Clearing first makes each call replace the list instead of adding to it, so deleted
			' reports do not linger in the menu.
			entry.MenuItems.Clear()
			For Each rpt As Report In reportContainer.GetReports()
				Dim item As New OLAPMenuitem(rpt.Text, True)
				AddHandler item.Click, AddressOf Main._frmMain.AddSelectionToReport
				entry.MenuItems.Add(item)
			Next
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub

	''' <summary>
	''' Ticks the Window item whose caption finds the selected report. The report is found by
	''' caption through FindReport, so reports sharing a caption resolve to whichever one FindReport
	''' returns.
	''' </summary>
	Private Sub WindowMenuItem_CheckedEvent(ByVal sender As Object, ByVal e As Brinolin.GUI.Controls.CheckedEventArgs)
		Try
			Dim m As OLAPMenuitem = CType(sender, OLAPMenuitem)
			Dim rpt As Report = reportContainer.FindReport(CType(m, MenuItem).Text)
			If rpt Is reportContainer.SelectedReport Then
				e.Checked = True
			Else
				e.Checked = False
			End If
		Catch ex As Exception
			Throw New ApplicationException(ex.Message, ex)
		End Try
	End Sub

	''' <summary>
	''' Moves to the tab that owns the clicked report, then selects the report and brings it to the
	''' front. The report is assigned after the tab, so it replaces whatever report the tab switch
	''' selected.
	''' </summary>
	Private Sub WindowMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)

		Dim reports As New ArrayList
		Try
			Dim m As OLAPMenuitem = CType(sender, OLAPMenuitem)
			Dim rpt As Report = reportContainer.FindReport(CType(m, MenuItem).Text)
			Dim relations As RelationCollection = _relations.FindRelationCollection(rpt)

			tabSheets.SelectTabpage(relations.Tabpage)
			reportContainer.SelectedReport = rpt
			rpt.BringToFront()

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try

	End Sub

	''' <summary>
	''' The getter reports pnlTop's visibility. Showing the panel docks it to the top. Hiding it
	''' sets LayoutManager to True rather than leaving both areas hidden.
	''' </summary>
	Public Property CubeBrowser() As Boolean
		Get
			Return pnlTop.Visible
		End Get
		Set(ByVal Value As Boolean)
			pnlTop.Visible = Value
			If Value Then
				pnlTop.Dock = DockStyle.Top
			Else
				LayoutManager = True
			End If
		End Set
	End Property
#End Region


End Class
