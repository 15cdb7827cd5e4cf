' A user control that shows one dimension and hierarchy of an OLAP cube as a movable, resizable,
' form-like panel inside a DimensionManager, with a member grid below a custom-painted title bar.
' The constructor copies the manager's server, database, cube and a cloned connection into its own
' OLAPData with one Col dimension, then adds a DimensionMemberGrid. The grid's rows join three
' sources in order: cube members from a cached cellset, search results, then named sets. SetRows
' sizes the grid from those sources and GetValue maps a row index back to one of them. Local
' selections in _SelectedMembers and _namedSetListSelected set the dirty flag, and IsDirty decides
' whether the selection checks read those lists or the manager's state. Title-bar mouse handlers
' drag the control by moving it onto the form, resize, maximize or close it, and tell the manager
' through PositionDimensions and OLAPDataChangedImpl.
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Controls.Forms
Imports Brinolin.OLAP.Constants
Imports Brinolin.General.Attributes
Imports Brinolin.OLAP.Helper
Imports Brinolin.GUI.Helper
Imports Brinolin.GUI.Controls



Namespace GUI.OLAPControls
''' <summary>
''' Implements ILayoutControl through the Maximized and Dragging properties below.
''' </summary>
Public Class DimensionMemberContainer
    Implements ILayoutControl


    ''' <summary>
    ''' Names the three kinds of value the grid mixes in its rows, matching the three ranges
    ''' GetValue reads from.
    ''' </summary>
    Public Enum ValueType
        Member
        SearchResult
        NamedSet
    End Enum

	''' <summary>
	''' The container supplies the connection details and layout; Dimension and Hierarchy fix what
	''' this control shows and never change afterwards.
	''' </summary>
	Public Sub New(ByVal container As DimensionManager, ByVal Dimension As String, ByVal Hierarchy As String)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		Try
			_imageIndex = -1
			' Every 120000 ms (two minutes) _tmrCleanUp_Tick drops _csMembers, so the next cached
			' request queries the cube again.
			_tmrCleanUp = New Timer
			_tmrCleanUp.Interval = 120000
			_tmrCleanUp.Start()

			_bDirty = False
			_bVisible = True

			_bCtrlKeyDown = False

			_bMaximized = True

			_olapData = New Brinolin.OLAP.Data.OLAPData
			_olapData.Server = container.Server
			_olapData.Database = container.Database
			_olapData.Cube = container.Cube
			' The connection is taken from Clone, so this control's queries run on its own
			' Connection object rather than the manager's.
			_olapData.Conn = CType(container._connObject.Clone, Brinolin.OLAP.Data.Connection)
			_olapData.KeepExpandedMembers = True

			' This single Col dimension is the query that MDXBuilder.GETOLAPData runs in
			' GetMemberCellSet.
			Dim dimContainer As New Brinolin.OLAP.Data.DimensionContainer(Dimension, Hierarchy, Brinolin.OLAP.Data.DimensionContainer.DimensionType.Col)
			_olapData.DimensionList.Add(dimContainer)

			_namedSetList = New NamedSetList
			_searchResultList = New SearchResultList
			_namedSetListSelected = New NamedSetList

			_container = container

			'Set the initial size and position
			_bResize = False

			'Initiate the array
			_SelectedMembers = New MDXList

			'Initiate the Searchtext which is a property
			_sSearchText = String.Empty

			'Get a unique index, if the class should support control arrays
			Dim iMaxIndex As Integer

			' Takes one more than the highest index among controls of this type in the container;
			' with existing indexes 1 and 3 this control gets 4.
			iMaxIndex = ContainerArranger.GetMaxIndex(CType(_container, Object), GetType(Global.Brinolin.GUI.OLAPControls.DimensionMemberContainer))

			_iIndex = iMaxIndex + 1

			'Initiate the search timer
			_tmrSearch = New Timer
			' Search only enables this timer. The query runs on the next tick with whatever text
			' is current, and the tick stops the timer again.
			_tmrSearch.Interval = 1000 '= 1 sec
			_tmrSearch.Enabled = False

			'Set the heights
			pnlTitleBar.Height = 16
			' A top of 20 leaves a 4 px gap under the 16 px title bar, and Height - 22 leaves 2 px
			' for the bottom border.
			pnlContainer.Top = 20
			pnlContainer.Height = Me.Height - 22

			'Set the dimensions
			_sDimension = Dimension
			_sHierarchy = Hierarchy

            ' The grid is given this control and the manager so it can read rows back through
            ' GetValue and the selection checks.
            _ExplorerMemberGrid = New DimensionMemberGrid(Me, _container, DimensionMemberGrid.GridType.Member)
			pnlContainer.Controls.Add(_ExplorerMemberGrid)
			_ExplorerMemberGrid.Visible = True
        Catch ex As Exception
            ' Rewraps with the same message and keeps the original as the inner exception; most
            ' methods below follow this pattern.
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

#Region " Methods to make control look like a form "

    ''' <summary>
    ''' Fills the title bar with a path gradient, then draws the title text and a placement icon.
    ''' The bar is blue only while the manager is enabled and this control is its ActiveExplorer; in
    ''' every other case it is grey.
    ''' </summary>
    <Objective("Paint the titlebar so that control looks like a form"), _
    History("Anders Holm", "2002-07-01", "First version")> _
    Private Sub PaintTitleBar(ByVal oGraphics As Graphics)
        Dim oCenterColor() As Color
        Dim oTitleBarColor() As Color
        Dim iIcon As Image

        Try
            'Create the grahics path
            Dim oGraphicsPath As New Drawing2D.GraphicsPath

            'The surround colors of the gradientbrush when the control is not active
            oCenterColor = New Color() {Color.DarkSlateGray, Color.LightGray}

            'The surround colors of the gradientbrush when the control is active
            oTitleBarColor = New Color() {Color.DarkBlue, Color.LightBlue}

            'Clear the background
            oGraphics.Clear(Color.Gainsboro)

            'Add a Rectangle With Artificial widths And heights to make sure That the 
            'linear gradientmode acctually works And isn´t Turned horizontaly 

            oGraphicsPath.AddRectangle(New Rectangle(-20, 0, pnlTitleBar.Width + 50, pnlTitleBar.Height))

            'Create a new gradientbrush Using the created graphicspath
            Dim oGradientBrush As New Drawing2D.PathGradientBrush(oGraphicsPath)

            'Set the centerpoint in gradientbrush
            oGradientBrush.CenterPoint = New PointF(pnlTitleBar.Height, pnlTitleBar.Width)

            'Change bars centercoloR IF this control is the active one
            If _container.Enabled = True Then
                If Not _container.ActiveExplorer Is Nothing Then
                    If _container.ActiveExplorer Is Me Then
                        oGradientBrush.SurroundColors = oTitleBarColor

                    Else
                        oGradientBrush.SurroundColors = oCenterColor
                    End If
                Else
                    oGradientBrush.SurroundColors = oCenterColor
                End If
            Else
                oGradientBrush.SurroundColors = oCenterColor
            End If

			'Finally fill the rectangle That represent the titlebar
			oGraphics.FillRectangle(oGradientBrush, 0, 0, Convert.ToInt32(pnlTitleBar.Width), Convert.ToInt32(pnlTitleBar.Height))
			' Brush and path are disposed once the fill is done; the text and icon below use other
			' objects.
			oGradientBrush.Dispose()
			oGraphicsPath.Dispose()

			'Draw the text in titlebar
			DrawTitleText(oGraphics)

			'Draw icon in titlebar
            If _container.OLAPData.DimensionList.ExistsDimension(Me.Dimension, Me.Hierarchy, Brinolin.OLAP.Data.DimensionContainer.DimensionType.Col) Then
                iIcon = Me.imgList.Images.Item(0)
                _imageIndex = 0
            ElseIf _container.OLAPData.DimensionList.ExistsDimension(Me.Dimension, Me.Hierarchy, Brinolin.OLAP.Data.DimensionContainer.DimensionType.Slicer) Then
                iIcon = Me.imgList.Images.Item(0)
                _imageIndex = 0
            ElseIf _container.OLAPData.DimensionList.ExistsDimension(Me.Dimension, Me.Hierarchy, Brinolin.OLAP.Data.DimensionContainer.DimensionType.Row) Then
                _imageIndex = 1
                iIcon = Me.imgList.Images.Item(1)
            Else
                iIcon = Nothing
                _imageIndex = -1
            End If
            If Not iIcon Is Nothing Then
				' Leaves 13 px at the right for the close sign, then the icon width, then a 2 px
				' gap, and centres the icon vertically. With a 200 px bar and a 16 px icon, x =
				' 200 - 13 - 16 - 2 = 169.
				oGraphics.DrawImage(iIcon, Me.pnlTitleBar.Width - 13 - Me.imgList.Images.Item(0).Width - 2, Convert.ToInt32((Me.pnlTitleBar.Height - Me.imgList.Images.Item(0).Height) / 2))
			End If

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		Finally
		End Try

	End Sub


    ''' <summary>
    ''' Only PaintTitleBar updates this value, so it reflects the last paint of the title bar.
    ''' </summary>
    Public ReadOnly Property ImageIndex() As Integer
        Get
            Return _imageIndex
        End Get
    End Property

    ''' <summary>
    ''' Builds "Dimension Hierarchy", or only the dimension when the hierarchy is empty. The member
    ''' count is appended only while no local selection is pending. For example "Time", "Fiscal" and
    ''' 12 members give "Time Fiscal=12".
    ''' </summary>
    Private Function GetSlicerText() As String
        Dim sText As String
        Try
            sText = Me.Dimension & IIf(Me.Hierarchy.Length = 0, String.Empty, " " + Me.Hierarchy)
            If Not IsDirty Then
                Dim Count As Integer
                Count = _iMemberCount
                sText &= "=" & Count.ToString
            End If
            Return sText
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function


	<Objective("Draw name of control in pnlTitleBar"), _
	History("Anders Holm", "2003-07-01", "First version")> _
	Private Sub DrawTitleText(ByVal oGraphics As Graphics)
		Try
			Dim iTextLeft As Int16
			Dim iTextTop As Int16
			Dim oRectF As RectangleF
			Dim oFormat As StringFormat

			iTextLeft = 2
			iTextTop = 1

			Try
				Dim f As Font
				Dim text As String

				'Create string format object	

				oFormat = New StringFormat
				oFormat.Trimming = StringTrimming.EllipsisCharacter
				oFormat.Alignment = StringAlignment.Near
				oFormat.LineAlignment = StringAlignment.Near
				oFormat.FormatFlags = StringFormatFlags.NoWrap

				'Create A font using "Arial" As the font face at Fontsize 8

				f = New Font("Arial", 8, FontStyle.Regular)

				' The "Searching for:" text shows only between a Search call and the timer tick,
				' because SearchImpl and the tick both clear _sSearchText.
				If SearchText.Length = 0 Then
                    text = GetSlicerText()
                Else
                    text = "Searching for: " & _sSearchText
				End If

				' Centres the text vertically by measuring it with the control's Font and
				' narrowing the result to Int16. A 16 px bar and 13 px text give 1.5, which rounds
				' to 2.
				iTextTop = (pnlTitleBar.Height - oGraphics.MeasureString(text, Me.Font).Height) / 2

				' Width - 13 keeps the text clear of the close-sign area on the right.
				oRectF = New RectangleF(iTextLeft, iTextTop, pnlTitleBar.Width - 13, pnlTitleBar.Height)
				oGraphics.DrawString(text, f, Brushes.White, oRectF, oFormat)
				f.Dispose()
				oFormat.Dispose()

			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			End Try
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		Finally
		End Try
	End Sub


	''' <summary>
	''' Clears the control surface and draws a one-pixel grey frame. The right and bottom lines use
	''' Width - 1 and Height - 1 so they land inside the client area.
	''' </summary>
	<History("Anders Holm", "2003-07-01", "First version"), _
	Objective("Draw the form so that it gets a 3D look")> _
	Private Sub DrawRectangle(ByVal oGraphics As Graphics)
		Try
			'Create a gray pen to draw with
			Dim oPenColor As Color = Color.Gray

			Dim oDarkPen As New Pen(oPenColor)

			'Clear the background
			oGraphics.Clear(Color.Gainsboro)

			'Then we draw the four sides of the rectangle
			oGraphics.DrawLine(oDarkPen, 0, 0, 0, Me.Height)
			oGraphics.DrawLine(oDarkPen, 0, 0, Me.Width, 0)
			oGraphics.DrawLine(oDarkPen, Me.Width - 1, 0, Me.Width - 1, Me.Height)
			oGraphics.DrawLine(oDarkPen, 0, Me.Height - 1, Me.Width, Me.Height - 1)
			oDarkPen.Dispose()

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		Finally
		End Try
	End Sub

	<History("Anders Holm", "2003-07-01", "First version"), _
	Objective("Call procedures which makes control look like a form")> _
	Private Sub Explorer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
		Try
			DrawRectangle(e.Graphics)
			DrawTitleText(e.Graphics)
		Catch ex As Exception
		Finally
		End Try
	End Sub


	<History("Anders Holm", "2003-07-01", "First version"), _
	Objective("Paint title bar so that it looks like a form")> _
	Private Sub pnlTitleBar_Paint(ByVal sender As Object, ByVal e As Windows.Forms.PaintEventArgs) Handles pnlTitleBar.Paint
		Try
			PaintTitleBar(e.Graphics)
			'Check if tabctrl is Visible - If not; draw close-symbol
			If Not Me._container._tabCtrl.Visible Then
				Me.PaintCloseSign(e.Graphics)
			End If
		Catch ex As Exception
		Finally
		End Try
	End Sub

	''' <summary>
	''' Draws a 7 px X from Width - 11 to Width - 4. A left click at e.X &gt;= Width - 14 on the
	''' title bar counts as a click on it.
	''' </summary>
	Private Sub PaintCloseSign(ByVal gr As Graphics)
		Dim gpMetallic As New Drawing2D.GraphicsPath
		Dim Colors() As Color = New System.Drawing.Color() {System.Drawing.SystemColors.Control, System.Drawing.Color.White}
		Try
			gr.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
			'the x
			gr.DrawLine(Pens.Black, Me.pnlTitleBar.Width - 11, 4, Me.pnlTitleBar.Width - 4, Me.pnlTitleBar.Height - 4)
			gr.DrawLine(Pens.Black, Me.pnlTitleBar.Width - 4, 4, Me.pnlTitleBar.Width - 11, Me.pnlTitleBar.Height - 4)
		Catch ex As Exception
			Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
		Finally
		End Try

	End Sub

#End Region

	''' <summary>
	''' Handles both the title bar and the control surface. When not resizing, it only switches the
	''' cursor near the right edge. While resizing, it sizes this control, or with Ctrl held every
	''' dimension control. While dragging, it moves the control and reorders the manager's list.
	''' </summary>
	Private Sub pnlTitleBar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlTitleBar.MouseMove, MyBase.MouseMove
		Try
			Dim iNewSize As Drawing.Size
			Dim iNewLocation As Point
			Dim bAllowed As Boolean = True
			If _bResize = False Then
				'Set the correct cursor form
				If e.X >= Me.Width - 4 And e.X <= Me.Width Then
					Me.Cursor = Cursors.SizeWE
				Else
					Me.Cursor = Cursors.Default
				End If

			Else

				If _bResize = True Then
					'Set the new width of the control only if the user isn’t trying to
					'shrink it too much

					If _bCtrlKeyDown Then
						' With Ctrl held, every dimension gets the new width e.X but keeps its own
						' height, under the same minimums as a single resize.
						For Each dimContainer As DimensionMemberContainer In _container.GetDimensions
							If Me.Cursor Is Cursors.SizeWE Then
								iNewSize = New Drawing.Size(e.X, dimContainer.Height)
							End If

							' A size below 60 px wide, or shorter than the title bar plus 4, is
							' rejected and the control keeps its size.
							If iNewSize.Width < 60 Then
								bAllowed = False
							End If
							If iNewSize.Height < dimContainer.pnlTitleBar.Height + 4 Then
								bAllowed = False
							End If

							If bAllowed Then
								dimContainer.Size = iNewSize
							End If
							' Sets the field directly rather than the Maximized property, so
							' heights are not recalculated and the manager is not notified here.
							dimContainer._bMaximized = True
						Next
					Else

						' The cursor shape chosen earlier decides which dimensions follow the
						' mouse: width, height or both.
						If Me.Cursor Is Cursors.SizeNS Then
							iNewSize = New Drawing.Size(Me.Width, e.Y)
						ElseIf Me.Cursor Is Cursors.SizeWE Then
							iNewSize = New Drawing.Size(e.X, Me.Height)
						ElseIf Me.Cursor Is Cursors.SizeNWSE Then
							iNewSize = New Drawing.Size(e.X, e.Y)
						End If

						If iNewSize.Width < 60 Then
							bAllowed = False
						End If
						If iNewSize.Height < pnlTitleBar.Height + 4 Then
							bAllowed = False
						End If

						If bAllowed Then
							Me.Size = iNewSize
						End If
						_bMaximized = True

					End If

				End If
			End If
			' During a drag the control sits on the form, so the position is in form coordinates.
			' The negative grab offset keeps the grabbed point under the cursor: grabbed at (30,8)
			' with the mouse at (300,120) gives Left 270 and Top 112.
			If _bdragging = True Then  'This means that user are trying to drag this form
				'Find mouse pos

				iNewLocation = _container.FindForm.PointToClient(System.Windows.Forms.Control.MousePosition)
				iNewLocation.Offset(_imousex, _imousey)

				Me.Left = iNewLocation.X
				Me.Top = iNewLocation.Y

				RaiseEvent DimensionMoving(Me, New DimensionMovingEventArgs(Me))


				If _container.ClientRectangle.Contains(_container.PointToClient(Control.MousePosition)) Then

					Dim p As Point = _container.PointToClient(Control.MousePosition)

					' Dropping within Width + 2 px of the manager's left edge collapses the
					' control, and anything further right maximizes it. With Width 196, p.X 150
					' collapses it.
					If p.X < Me.Width + 2 Then
						Me.Maximized = False
					Else
						Me.Maximized = True
					End If


					' Finds the visible sibling under the mouse, removes this control and
					' reinserts it at the sibling's index. One is added first when this control
					' came before the sibling. For example, in [A,B,C] dragging C over A removes C
					' and inserts it at 0, giving [C,A,B].
					Dim iMe As Integer = _container.GetDimensions.IndexOf(Me)

					Dim ixE As Integer
					For Each dimContainer As DimensionMemberContainer In _container.GetDimensions
						If Not dimContainer Is Me And dimContainer.Visible Then
							If dimContainer.Bounds.Contains(_container.PointToClient(Control.MousePosition)) Then
								ixE = _container.GetDimensions.IndexOf(dimContainer)
								If iMe < ixE Then
									ixE = ixE + 1
								End If
								_container.GetDimensions.Remove(Me)

								' An index equal to Count + 1 lies past the end of the shortened
								' list, so the control is appended instead of inserted.
								If ixE = _container.GetDimensions.Count + 1 Then
									_container.GetDimensions.Add(Me)
								Else
									_container.GetDimensions.Insert(ixE, Me)
								End If
								' Takes the maximized state of the sibling it lands on, then lets
								' the manager lay everything out again; only the first match is
								' used.
								If dimContainer.Maximized Then
									Me.Maximized = True
								Else
									Me.Maximized = False
								End If

								_container.PositionDimensions()
								Exit For
							End If
						End If
					Next
				Else
					' Outside the manager's client area the dragged control is shown collapsed.
					Maximized = False

				End If

			End If
		Catch ex As Exception
			' Event handlers report errors through ClientHelper.HandleException instead of
			' rethrowing them into the message loop.
			Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
		Finally
		End Try

	End Sub

	''' <summary>
	''' Returns true when the point is within 4 px of the right or bottom edge, inclusive. With a
	''' 200x300 control, (196,10) and (10,297) are both in the zone. OnMouseDown uses it to start a
	''' resize.
	''' </summary>
	<Objective("Check if cursor is in zone that is valid for resizing"), _
	History("Anders Holm", "2003-07-01", "First version")> _
	Private Function CheckInResizeZone(ByVal oPoint As Point) As Boolean
		'This function returns true if the point lies within four pixels of the right or bottom border

		Try
			Dim bReturn As Boolean = False

			'Right border
			If oPoint.X >= Me.Width - 4 And oPoint.X <= Me.Width Then
				bReturn = True

			ElseIf oPoint.Y >= Me.Height - 4 And oPoint.Y <= Me.Height Then
				bReturn = True

			ElseIf oPoint.X >= Me.Width - 4 And oPoint.X <= Me.Width And oPoint.Y >= Me.Height - 4 And oPoint.Y <= Me.Height Then
				bReturn = True
			End If
			Return bReturn
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		Finally
		End Try
	End Function


	<History("Anders Holm", "2003-07-01", "First version"), _
	Objective("Adjust size of control")> _
	Private Sub Explorer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlTitleBar.MouseDown
		Dim oForm As Form
		Dim iOffsetX As Integer
		Dim iOffsetY As Integer
		Dim oNewLocation As Point
		Try
			'Forces form to front
			Me.BringToFront()

			'Set this control as active in its container
			_container.ActiveExplorer = Me

			'Refresh container so that the titlebar of the control...
			_container.Refresh()

			If e.Clicks = 1 And e.Button = MouseButtons.Left Then
				'-----------------------------------------------------------------
				'START DRAG HERE & CHANGE MAXIMIZED MODE WHEN YOU GET OUTSIDE BOX
				'-----------------------------------------------------------------
				If e.X < pnlTitleBar.Width - 14 Then
					' Dragging is refused while a resize is in progress, when the control fills
					' its parent, and unless the click came from the title-bar Panel.
					If _bResize = False And Not Me.Dock = DockStyle.Fill Then
						If sender.GetType Is GetType(Panel) Then
							If e.Button = Windows.Forms.MouseButtons.Left Then
								If e.X < pnlTitleBar.Width Then
									_bMaximizedBeforeDragging = Maximized
									'This is to get ready for dragging the form
									oForm = Me.FindForm

									' The control leaves the manager and joins the form so it can
									' move over everything. The grab offset is measured in manager
									' coordinates and applied in form coordinates. With the mouse
									' at (50,30) in the manager and the control at (10,20), the
									' offset is (40,10); with the mouse at (250,130) on the form,
									' the control goes to (210,120).
									_container.Controls.Remove(Me)
									oNewLocation = _container.PointToClient(System.Windows.Forms.Control.MousePosition)
									iOffsetX = oNewLocation.X - Me.Left
									iOffsetY = oNewLocation.Y - Me.Top
									oNewLocation = _container.FindForm.PointToClient(System.Windows.Forms.Control.MousePosition)
									Me.Left = oNewLocation.X - iOffsetX
									Me.Top = oNewLocation.Y - iOffsetY

									' Hidden while it changes parent, then shown on top, so it
									' does not flicker at an intermediate spot.
									Me.Visible = False
									oForm.Controls.Add(Me)

									Me.BringToFront()
									Me.Visible = True

									'Start the drag
									_bdragging = True
									Me.Cursor = Cursors.SizeAll
									' MouseMove adds these negative offsets to the mouse position.
									_imousex = 0 - e.X
									_imousey = 0 - e.Y

								End If
							End If

						End If


					End If

					'Set this control as active in its container
					_container.ActiveExplorer = Me

					'Refresh container so that the titlebar of the control is marked
					_container.Refresh()

				Else
					'The close sign is only shown when the tab control is hidden
					If Me._container._tabCtrl.Visible = False Then
						'Close only the current dimension control

						If _container.GetVisibleCount() > 1 Then
							Me.Visible = False
							_container.PositionDimensions()
						Else
							MessageBox.Show("At least one dimension must be visible.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
						End If

					End If

				End If

			ElseIf e.Clicks = 2 And e.Button = MouseButtons.Left And Not Me.Dock = DockStyle.Fill Then
				'--------------------------------------
				'CHANGE THE DISPLAY MODE FROM MAXIMIZED AND MINIMIZED STATE
				'--------------------------------------
				If _bCtrlKeyDown Then
					' With Ctrl, the new state is taken from this control and applied to all, so
					' every dimension ends in the same state.
					Dim bNewState As Boolean = Not Maximized
					For Each dimContainer As DimensionMemberContainer In _container.GetDimensions
						dimContainer.Maximized = bNewState
					Next
				Else
					Maximized = Not Maximized
				End If
				_container.PositionDimensions()

			ElseIf e.Clicks = 1 And e.Button = Windows.Forms.MouseButtons.Right Then
				' The context menu is built once and kept on the manager, so
				' BeforeContextMenuIsShown fires only when it is first created.
				If _container._ctxMenu Is Nothing Then
					_container._ctxMenu = ControlHelper.GetContextMenu(_container)

					RaiseEvent BeforeContextMenuIsShown(Me, New CustomMenuItemEventArgs(_container._ctxMenu))
				End If
				_container._ctxMenu.Show(Me, New Point(e.X, e.Y))
			End If
			Me.pnlTitleBar.Refresh()
		Catch ex As Exception
			Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
		Finally
		End Try

	End Sub


	<History("Anders Holm", "2003-07-01", "First version"), _
	ObjectiveAttribute("Resize control if resizing has started")> _
	Private Sub Explorer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlTitleBar.MouseUp, MyBase.MouseUp
		Try
			'If user have resized...
			If _bResize = True Then
				'Set resize to false
				_bResize = False
				_container.OLAPDataChangedImpl(Me.Dimension, Me.Hierarchy)
			End If

			If _bdragging = True Then
				'Reset the drag parameters
				_bdragging = False
				Me.Cursor = Cursors.Default
				' Clearing Cursor.Clip releases any confinement of the mouse pointer.
				Cursor.Clip = Nothing
				Me.Cursor = Cursors.Default
				'Remove object from form
				FindForm.Controls.Remove(Me)
				'Add object to container
				_container.Controls.Add(Me)
				'Update the container
				_container.PositionDimensions()
				RaiseEvent DimensionMoved(Me, New DimensionMovingEventArgs(Me))
			End If
		Catch ex As Exception
			Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
		Finally
			Me.Cursor = Cursors.Default
		End Try
	End Sub


    ''' <summary>
    ''' Painting depends on Width and Height, so a resize forces a full repaint.
    ''' </summary>
    Private Sub Explorer_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        Try
			Me.Refresh()

        Catch ex As Exception
        End Try

    End Sub


#Region " Properties "

    ''' <summary>
    ''' Keeps its own flag next to the base Visible. On a real change the manager's first visible
    ''' dimension becomes active; setting the same value does nothing.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Return _bVisible
        End Get
        Set(ByVal Value As Boolean)
            If Not Value = _bVisible Then
                MyBase.Visible = Value
                _bVisible = Value
                Dim dimContainer As DimensionMemberContainer
                dimContainer = _container.GetFirstVisibleDimension
                If Not dimContainer Is Nothing Then
                    _container.ActiveExplorer = dimContainer
                    _container.Refresh()
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Setting this only changes the title text; the Search methods are what start a query.
    ''' </summary>
    Public Property SearchText() As String
        Get
            Return _sSearchText
        End Get
        Set(ByVal Value As String)
            _sSearchText = Value
        End Set
    End Property

    ''' <summary>
    ''' Expanded height is the manager's height minus 4. Collapsed, the control is the title bar
    ''' plus 4 (20 px with a 16 px bar) and 196 px wide. Only a real change notifies the manager.
    ''' </summary>
    Public Property Maximized() As Boolean Implements ILayoutControl.Maximized
        Get
            Return _bMaximized
        End Get
        Set(ByVal Value As Boolean)
            If Not _bMaximized = Value Then
                _bMaximized = Value
                If Value Then
                    Me.Height = _container.Height - 4
                Else
                    Me.Height = 4 + pnlTitleBar.Height
                    Me.Width = 196
                End If
				_container.OLAPDataChangedImpl(Me.Dimension, Me.Hierarchy)
            End If
        End Set
    End Property

    ''' <summary>
    ''' True from a title-bar MouseDown that starts a drag until the following MouseUp.
    ''' </summary>
    Public ReadOnly Property Dragging() As Boolean Implements ILayoutControl.Dragging
        Get
            Return _bdragging
        End Get

    End Property

    Public ReadOnly Property OLAPData() As Brinolin.OLAP.Data.OLAPData
        Get
            Return _olapData
        End Get
    End Property

#End Region


    Friend _container As DimensionManager  'The accordionpane that holds this View
    ''' <summary>
    ''' Set by OnMouseDown in the resize zone and cleared in Explorer_MouseUp; MouseMove resizes
    ''' only while it is set.
    ''' </summary>
    Private _bResize As Boolean 'This variable is set to true as this control is geting resized
    Public _bMaximizedBeforeDragging As Boolean 'Set this parameter keeps track on status before dragging
    ''' <summary>
    ''' Set by the MDXSetAdded and MDXSetRemoved handlers; setting IsDirty to False clears it and
    ''' discards the local selections.
    ''' </summary>
    Private _bDirty As Boolean 'When marking multiple members of dimension user are dirty
    Private _bVisible As Boolean
    Friend _bMaximized As Boolean
    ''' <summary>
    ''' Set on any key press with Control and cleared on any key release or loss of focus; read by
    ''' MouseMove and double-click handling.
    ''' </summary>
    Friend _bCtrlKeyDown As Boolean

    ''' <summary>
    ''' Declared WithEvents so that adding or removing sets marks the control dirty.
    ''' </summary>
    Friend WithEvents _SelectedMembers As Brinolin.OLAP.Data.MDXList

    Private Sub Explorer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        If e.Control Then
            _bCtrlKeyDown = True
        End If
    End Sub

    Private Sub Explorer_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Any key release clears the flag, even a key other than Ctrl.
        _bCtrlKeyDown = False
    End Sub

    Private Sub Explorer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        _bCtrlKeyDown = False
    End Sub


#Region " Public Interface "
    ''' <summary>
    ''' In this class only _csMembers is assigned. IsSlicer reads _csSlicerMembers and IsFilter
    ''' reads _csMembersFiltered.
    ''' </summary>
    Friend _csSlicerMembers As ADOMD.Cellset
    Friend _csMembers As ADOMD.Cellset
    Friend _csMembersFiltered As ADOMD.Cellset
    Friend _csMemberCount As ADOMD.Cellset

	Friend _olapData As Brinolin.OLAP.Data.OLAPData
    Friend _searchResultList As SearchResultList
    Friend _namedSetListSelected As NamedSetList
    ''' <summary>
    ''' Shown after "=" in the title while the control is not dirty.
    ''' </summary>
    Friend _iMemberCount As Integer

    ''' <summary>
    ''' Duplicates are not checked. The event carries the unique name as both name arguments, plus
    ''' the set's level depth.
    ''' </summary>
    Public Sub AddMember(ByVal mdxSet As Brinolin.OLAP.Data.MDXSet)
        Try
            _SelectedMembers.Add(mdxSet)
            RaiseEvent DimensionChanged(Me, New DimensionChangedEventArgs(Me.Dimension, Me.Hierarchy, DimensionChangedEventArgs.DimensionChangedAction.MemberAdded, mdxSet.uniqueName, mdxSet.uniqueName, mdxSet.LevelDepth))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only items whose runtime type is exactly MDXSet are added, so subclasses are skipped. The
    ''' loop variable cast still expects every item to be an MDXSet. A single MembersAdded event
    ''' carries the whole list passed in.
    ''' </summary>
    Public Sub AddMembers(ByVal mdxSets As ArrayList)
        Try
            For Each mdxSet As Brinolin.OLAP.Data.MDXSet In mdxSets
                If mdxSet.GetType Is GetType(Brinolin.OLAP.Data.MDXSet) Then
                    _SelectedMembers.Add(mdxSet)
                End If
            Next
            RaiseEvent DimensionChanged(Me, New DimensionChangedEventArgs(Me.Dimension, Me.Hierarchy, DimensionChangedEventArgs.DimensionChangedAction.MembersAdded, mdxSets))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Sub

    Public ReadOnly Property NamedSetsSelected() As NamedSetList
        Get
            Return _namedSetListSelected
        End Get
    End Property

    ''' <summary>
    ''' With fromCache, the cube is queried only when nothing is cached; without it, the cube is
    ''' always queried and the cache replaced. The cleanup timer empties the cache every two
    ''' minutes.
    ''' </summary>
    Public Function GetMemberCellSet(ByVal fromCache As Boolean) As ADOMD.Cellset
        Try

            If fromCache Then
                If _csMembers Is Nothing Then
                    _csMembers = Brinolin.OLAP.Data.MDXBuilder.GETOLAPData(_olapData, True)
                End If
            Else
                _csMembers = Brinolin.OLAP.Data.MDXBuilder.GETOLAPData(_olapData, True)
            End If

            Return _csMembers
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' True only when a filtered cellset exists, the manager's MarkMembersWithData is on, and the
    ''' name matches the first member of a position on axis 0; the search is a linear scan.
    ''' </summary>
    Public Function IsFilter(ByVal uniqueName As String) As Boolean
        Try
            Dim bExists As Boolean = False
            If Not _csMembersFiltered Is Nothing = True And _container.MarkMembersWithData Then
                Dim i As Integer
                Dim member As ADOMD.Member
                Dim pos As ADOMD.Position
                For i = 0 To _csMembersFiltered.Axes(0).Positions.Count - 1
                    pos = _csMembersFiltered.Axes(0).Positions(i)
                    member = pos.Members(0)
                    If member.UniqueName = uniqueName Then
                        bExists = True
                        Exit For
                    End If
                Next
            End If
            Return bExists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' While dirty, answers from the local selection. Otherwise it answers from the slicer cellset,
    ''' and returns False when that cellset is absent.
    ''' </summary>
    Public Function IsSlicer(ByVal uniqueName As String) As Boolean
        Try
            Dim bExists As Boolean = False
            If IsDirty Then
                For Each oMDXSet As MDXSet In _SelectedMembers
                    If oMDXSet.uniqueName = uniqueName Then
                        bExists = True
                        Exit For
                    End If
                Next
 
            Else
                If Not _csSlicerMembers Is Nothing = True Then
                    Dim i As Integer
                    Dim member As ADOMD.Member
                    Dim pos As ADOMD.Position
                    For i = 0 To _csSlicerMembers.Axes(0).Positions.Count - 1
                        pos = _csSlicerMembers.Axes(0).Positions(i)
                        member = pos.Members(0)
                        If member.UniqueName = uniqueName Then
                            bExists = True
                            Exit For
                        End If
                    Next
                End If
            End If
            Return bExists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same dirty split as IsSlicer: the local selected named sets, or else the manager's
    ''' committed named set list. The function has no declared type, so the Boolean comes back as
    ''' Object.
    ''' </summary>
    Public Function IsNamedSetSelected(ByVal namedSet As String)
        Dim bexists As Boolean = False

        Try
            If IsDirty Then
                For Each oNamedSEt As NamedSet In Me.NamedSetsSelected
                    If oNamedSEt.Name = namedSet Then
                        bExists = True
                        Exit For
                    End If
                Next
            Else
                For Each oNamedSEt As Brinolin.OLAP.Data.NamedSet In _container.OLAPData.NamedSetList
                    If oNamedSEt.Name = namedSet Then
                        bExists = True
                        Exit For
                    End If
                Next
            End If
            Return bexists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Unlike IsSlicer, this checks only the local selection whatever the dirty state.
    ''' </summary>
    Public Function ExistsMember(ByVal uniqueName As String) As Boolean
        Try
            Dim bExists As Boolean = False
            For Each oMDXSet As Brinolin.OLAP.Data.Interfaces.IMDXSet In _SelectedMembers
                If oMDXSet.uniqueName = uniqueName Then
                    bExists = True
                    Exit For
                End If
            Next
            Return bExists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function


	'EVENTS
	Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As Brinolin.GUI.Controls.CustomMenuItemEventArgs)
	Public Event IntelliSelect(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Event NamedSetClicked(ByVal sender As Object, ByVal e As NamedSetEventArgs)
    Public Event MouseUpEvent(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MemberClicked(ByVal sender As Object, ByVal e As MemberClickedEventArgs)
    Public Event DimensionChanged(ByVal sender As Object, ByVal e As DimensionChangedEventArgs)

	Public Event DimensionMoving(ByVal sender As Object, ByVal e As DimensionMovingEventArgs)
	Public Event DimensionMoved(ByVal sender As Object, ByVal e As DimensionMovingEventArgs)

	Public Event ActionContextMenuBeforeDisplayed(ByVal sender As Object, ByVal e As ActionEventArgs)


	'Methods

	Public Function GetSelectedMembers() As ArrayList
		Try
			' Returns the _SelectedMembers instance itself, so clearing the result, as
			' RemoveMembers does, changes this control's selection.
			Return _SelectedMembers
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

    Public Sub RemoveMembers()
        Try
            GetSelectedMembers.Clear()
            ' AllMembersRemoved passes Nothing for the names and -1 for the level.
            RaiseEvent DimensionChanged(Me, New DimensionChangedEventArgs(Me.Dimension, Me.Hierarchy, DimensionChangedEventArgs.DimensionChangedAction.AllMembersRemoved, Nothing, Nothing, -1))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Scans from the end and removes only the last matching entry. The event reports the caller's
    ''' level, not a depth stored on the set.
    ''' </summary>
    Public Sub RemoveMember(ByVal uniqueName As String, ByVal level As Integer)
        Try
            Dim iterUniqueName As String
            For index As Integer = _SelectedMembers.Count - 1 To 0 Step -1
                Dim thisMDXSet As Brinolin.OLAP.Data.Interfaces.IMDXSet = CType(_SelectedMembers(index), Brinolin.OLAP.Data.Interfaces.IMDXSet)
                iterUniqueName = thisMDXSet.uniqueName
                If iterUniqueName = uniqueName Then
                    _SelectedMembers.RemoveAt(index)
                    RaiseEvent DimensionChanged(Me, New DimensionChangedEventArgs(Me.Dimension, Me.Hierarchy, DimensionChangedEventArgs.DimensionChangedAction.MemberRemoved, thisMDXSet.uniqueName, thisMDXSet.uniqueName, level))
                    Exit For
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only records the text and arms the timer. The tick runs the query with the manager's search
    ''' mode and result-keeping setting.
    ''' </summary>
    Public Sub Search(ByVal caption As String, ByVal enmSearchMode As Constant.SearchMode)
        Try
            _sSearchText = caption
            _tmrSearch.Enabled = True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Runs immediately without the timer. clearResult is converted with CBool, so "True", "False"
    ''' or numeric text work and other text throws.
    ''' </summary>
    Public Sub Search(ByVal searchText As String, ByVal searchType As Brinolin.OLAP.Constants.Constant.SearchMode, ByVal clearResult As String)
        Try
            Me.SearchImpl(searchText, searchType, CBool(clearResult))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Stops the timer, optionally discards earlier results, adds and runs the new SearchResult,
    ''' resizes the grid and scrolls to the new result. The Finally block always clears the search
    ''' text, so the title returns to the slicer text.
    ''' </summary>
    Private Sub SearchImpl(ByVal searchText As String, ByVal searchType As Brinolin.OLAP.Constants.Constant.SearchMode, ByVal clearResult As Boolean)
        Dim scrollToRow As Integer = 0
        Try
            _tmrSearch.Enabled = False
            Dim server As String = _container.Server
            Dim database As String = _container.Database
            Dim cube As String = _container.Cube
            Dim dimension As String = Me.Dimension
            Dim hierarchy As String = Me.Hierarchy

            Dim searchResult As New SearchResult(searchText, searchType)


            If clearResult Then
                _searchResultList.Clear()
            End If
            _searchResultList.Add(searchResult)
            searchResult.Search(_olapData, dimension, hierarchy)
            searchResult.Expanded = True

            'Update the flexgrids amount of rows
            SetRows()
            ' The first row of the new result is the member count plus its offset among the search
            ' rows; 40 members and an offset of 3 give TopRow 43. The cached cellset here is the
            ' one SetRows just fetched.
            scrollToRow = GetMemberCellSet(True).Axes(0).Positions.Count
            scrollToRow += _searchResultList.GetRow(searchResult)
            MemberGrid.TopRow = scrollToRow
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            Me.Refresh()
            MemberGrid.Redraw = True
            _sSearchText = String.Empty
        End Try
    End Sub


    ''' <summary>
    ''' Rows 0 to M-1 are ADOMD members, the next S rows come from the search results, and later
    ''' rows come from the named sets. With M = 40 and S = 5, row 42 is search value 2 and row 47 is
    ''' named set value 2. A negative row returns Nothing.
    ''' </summary>
    Public Function GetValue(ByVal row As Integer) As Object
        Dim totalMemberCount As Integer
        Dim totalSearchCount As Integer
        Dim oReturnValue As Object

        Try
            totalMemberCount = GetMemberCellSet(True).Axes(0).Positions.Count
            If row >= 0 And row <= totalMemberCount - 1 Then
                oReturnValue = GetMemberCellSet(True).Axes(0).Positions(row).Members(0)
            ElseIf row > totalMemberCount - 1 And row <= _searchResultList.GetRows() + totalMemberCount - 1 Then
                oReturnValue = _searchResultList.GetValue(row - totalMemberCount)

            ElseIf row > _searchResultList.GetRows() + totalMemberCount - 1 Then
                oReturnValue = _namedSetList.GetValue(row - totalMemberCount - _searchResultList.GetRows())
            End If

            Return oReturnValue
        Catch ex As Exception
            ' Unlike the other methods, this one rewraps as ApplicationException.
            Throw New ApplicationException(ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' The grid's row count is members plus search rows plus named-set rows counted against the
    ''' manager's OLAPData; 40 + 5 + 3 gives 48 rows. Afterwards the manager is told to recalculate.
    ''' </summary>
    Public Sub SetRows()
        Dim rows As Long = 0

        Try
			'Member
			GetMemberCellSet(False)
			rows += GetMemberCellSet(True).Axes(0).Positions.Count

			'Searchresult
            rows += _searchResultList.GetRows()

            'NamedSet
            rows += _namedSetList.GetRows(_container.OLAPData)

			_ExplorerMemberGrid.Rows.Count = rows

			_container.OLAPDataChangedImpl(Me.Dimension, Me.Hierarchy)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Cleans the text and runs at most one search per arming. The result is added to the earlier
    ''' ones only when the manager's AddSearchResultWhenSearching is set. The Finally block stops
    ''' the timer and clears the text even after an error.
    ''' </summary>
    Private Sub _tmrSearch_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _tmrSearch.Tick
        Try
            Dim enmSearchType As Constant.SearchMode = _container.GetSearchMode
            MDXBuilder.ClearDisallowedCharacters(_sSearchText)
            ' Length is used as a Boolean here, so any non-empty text triggers a search.
            If _sSearchText.Length Then
                SearchImpl(_sSearchText, enmSearchType, Not _container.AddSearchResultWhenSearching)
            End If
        Catch ex As Exception
            ' Errors are shown to the user and the timer is disabled; the Return still runs the
            ' Finally block.
            MessageBox.Show(ex.Message)
            _tmrSearch.Enabled = False
            Return
        Finally
            _tmrSearch.Stop()
            Dim grid As DimensionMemberGrid = GetGrid()
            grid.Redraw = True
            Refresh()
            _sSearchText = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Builds an MDX set literal from the members in the visible rows, TopRow to BottomRow; members
    ''' at "[A]" and "[B]" give "{[A],[B]}". Only COM objects, the ADOMD members, are counted. With
    ''' none, String.Empty is returned rather than "{}".
    ''' </summary>
    Public Function GetDisplayMemberSet() As String
        Dim item As Object

        Dim oMemberSet As New System.Text.StringBuilder
        Dim selectedMember As ADOMD.Member
        Dim memberCount As Integer = 0
        Dim i As Integer
        Dim uniqueName As String
        Dim grid As DimensionMemberGrid = GetGrid()
        oMemberSet.Append("{")
        For i = grid.TopRow To grid.BottomRow
            item = GetValue(i)
            If Not item Is Nothing Then
                If item.GetType.Name = "__ComObject" Then
                    memberCount += 1
                    selectedMember = CType(item, ADOMD.Member)
                    uniqueName = selectedMember.UniqueName
                    oMemberSet.Append(uniqueName & ",")
                End If
            End If
        Next

        ' Removes the trailing comma. When no member was appended this strips the "{", but that
        ' string is thrown away because memberCount is 0.
        If oMemberSet.Length Then
            oMemberSet = oMemberSet.Remove(oMemberSet.Length - 1, 1)
        End If
        oMemberSet.Append("}")

        If memberCount = 0 Then
            Return String.Empty
        Else
            Return oMemberSet.ToString
        End If
    End Function

    Private Function GetGrid() As DimensionMemberGrid
        Try
            Return MemberGrid
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Walks up from the last row; at a row whose node key is "Search Result" it removes that row
    ''' and every row below it.
    ''' </summary>
    Private Sub RemoveSearchResults()
        Try
            Dim grid As DimensionMemberGrid = GetGrid()
            For i As Integer = grid.Rows.Count - 1 To 0 Step -1
                If grid.Rows(i).Node.Key = "Search Result" Then
                    grid.Rows.RemoveRange(i, grid.Rows.Count - i)
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    Public ReadOnly Property SearchResultList() As SearchResultList
        Get
            Try
                Return _searchResultList
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Get
    End Property

    Public ReadOnly Property NamedSetList() As NamedSetList
        Get
            Try
                Return _namedSetList
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Fixed in the constructor from the container's highest index plus one.
    ''' </summary>
    Public ReadOnly Property Index() As Integer
        Get
            Return _iIndex
        End Get
    End Property


    ''' <summary>
    ''' Handles clicks on the control surface outside the title bar. A right click builds a context
    ''' menu from the parent each time, unlike the cached one on the title bar. A left click in the
    ''' resize zone starts the resize that MouseMove carries out and MouseUp ends.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Dim ctxMenu As ContextMenu
        Try
            'Checking if right mouse button was clicked...
            If e.Button = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then
                ctxMenu = ControlHelper.GetContextMenu(Me.Parent)
                ctxMenu.Show(Me, New Point(e.X, e.Y))
			ElseIf e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
                If CheckInResizeZone(New Point(e.X, e.Y)) = True Then
                    'Set the resize messures started
                    _bResize = True

                End If

            End If
        Catch ex As Exception
			Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' The grid's events are re-raised from this control with the grid as sender.
	''' </summary>
	Friend WithEvents _ExplorerMemberGrid As DimensionMemberGrid

	Private WithEvents _tmrCleanUp As Timer

    Private Sub _ExplorerMemberGrid_MemberClicked(ByVal sender As Object, ByVal e As MemberClickedEventArgs) Handles _ExplorerMemberGrid.MemberClicked
        RaiseEvent MemberClicked(sender, e)
    End Sub

    Private Sub _ExplorerMemberGrid_MouseUpEvent(ByVal sender As Object, ByVal e As EventArgs) Handles _ExplorerMemberGrid.MouseUpEvent
        RaiseEvent MouseUpEvent(sender, e)
    End Sub

    Private Sub _ExplorerMemberGrid_NamedSetClicked(ByVal sender As Object, ByVal e As NamedSetEventArgs) Handles _ExplorerMemberGrid.NamedSetClicked
        RaiseEvent NamedSetClicked(sender, e)
    End Sub

    ''' <summary>
    ''' Emptying the cache forces GetMemberCellSet(True) to query again; errors are ignored.
    ''' </summary>
    Private Sub _tmrCleanUp_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _tmrCleanUp.Tick
        Try
            _csMembers = Nothing
        Catch
        End Try
    End Sub

    Private Sub _ExplorerMemberGrid_BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs) Handles _ExplorerMemberGrid.BeforeContextMenuIsShown
        RaiseEvent BeforeContextMenuIsShown(sender, e)
    End Sub

    ''' <summary>
    ''' Adding or removing a named set is passed on as the general Changed event.
    ''' </summary>
    Private Sub _namedSetList_NamedSet(ByVal sender As Object, ByVal e As System.EventArgs) Handles _namedSetList.NamedRemoved, _namedSetList.NamedSetAdded
        RaiseEvent Changed(sender, e)
    End Sub

    ''' <summary>
    ''' Any change to the local selection switches IsSlicer and IsNamedSetSelected to the local
    ''' lists and hides the member count in the title.
    ''' </summary>
    Private Sub _SelectedMembers_MDXSetAdded(ByVal sender As Object, ByVal e As MDXSetEventArgs) Handles _SelectedMembers.MDXSetAdded
        _bDirty = True
    End Sub

    Private Sub _SelectedMembers_MDXSetRemoved(ByVal sender As Object, ByVal e As MDXSetEventArgs) Handles _SelectedMembers.MDXSetRemoved
        _bDirty = True
    End Sub

    ''' <summary>
    ''' A click in the grid area activates the control like the title bar does, but starts no drag.
    ''' </summary>
    Private Sub pnlContainer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlContainer.MouseDown
        Try
            Me.BringToFront()
            _container.ActiveExplorer = Me
            _container.Refresh()
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _ExplorerMemberGrid_IntelliSelect(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ExplorerMemberGrid.IntelliSelect
        Try
            RaiseEvent IntelliSelect(sender, e)
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _ExplorerMemberGrid_ActionContextMenuBeforeDisplayed(ByVal sender As Object, ByVal e As ActionEventArgs) Handles _ExplorerMemberGrid.ActionContextMenuBeforeDisplayed
        Try
            RaiseEvent ActionContextMenuBeforeDisplayed(sender, e)
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)

	''' <summary>
	''' Setting False discards both local selections, members and named sets, so the control goes
	''' back to answering from committed state. Setting True keeps them.
	''' </summary>
	Public Property IsDirty() As Boolean
		Get
			Return _bDirty
		End Get
		Set(ByVal Value As Boolean)
			_bDirty = Value
			If Value = False Then
				GetSelectedMembers.Clear()
				NamedSetsSelected.Clear()
			End If
		End Set
    End Property

    Public ReadOnly Property Dimension() As String
        Get
            Return _sDimension
        End Get
    End Property

    Public ReadOnly Property Hierarchy() As String
        Get
            Return _sHierarchy
        End Get
    End Property

    Public ReadOnly Property MemberGrid() As DimensionMemberGrid
        Get
            Return _ExplorerMemberGrid
        End Get
    End Property

    Private _sSearchText As String 'String that holds the string that user searching for
    Private _sDimension As String 'String that holds the name of the dimension for this view
    Private _sHierarchy As String
    ''' <summary>
    ''' Set in Explorer_MouseDown when a drag starts and cleared in Explorer_MouseUp.
    ''' </summary>
    Private _bdragging As Boolean
    Private _iIndex As Integer
    ''' <summary>
    ''' Negative grab point inside the title bar, set when a drag starts and added to the mouse
    ''' position in MouseMove.
    ''' </summary>
    Private _imousex As Integer
    Private _imousey As Integer
    Private _iStaticWidth As Integer
    Private _iDynamicLeft As Integer
    Private _iDynamicTop As Integer
    Private _iDynamicHeight As Integer
    Private _iDynamicWidth As Integer

	'A list that holds the Namedsets for the DimensionMemberView
	Friend WithEvents _namedSetList As NamedSetList

	'Declare global searchTimer. It determines how fast SearchString should be updated
	Friend WithEvents _tmrSearch As Timer


	''' <summary>
	''' -1 until a paint finds this dimension on an axis of the manager's query.
	''' </summary>
	Private _imageIndex As Integer

End Class

End Namespace
