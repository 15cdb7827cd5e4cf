' Hosts an OLAP data container under a title bar so that it behaves like a small window inside a
' ReportContainer. Mouse handlers on the control and its title bar handle selection, moving by
' drag, resizing from the edges, minimize, maximize, restore and delete. In table layout, reports
' that share the same Top form a row, and height and state changes spread to the whole row before
' the container repositions everything. Each DataRetrieved from the hosted container can add a
' copy of the data to an undo/redo list, which Undo, Redo and UndoRedoToStep read back. Other
' events from the hosted container are raised again, wrapped in ReportEventArgs that name this
' report.
Option Explicit On

Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.General.Attributes
Imports Brinolin.Olap.Data
Imports Microsoft.Office.Interop.Owc11
Imports Brinolin.XML.Helper
Imports Brinolin.OLAP.Statistics
Imports Brinolin.GUI.Helper
Imports Brinolin.OLAP.Constants.OLAPConstants

Namespace GUI.OLAPControls
	''' <summary>
	''' Act as the container for OLAP spreadsheets, OLAP charts etc 
	''' </summary>
	''' <remarks>A combination of a forms titlebar and a region for OLAP data.</remarks>
	<HistoryAttribute("John Smith", "2003-07-01", "First version"), _
	ObjectiveAttribute("Act as the container for OLAP spreadsheets, OLAP charts etc")> _
	Public Class Report
		Inherits System.Windows.Forms.UserControl

		''' <summary>
		''' Builds the report for the given container with a 300 by 200 restore size. The starting
		''' fractions divide that size by the container's current size, so the container must
		''' already have its dimensions.
		''' </summary>
		Public Sub New(ByVal reportContainer As ReportContainer)
			MyBase.New()

			'This call is required by the Windows Form Designer.
			Try
				Try
					InitializeComponent()
					_container = reportContainer

					'Add any initialization after the InitializeComponent() call
					pnlTitleBar.Report = Me
					AllowDrop = False
					_bResize = False
					_iRestoreHeight = 200
					_iRestoreWidth = 300

					' With a container 800 high and 1200 wide, both fractions start at 0.25, from
					' 200/800 and 300/1200.
					_dblHeightInPercent = CDbl(_iRestoreHeight) / CDbl(_container.Height)
					_dblWidthInPercent = CDbl(_iRestoreWidth) / CDbl(_container.Width)

					' ReportName reads Text, so both the stored name and Text keep whatever text
					' InitializeComponent set.
					_sReportName = ReportName
					Me.Text = ReportName
					_undoredoList = New UndoRedoList
					_sNotes = String.Empty
					' The note font starts as the control's own font, and the ReportNote* setters
					' build each new font from it.
					_fntNotes = Me.Font
					_bDeleted = False
					_bAddToUndoRedoList = True
					Refresh()
				Catch ex As Exception
					' An inner failure disposes the half-built control before rethrowing. The
					' outer catch wraps the exception again, so callers receive the original
					' exception two levels deep.
					Dispose()
					Throw New Exception(ex.Message, ex)
				End Try
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
			End Try
		End Sub

		''' <summary>
		''' Most of these events are raised from handlers of the hosted OlapDataContainer.
		''' ReportSelected is also raised on every mouse press on the report or its title bar.
		''' </summary>
		Public Event OLAPDataContainerCreated(ByVal sender As Object, ByVal e As ReportEventArgs)
		Public Event ReportTitleChanged(ByVal sender As Object, ByVal e As ReportEventArgs)
		Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs)
		Public Event OLAPDataConsumerCreated(ByVal sender As Object, ByVal e As ReportEventArgs)
		Public Event ReportSelected(ByVal sender As Object, ByVal e As ReportEventArgs)
		Public Event OLAPDataConsumerSelected(ByVal sender As Object, ByVal e As ReportEventArgs)
		Public Event DataRetrieved(ByVal sender As Object, ByVal e As EventArgs)

		''' <summary>
		''' Minimized shrinks the report to its title bar, Maximized docks it to fill its parent,
		''' and Restored returns it to RestoreWidth by RestoreHeight.
		''' </summary>
		Public Enum ReportState
			Minimized
			Maximized
			Restored
		End Enum

		''' <summary>
		''' This is the lower width bound for both drag-resizing and the Resize handler.
		''' </summary>
		Private Const MIN_WIDTH As Integer = 100
		''' <summary>
		''' This is set by a press in the edge zone and cleared on mouse up. While it is true,
		''' MouseMove changes the size instead of only choosing the cursor.
		''' </summary>
		Private _bResize As Boolean
		Private _bDragging, _bSelected, _bDeleted, _bPrintChart As Boolean
		Friend _enmReportState As ReportState
		Private _bDragDropStarted As Boolean
		Private _sCondFormatter As String
		''' <summary>
		''' These hold the negated press point inside the title bar. MouseMove adds them to the
		''' mouse position so the report keeps the same grab point while it moves.
		''' </summary>
		Private _imousex, _imousey As Integer
		Private _sReportName As String
		Private _sNotes As String
		Private _fntNotes As Font
		Private _container As ReportContainer
		Friend _bUndoRedo As Boolean
		Private _iCurrentPosition As Integer
		Private _iRestoreWidth As Integer
		Private _iRestoreHeight As Integer
		''' <summary>
		''' These are fractions of the container's size, not percentages. They are recomputed after
		''' every accepted resize.
		''' </summary>
		Friend _dblHeightInPercent As Double
		Friend _dblWidthInPercent As Double
		''' <summary>
		''' In MouseDown this also marks the boundary 24 pixels from the title bar's right edge,
		''' between the minimize and maximize hot spots.
		''' </summary>
		Private Const _iMinimizedHeight As Integer = 24
		Private Const _iMinimizedWidth As Integer = 128
		''' <summary>
		''' This is the margin kept between a dragged report and its parent's edges.
		''' </summary>
		Private Const DISTANCE As Byte = 8
		Private _oSplitter As System.Windows.Forms.Splitter
		Friend _Data As ArrayList
		Private _enmOLAPContent As OLAPContent
		''' <summary>
		''' This holds copies of the OLAPData, one for each data retrieval recorded while
		''' AddToUndoRedoList is true.
		''' </summary>
		Private _undoredoList As UndoRedoList
		Private _undoredoItemSelected As Buffer
		Private _odSel As OLAPData
		Private _notes As frmReportNote
		Private _bAddToUndoRedoList As Boolean

		''' <summary>
		''' Left, Top, Width and Height redeclare the base members only to carry the Save attribute;
		''' they read and write the base values unchanged.
		''' </summary>
		<Save("Left", True)> Public Overloads Property Left() As Integer
			Get
				Return MyBase.Left
			End Get
			Set(ByVal Value As Integer)
				MyBase.Left = Value
			End Set
		End Property

		<Save("Top", True)> Public Overloads Property Top() As Integer
			Get
				Return MyBase.Top
			End Get
			Set(ByVal Value As Integer)
				MyBase.Top = Value
			End Set
		End Property

		<Save("Width", True)> Public Overloads Property Width() As Integer
			Get
				Return MyBase.Width
			End Get
			Set(ByVal Value As Integer)
				MyBase.Width = Value
			End Set
		End Property

		<Save("Height", True)> Public Overloads Property Height() As Integer
			Get
				Return MyBase.Height
			End Get
			Set(ByVal Value As Integer)
				MyBase.Height = Value
			End Set
		End Property

		''' <summary>
		''' The name shares its storage with Text, so renaming through SetTitle changes it too.
		''' </summary>
		<Save("Name", True)> Public Overloads Property ReportName() As String
			Get
				Return Text
			End Get
			Set(ByVal Value As String)
				Text = Value
			End Set
		End Property

		Public Property FontNotes() As Font
			Get
				Return _fntNotes
			End Get
			Set(ByVal Value As Font)
				_fntNotes = Value
			End Set
		End Property

		Public Function GetReportState() As ReportState
			Try
				Return _enmReportState
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			End Try
		End Function

		''' <summary>
		''' Setting this runs SetReportState, so an assigned value also re-applies the layout
		''' instead of only storing the field.
		''' </summary>
		<Save("ReportState", True)> Public Property MyReportState() As ReportState
			Set(ByVal Value As ReportState)
				SetReportState(Value)
			End Set
			Get
				Return _enmReportState
			End Get
		End Property

		Public Property AddToUndoRedoList() As Boolean
			Set(ByVal Value As Boolean)
				_bAddToUndoRedoList = Value
			End Set
			Get
				Return _bAddToUndoRedoList
			End Get
		End Property

		''' <summary>
		''' Minimizing or restoring in table layout gives every other report with the same Top the
		''' same height and state, then asks the container to reposition. Maximizing only docks this
		''' report. The state field is written after the layout and Refresh, so code that reads
		''' GetReportState during those steps still sees the previous state.
		''' </summary>
		Public Sub SetReportState(ByVal state As ReportState)
			Try
				If state = ReportState.Minimized Then
					Me.Dock = DockStyle.None
					' A title bar 20 high gives a minimized height of 24, which is also the floor
					' that the Resize handler enforces.
					Height = (pnlTitleBar.Height + 4)
					If _container.LayoutType = ReportContainer.LayoutMode.Table Then
						Dim oReport As Report
						For Each oReport In _container.GetReports
							If oReport IsNot Me Then
								If oReport.Top = Top Then
									' The sibling's field is set directly rather than through
									' SetReportState, so the sibling does not walk the row again.
									oReport._enmReportState = ReportState.Minimized
									oReport.Height = Height
									oReport.Refresh()
								End If
							End If
						Next
						_container.PositionReports()
					End If
				Else
					If state = ReportState.Maximized Then
						' A Fill-docked report covers its parent, and BringToFront lifts it above
						' the other reports. Fill docking also exempts it from the minimum sizes
						' in Report_Resize.
						Me.Dock = DockStyle.Fill
						Me.BringToFront()
					Else
						If state = ReportState.Restored Then
							Width = _iRestoreWidth
							Height = _iRestoreHeight
							Dock = DockStyle.None
							If _container.LayoutType = ReportContainer.LayoutMode.Table Then
								Dim oReport As Report
								For Each oReport In _container.GetReports()
									If oReport IsNot Me Then
										If oReport.Top = Top Then
											' Row siblings take this report's restore height but
											' keep their own width, and that size becomes their
											' new restore size.
											oReport.Height = _iRestoreHeight
											oReport._enmReportState = ReportState.Restored
											oReport._iRestoreHeight = oReport.Height
											oReport._iRestoreWidth = oReport.Width
											oReport.Refresh()
										End If
									End If
								Next
								_container.PositionReports()
							End If
						End If
					End If
				End If
				Refresh()
				_enmReportState = state

			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			End Try
		End Sub

		''' <summary>
		''' This is true from a title bar press left of the buttons until mouse up.
		''' </summary>
		Public ReadOnly Property Dragging() As Boolean
			Get
				Return _bDragging
			End Get
		End Property

		<Save("Content", True)> Public ReadOnly Property GetOLAPContent() As OLAPContent
			Get
				Return OlapDataContainer.OLAPContent
			End Get
		End Property

		<Save("Selected", True)> Property Selected() As Boolean
			Get
				Return _bSelected
			End Get

			Set(ByVal Value As Boolean)
				_bSelected = Value
			End Set
		End Property

		''' <summary>
		''' Clears the undo history, the selected step and the note, but leaves the note font and
		''' the layout unchanged.
		''' </summary>
		Public Sub Reset()
			Try
				_undoredoList.Reset()
				_undoredoItemSelected = Nothing
				_sNotes = String.Empty
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			End Try
		End Sub

		Public Property Deleted() As Boolean
			Get
				Return _bDeleted
			End Get

			Set(ByVal Value As Boolean)
				_bDeleted = Value
			End Set
		End Property

		Public ReadOnly Property CanRedo() As Boolean
			Get
				Return _undoredoList.CanRedo()
			End Get
		End Property

		<Save("Note", True)> Public Property Note() As String
			Get
				Return _sNotes
			End Get
			Set(ByVal Value As String)
				_sNotes = Value
			End Set
		End Property

		''' <summary>
		''' Font objects cannot be changed, so each note-font setter builds a new Font that keeps
		''' the other two attributes of the current one.
		''' </summary>
		<Save("ReportNoteFontSize", True)> Public Property ReportNoteSize() As Single
			Get
				Return _fntNotes.Size
			End Get
			Set(ByVal Value As Single)
				_fntNotes = New Font(FontNotes.Name, Value, FontNotes.Style)
			End Set
		End Property

		<Save("ReportNoteFontStyle", True)> Property ReportNoteFontStyle() As String
			Get
				Return _fntNotes.Style.ToString
			End Get
			Set(ByVal Value As String)
				' The style travels as enum names. For example, Style.ToString gives "Bold,
				' Italic", and Enum.Parse turns that back into both flags.
				_fntNotes = New Font(FontNotes.Name, FontNotes.Size, CType(System.Enum.Parse(GetType(FontStyle), Value), FontStyle))
			End Set
		End Property

		<Save("ReportNoteFontName", True)> Property ReportNoteFontName() As String
			Get
				Return _fntNotes.Name
			End Get
			Set(ByVal Value As String)
				_fntNotes = New Font(Value, FontNotes.Size, FontNotes.Style)
			End Set
		End Property

		''' <summary>
		''' Opens the note dialog modally for this report and disposes it after it closes. Errors go
		''' to HandleException instead of propagating.
		''' </summary>
		Public Sub ShowNotes()
			Try
				_notes = New frmReportNote(Me)
				_notes.ShowDialog()
				_notes.Dispose()
			Catch ex As Exception
				HandleException(ex)
			End Try
		End Sub

		Public ReadOnly Property CanUndo() As Boolean
			Get
				Return _undoredoList.CanUndo()
			End Get
		End Property

		''' <summary>
		''' Despite the name, this is a fraction; for example, 0.25 means a quarter of the
		''' container's height.
		''' </summary>
		<Save("HeightInPercent", True)> Property HeightInPercent() As Double
			Get
				Return _dblHeightInPercent
			End Get
			Set(ByVal Value As Double)
				_dblHeightInPercent = Value
			End Set
		End Property

		<Save("WidthInPercent", True)> Property WidthInPercent() As Double
			Get
				Return _dblWidthInPercent
			End Get
			Set(ByVal Value As Double)
				_dblWidthInPercent = Value
			End Set
		End Property

		<Save("RestoreWidth", True)> Property RestoreWidth() As Integer
			Get
				Return _iRestoreWidth
			End Get
			Set(ByVal Value As Integer)
				_iRestoreWidth = Value
			End Set
		End Property

		<Save("RestoreHeight", True)> Property RestoreHeight() As Integer
			Get
				Return _iRestoreHeight
			End Get
			Set(ByVal Value As Integer)
				_iRestoreHeight = Value
			End Set
		End Property

		''' <summary>
		''' Any exception from drawing is discarded, so painting never throws.
		''' </summary>
		<HistoryAttribute("John Smith", "2003-07-01", "First version"), _
		ObjectiveAttribute("Call procedures which makes control look like a form")> Private Sub Report_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
			Try
				DrawRectangle(e.Graphics)
			Catch

			Finally

			End Try
		End Sub

		<ObjectiveAttribute("Draw the form so that it gets a 3D look"), _
		HistoryAttribute("John Smith", "2003-07-01", "First version")> Private Sub DrawRectangle(ByVal oGraphics As Graphics)
			Try
				Dim oSize As Integer

				' White top and left lines with black bottom and right lines give a raised look.
				' The far lines sit at Width-1 and Height-1, the last visible pixel; for example,
				' x is 299 for a report 300 wide.
				oGraphics.Clear(Color.Gainsboro)
				oGraphics.DrawLine(Pens.White, 0, 0, 0, Me.Height)
				oGraphics.DrawLine(Pens.White, 0, 0, Me.Width, 0)
				oSize = Me.Width - 1
				oGraphics.DrawLine(Pens.Black, oSize, 0, oSize, Me.Height)
				oSize = Me.Height - 1
				oGraphics.DrawLine(Pens.Black, 0, oSize, Me.Width, oSize)

			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
			End Try
		End Sub

		''' <summary>
		''' Ends a resize or a drag. An accepted resize in Restored state updates the fractions and
		''' the restore size. In table layout it then gives every report in the same row the new
		''' height and fresh fractions before repositioning.
		''' </summary>
		<ObjectiveAttribute("Resize control if resizing has started"), _
		HistoryAttribute("John Smith", "2003-07-01", "First version")> Private Sub Report_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp, pnlTitleBar.MouseUp
			Try
				If _bResize Then
					If GetReportState() = ReportState.Restored Then
						_dblHeightInPercent = CDbl(Me.Height) / CDbl(_container.Height)
						_dblWidthInPercent = CDbl(Me.Width) / CDbl(_container.Width)

						' The restore size is the size accepted during the drag. The axis that
						' was not dragged keeps its current size.
						If Me.Cursor Is Cursors.SizeNS Then
							_iRestoreHeight = Me.Height
							_iRestoreWidth = Me.Width
						Else
							If Me.Cursor Is Cursors.SizeWE Then
								_iRestoreHeight = Me.Height
								_iRestoreWidth = Me.Width
							Else
								If Me.Cursor Is Cursors.SizeNWSE Then
									_iRestoreHeight = Me.Height
									_iRestoreWidth = Me.Width
								End If
							End If
						End If
						_bResize = False
						Me.Refresh()
						If _container.LayoutType = ReportContainer.LayoutMode.Table Then
							Dim oReport As Report
							Me.BringToFront()
							For Each oReport In _container.Reports
								If oReport IsNot Me Then
									If oReport.Top = Me.Top Then
										oReport.Height = Me.Height

										' Row siblings get their fractions recomputed because
										' their height has just changed.
										oReport._dblHeightInPercent = CDbl(oReport.Height) / CDbl(_container.Height)
										oReport._dblWidthInPercent = CDbl(oReport.Width) / CDbl(_container.Width)
										oReport.BringToFront()
										oReport.Refresh()
									End If
								End If
							Next
							_container.PositionReports()
						End If
						Me.Cursor = Cursors.Default
					End If
				Else
					_bDragDropStarted = False
				End If

				If _bDragging Then
					_bDragging = False
					Me.Cursor = Cursors.Default

					' An empty rectangle lifts any limit on where the cursor can move.
					System.Windows.Forms.Cursor.Clip = New Rectangle()

					Me.Cursor = System.Windows.Forms.Cursors.Default

					' In table layout the dragged report snaps into its slot when released.
					If _container.LayoutType = ReportContainer.LayoutMode.Table Then
						_container.PositionReports()
					End If
				End If
			Catch ex As Exception
				HandleException(ex)
			Finally
			End Try
		End Sub

		<HistoryAttribute("John Smith", "2003-07-01", "First version"), _
		ObjectiveAttribute("Check if cursor is in zone that is valid for resizing")> Private Function CheckInResizeZone(ByVal oPoint As Point) As Boolean
			Try
				Dim bInZone As Boolean = False

				If oPoint.X >= (Me.Width - 4) And oPoint.X <= Me.Width Then
					bInZone = True

				ElseIf oPoint.Y >= (Me.Height - 4) And oPoint.Y <= Me.Height Then
					bInZone = True

				ElseIf oPoint.X >= (Me.Width - 4) And oPoint.X <= Me.Width And oPoint.Y >= (Me.Height - 4) And oPoint.Y <= Me.Height Then
					bInZone = True

				End If
				Return bInZone

			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
			End Try
		End Function

		''' <summary>
		''' Points the document at this report and shows a page setup dialog for it. The chosen
		''' settings are copied back only on OK, and the Finally block restores the cursor.
		''' </summary>
		Public Sub PrintSettings(ByVal document As OLAPPrintingDocument)
			Try
				Dim setup As New PageSetupDialog
				Dim result As DialogResult

				Cursor = System.Windows.Forms.Cursors.WaitCursor
				document.Report = Me
				setup.Document = document
				result = setup.ShowDialog

				If result = DialogResult.OK Then
					document.DefaultPageSettings = setup.PageSettings
					document.PrinterSettings = setup.PrinterSettings
				End If

			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
				Cursor = System.Windows.Forms.Cursors.Default
			End Try
		End Sub

		''' <summary>
		''' The preview requires fetched data, and dirty data is fetched again first. DataFetched is
		''' checked again after the refetch, and the preview opens only if it is still true.
		''' </summary>
		Public Sub PrintPreview(ByVal document As OLAPPrintingDocument)
			Try
				Dim frmPreviewReport As frmReportPreview

				Cursor = System.Windows.Forms.Cursors.WaitCursor
				If OlapDataContainer.Content.DataFetched Then
					If CType(OlapDataContainer.Content.olapdata, OLAPData).DirtyFlag Then
						OlapDataContainer.Content.GetOLAPData()
					End If
					If OlapDataContainer.Content.DataFetched Then
						frmPreviewReport = New frmReportPreview
						document.Report = Me
						frmPreviewReport.C1PrintPreview1.Document = document
						frmPreviewReport.ShowDialog()
						frmPreviewReport.Dispose()
					Else
						MessageBox.Show("You must first retrieve data before you can preview a report.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
					End If
				Else
					MessageBox.Show("You must first retrieve data before you can preview a report.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
				Cursor = System.Windows.Forms.Cursors.Default
			End Try
		End Sub

		''' <summary>
		''' The check for fetched data runs before the print dialog, so no dialog appears without
		''' data. After OK, dirty data is refreshed and checked again before printing.
		''' </summary>
		Public Sub Print(ByVal document As OLAPPrintingDocument)
			Try
				Dim dlgPrint As New PrintDialog

				If Not OlapDataContainer.Content.DataFetched Then
					MessageBox.Show("You must first retrieve data before you can print a report.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Exit Sub
				End If

				Cursor = System.Windows.Forms.Cursors.WaitCursor
				document.Report = Me
				dlgPrint.Document = document
				If dlgPrint.ShowDialog() = DialogResult.OK Then
					If CType(OlapDataContainer.Content.olapdata, OLAPData).DirtyFlag Then
						OlapDataContainer.Content.GetOLAPData()
					End If
					If Not OlapDataContainer.Content.DataFetched Then
						MessageBox.Show("You must first retrieve data before you can print a report.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Else
						document.Print()
					End If
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
				Cursor = System.Windows.Forms.Cursors.Default
			End Try
		End Sub

		Public ReadOnly Property Resizing() As Boolean
			Get
				Return _bResize
			End Get
		End Property

		''' <summary>
		''' When the report is not resizing, the pointer's zone only sets the cursor, and that
		''' cursor later decides which axis a resize drag changes. The corner test comes first
		''' because the corner lies inside both edge bands.
		''' </summary>
		Private Sub Report_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove, pnlTitleBar.MouseMove
			Try
				Dim oNewSize As Size
				Dim bSizeOk As Boolean = True
				Dim iCurentPosition As Integer
				Dim iNewPosition As Integer

				Dim oMouseMove As Point = New Point
				Dim oReport As Report
				If GetReportState() = ReportState.Restored Then
					If Not _bResize Then
						If (e.X >= (Me.Width - 4) And e.X <= Me.Width And e.Y >= (Me.Height - 4) And e.Y <= Me.Height) Then
							Me.Cursor = Cursors.SizeNWSE
						Else
							If (e.X >= (Me.Width - 4) And e.X <= Me.Width) Then
								Me.Cursor = Cursors.SizeWE
							Else
								If (e.Y >= (Me.Height - 4) And e.Y <= Me.Height) Then
									Me.Cursor = Cursors.SizeNS
								Else
									Me.Cursor = Cursors.Default
								End If
							End If

						End If
					Else
						' Cursors properties return shared instances, so a reference test tells
						' which zone started the resize. If none matches, the size stays 0 by 0
						' and fails the checks below.
						If Me.Cursor Is Cursors.SizeNS Then
							oNewSize = New Size(Me.Width, e.Y)
						Else
							If Me.Cursor Is Cursors.SizeWE Then
								oNewSize = New Size(e.X, Me.Height)
							Else
								If Me.Cursor Is Cursors.SizeNWSE Then
									oNewSize = New Size(e.X, e.Y)
								End If
							End If
						End If
						' A size narrower than 100 or shorter than the title bar plus 4 is
						' rejected, and the report keeps its current size; for example, dragging
						' to X = 80 changes nothing.
						If oNewSize.Width < MIN_WIDTH Then
							bSizeOk = False
						End If
						If oNewSize.Height < pnlTitleBar.Height + 4 Then
							bSizeOk = False
						End If

						If bSizeOk Then
							Me.Size = oNewSize
							_dblHeightInPercent = CDbl(Me.Height) / CDbl(_container.Height)
							_dblWidthInPercent = CDbl(Me.Width) / CDbl(_container.Width)
						End If
						Me.Refresh()
					End If
				End If

				' The new top-left is the mouse position in container coordinates plus the negated
				' grab offset. A grab at (50,10) with the mouse at (400,300) gives (350,290).
				If _bDragging Then
					'Dragging code
					oMouseMove = _container.PointToClient(Control.MousePosition)
					oMouseMove.Offset(_imousex, _imousey)
					If oMouseMove.X < DISTANCE Then
						oMouseMove.X = DISTANCE
					End If
					' For a parent 1000 wide and a report 300 wide, X is capped at 692.
					If oMouseMove.X > Me.Parent.Width - Me.Width - DISTANCE Then
						oMouseMove.X = Me.Parent.Width - Me.Width - DISTANCE
					End If
					If oMouseMove.Y < DISTANCE Then
						oMouseMove.Y = DISTANCE
					End If
					If oMouseMove.Y > Me.Parent.Height - Me.Height - DISTANCE Then
						oMouseMove.Y = Me.Parent.Height - Me.Height - DISTANCE
					End If
					Me.Left = oMouseMove.X
					Me.Top = oMouseMove.Y
					If _container.LayoutType = ReportContainer.LayoutMode.Table Then
						' In table layout, hovering over another report moves this report to that
						' report's place in the list.
						iCurentPosition = _container.Reports.IndexOf(Me)

						For Each oReport In _container.GetReports
							If oReport IsNot Me Then
								If oReport.Bounds.Contains(_container.PointToClient(Control.MousePosition)) Then
									iNewPosition = _container.Reports.IndexOf(oReport)
									' Moving forward lands after the target, and moving backward
									' lands at the target's index, so before it. Removing this
									' report first shifts a later target down by one, so its old
									' index already lies after it.
									_container.Reports.Remove(Me)
									' After Remove the list is one shorter, so the old index of the
									' last report equals Count, where Insert appends.
									_container.Reports.Insert(iNewPosition, Me)

									' The loop stops after the first reorder, so each mouse move
									' causes at most one.
									_container.PositionReports()
									Exit For
								End If
							End If
						Next
					End If
				End If
			Catch ex As Exception
				HandleException(ex)
			Finally
			End Try
		End Sub

		Public Overloads Property Visible() As Boolean
			Get
				Return MyBase.Visible
			End Get
			Set(ByVal Value As Boolean)
				MyBase.Visible = Value
			End Set
		End Property

		''' <summary>
		''' Every press raises ReportSelected first. A single left click in the edge zone starts a
		''' resize; anywhere else it marks the report selected.
		''' </summary>
		<ObjectiveAttribute("Adjust size of control"), _
		 HistoryAttribute("John Smith", "2003-07-01", "First version")> Sub Report_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown, pnlTitleBar.MouseDown
			Try
				Dim bRestoreSource As Boolean = True

				Try
					RaiseEvent ReportSelected(Me, New ReportEventArgs(Me, OlapDataContainer, OlapDataContainer.Content.selecteditem))

					'Report was clicked
					If e.Clicks = 1 And e.Button = Windows.Forms.MouseButtons.Left Then
						If CheckInResizeZone(New Point(e.X, e.Y)) Then
							Me.BringToFront()
							_bResize = True
						Else
							_bSelected = True
						End If

						' On the title bar, the distance from the right edge picks the action. For
						' a title bar 400 wide: below 364 drags, 367 to 375 toggles minimize, 377
						' to 387 toggles maximize, and 389 to 397 asks before deleting. The type
						' test is exact, so a sender derived from ReportTitlebar does not count.
						If sender.GetType() Is GetType(ReportTitlebar) Then
							'Titlebar was clicked
							If e.Button = Windows.Forms.MouseButtons.Left Then

								If e.X < Me.pnlTitleBar.Width - 36 And Not GetReportState() = ReportState.Maximized Then
									_bDragging = True
									Me.Cursor = Cursors.SizeAll

									' The press point is stored negated so that MouseMove can add
									' it to the mouse position.
									_imousex = 0 - e.X
									_imousey = 0 - e.Y
								ElseIf e.X > pnlTitleBar.Width - 34 And e.X < (pnlTitleBar.Width - _iMinimizedHeight) Then
									' Undocking first makes a maximized report stop filling its
									' parent before it is minimized.
									Me.Dock = DockStyle.None
									If GetReportState() = ReportState.Minimized Then
										SetReportState(ReportState.Restored)
									Else
										SetReportState(ReportState.Minimized)
									End If
								ElseIf e.X > (pnlTitleBar.Width - _iMinimizedHeight) And e.X < (pnlTitleBar.Width - 12) Then
									' The Fill dock, not the stored state, decides whether the
									' report is currently maximized.
									If Me.Dock = DockStyle.Fill Then
										Me.Dock = DockStyle.None
										SetReportState(ReportState.Restored)
									Else
										SetReportState(ReportState.Maximized)
									End If
								ElseIf e.X > pnlTitleBar.Width - 12 And e.X < (pnlTitleBar.Width - 2) Then
									If MessageBox.Show("Are you sure you want to delete this report?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
										bRestoreSource = False
										_container.RemoveReport(Me)
									End If
								End If
							End If
						End If
					ElseIf e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 2 Then
						' A double-click in the same area as dragging opens the rename prompt.
						If e.X < pnlTitleBar.Width - 36 Then
							SetTitle()
						End If
					End If

					pnlTitleBar.Refresh()

				Catch ex As Exception
					Throw New Exception(ex.Message, ex)
				End Try
			Catch ex As Exception
				HandleException(ex)
			End Try
		End Sub


		''' <summary>
		''' Prompts with the current title and rejects a name that another report already uses;
		''' keeping this report's own name is allowed. A Nothing or empty answer leaves the title
		''' unchanged.
		''' </summary>
		Public Sub SetTitle()
			Try
				Dim sName As String
				Dim oReport As Report

				sName = GetInputboxValue("Claudia 2005", "Set Heading", "Report Heading:", Me.Text)
				oReport = _container.FindReport(sName)
				If _container.ExistsReportByName(sName) And Not oReport Is Me Then
					MessageBox.Show("A report already exists by this name.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Exit Sub
				End If

				If Not sName Is Nothing AndAlso sName.Length <> 0 Then
					Me.Text = sName
					Me.Refresh()
					RaiseEvent ReportTitleChanged(Me, New ReportEventArgs(Me, OlapDataContainer, OlapDataContainer.Content.selecteditem))
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			End Try
		End Sub

		''' <summary>
		''' The property is untyped, and the setter converts the value with CBool.
		''' </summary>
		<ObjectiveAttribute("Indicate whether drag and drop operation has been initiated"), _
		HistoryAttribute("John Smith", "2003-07-01", "First version"), _
		System.ComponentModel.Browsable(False)> Private Property DragDropStarted()
			Get
				Try
					Return _bDragDropStarted
				Catch ex As Exception
					Throw New Exception(ex.Message, ex)
				Finally
				End Try
			End Get
			Set(ByVal Value)
				Try
					_bDragDropStarted = CBool(Value)
				Catch ex As Exception
					Throw New Exception(ex.Message, ex)
				Finally
				End Try
			End Set
		End Property

		Private Sub OlapDataContainer_OLAPDataConsumerCreated(ByVal sender As Object, ByVal e As Brinolin.OLAP.Helper.OLAPDataConsumerEventArgs) Handles OlapDataContainer.OLAPDataConsumerCreated
			RaiseEvent OLAPDataConsumerCreated(sender, New ReportEventArgs(Me, OlapDataContainer, e.OLAPDataConsumer))
		End Sub

		''' <summary>
		''' If the list throws, the exception goes to HandleException and the function returns the
		''' default 0.
		''' </summary>
		Public Function UndoRedoSteps() As Integer
			Try
				Return _undoredoList.Count
			Catch ex As Exception
				HandleException(ex)
			End Try
		End Function

		Public Function CurrentStep() As Integer
			Try
				Return _undoredoList.BufferPointer
			Catch ex As Exception
				HandleException(ex)
			End Try
		End Function

		Public Function UndoRedoToStep(ByVal iStep As Integer) As OLAPData
			Dim oData As OLAPData
			Try
				oData = _undoredoList.UndoRedoToStep(iStep)
				Return oData
			Catch ex As Exception
				HandleException(ex)
			End Try
		End Function

		''' <summary>
		''' Returns Nothing when there is nothing to undo, so callers must check the result; Redo
		''' behaves the same way.
		''' </summary>
		Public Function Undo() As OLAPData
			Try
				If CanUndo Then
					Return _undoredoList.Undo
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			End Try
		End Function

		Public Function Redo() As OLAPData
			Try
				If CanRedo Then
					Return _undoredoList.Redo
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			End Try
		End Function

		''' <summary>
		''' A consumer selected inside the hosted container is reported as ReportSelected. The
		''' original sender and the container from the event arguments are passed on.
		''' </summary>
		Private Sub OlapDataContainer_OLAPDataConsumerSelected(ByVal sender As Object, ByVal e As Brinolin.OLAP.Helper.OLAPDataConsumerEventArgs) Handles OlapDataContainer.OLAPDataConsumerSelected
			RaiseEvent ReportSelected(sender, New ReportEventArgs(Me, e.OLAPDataContainer, e.OLAPDataConsumer))
		End Sub

		Private Sub pnlTitleBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlTitleBar.Resize
			pnlTitleBar.Refresh()
		End Sub

		Private Sub OlapDataContainer_BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs) Handles OlapDataContainer.BeforeContextMenuIsShown
			RaiseEvent BeforeContextMenuIsShown(sender, e)
		End Sub

		Public Overrides Function ToString() As String
			Return Me.Text
		End Function

		Private Sub OlapDataContainer_OLAPDataConsumerContainerCreated(ByVal sender As Object, ByVal e As Brinolin.OLAP.Helper.OLAPDataConsumerEventArgs) Handles OlapDataContainer.OLAPDataConsumerContainerCreated
			RaiseEvent OLAPDataContainerCreated(sender, New ReportEventArgs(Me, OlapDataContainer, e.OLAPDataConsumer))
		End Sub

		''' <summary>
		''' A copy is stored so that later changes to the live data do not alter the history.
		''' Setting AddToUndoRedoList to false lets a retrieval happen without recording a step.
		''' </summary>
		Private Sub OlapDataContainer_DataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs) Handles OlapDataContainer.DataRetrieved
			If _bAddToUndoRedoList Then
				_undoredoList.Add(CType(OlapDataContainer.Content.olapdata, OLAPData).GetOLAPDataCopy)
			End If
			RaiseEvent DataRetrieved(Me, New System.EventArgs)
		End Sub

		Private Sub Report_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
			Try
				' This applies to every size change, including those made by the container. The
				' assignment raises Resize again, which then finds the size within bounds.
				' A maximized (fill-docked) report takes its container's size: under Mono, growing it
				' past a smaller container starts a resize loop with the dock layout that never ends.
				If Me.Height < (Me.pnlTitleBar.Height + 4) AndAlso Me.Dock <> DockStyle.Fill Then
					Me.Height = (Me.pnlTitleBar.Height + 4)
				End If

				' For example, a report that is not Fill-docked and is resized to 60 wide is
				' widened to 100.
				If Me.Width < MIN_WIDTH AndAlso Me.Dock <> DockStyle.Fill Then
					Me.Width = MIN_WIDTH
				End If
			Catch ex As Exception
				HandleException(ex)
			End Try
		End Sub


	End Class
End Namespace
