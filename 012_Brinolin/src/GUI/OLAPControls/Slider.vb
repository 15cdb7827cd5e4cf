' Supplies small Windows Forms pieces for an OLAP grid: a draggable bar that reports its vertical
' position through cancellable events, a color swatch backed by a color dialog, event argument
' classes, stored column widths applied to a grid, a cube connection description, a member-name
' lookup in per-cube XML files, and a tree node carrying a report. A Slider drag runs OnMouseDown,
' which records the grab point, then OnMouseMove, which raises PositionBeforeChanged, moves the
' bar unless cancelled and raises PositionChanged, then OnMouseUp, which raises
' PositionAfterChanged. ColWidthList's two Add overloads replace any entry for the same column,
' and its ResizeCol methods drop entries whose column no longer exists in the grid. CustomColoring
' loads each cube's XML once and keeps it in shared fields for later lookups.
Imports System.Drawing.Color
Imports System.Drawing
Imports Brinolin.GUI.Controls

Namespace GUI.OLAPControls
	Public Class Slider
		Inherits Panel

#Region "Events"
		''' <summary>
		''' Raised on every mouse up with empty args, even if the pointer never moved while the
		''' button was down.
		''' </summary>
		Event PositionAfterChanged(ByVal sender As Object, ByVal e As EventArgs)
		''' <summary>
		''' Raised during a drag before Top changes; a handler sets Cancel to True to keep the bar
		''' where it is.
		''' </summary>
		Event PositionBeforeChanged(ByVal sender As Object, ByRef e As SliderEventArgs)
		''' <summary>
		''' Raised after Top has been updated, with the same args instance that
		''' PositionBeforeChanged received.
		''' </summary>
		Event PositionChanged(ByVal sender As Object, ByRef e As SliderEventArgs)
#End Region

#Region "Member variables"

		''' <summary>
		''' True between mouse down and mouse up; OnMouseMove only drags while it is set.
		''' </summary>
		Private _bMouseDown As Boolean
		''' <summary>
		''' Holds the grab point negated, so the Offset in OnMouseMove subtracts it and the grabbed
		''' pixel stays under the pointer.
		''' </summary>
		Private _iMouseX As Integer
		Private _iMouseY As Integer

		Private _toolTip As System.Windows.Forms.ToolTip

		''' <summary>
		''' Copied into every SliderEventArgs so a single handler can tell the Min bar from the Max
		''' bar.
		''' </summary>
		Dim _enmSliderType As SliderType

#End Region

#Region "Member enums & const"
		Enum SliderType
			Min
			Max
		End Enum
#End Region

#Region "Constructor"

		Public Sub New(ByVal slider As SliderType)
			_enmSliderType = slider
			Init()
		End Sub

		Private Sub Init()
			Try
				' Four pixels tall, which matches the two 2-pixel stripes drawn in OnPaint.
				Height = 4
				Width = 30
				_bMouseDown = False
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			End Try
		End Sub

#End Region

		Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
			Try
				' The top two rows are white and the bottom two light gray; any painting exception
				' is ignored.
				e.Graphics.FillRectangle(Brushes.White, New Rectangle(0, 0, Me.Width, 2))
				e.Graphics.FillRectangle(Brushes.LightGray, New Rectangle(0, 2, Me.Width, 2))
			Catch ex As Exception
			End Try

		End Sub

		Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
			Me.Cursor = System.Windows.Forms.Cursors.Hand
		End Sub

		Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End Sub

		Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
			_bMouseDown = True
			_iMouseX = -e.X
			_iMouseY = -e.Y
		End Sub

		Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
			_bMouseDown = False
			RaiseEvent PositionAfterChanged(Me, New EventArgs)
		End Sub

		Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
			Try
				If _bMouseDown Then
					' The pointer is converted from slider coordinates to screen coordinates and
					' then to parent coordinates, because the slider itself moves while it is
					' dragged.
					Dim pScreen As Point = PointToScreen(New Point(e.X, e.Y))
					Dim pParentClient As New Point
					pParentClient = Parent.PointToClient(pScreen)
					pParentClient.Offset(_iMouseX, _iMouseY)
					' Y is the parent-relative top the bar would have with the grab point under
					' the pointer, e.g. grabbed at y=1 with the pointer at parent y=101 gives 100.
					Dim args As New SliderEventArgs(_enmSliderType, pParentClient.Y)
					RaiseEvent PositionBeforeChanged(Me, args)
					If Not args.Cancel Then
						' Continuing the example, Height / 2 is 2 for the default height, so Top
						' becomes 98.
						Top = pParentClient.Y - Height / 2
						RaiseEvent PositionChanged(Me, args)
					End If
				End If
			Catch ex As Exception
				' Errors go to ClientHelper.HandleException instead of propagating out of the
				' mouse handler.
				ClientHelper.HandleException(ex)
			End Try

		End Sub
	End Class

	''' <summary>
	''' A 12 by 12 swatch filled with the chosen color; clicking it lets the user pick a new color.
	''' </summary>
	Public Class ColorSelector
		Inherits Panel

#Region "Member variables"
		Private Const _iWidth As Integer = 12
		Private Const _iHeight As Integer = 12

		Private _color As Color

#End Region
#Region "Constructor"

		Public Sub New()
			Init()
		End Sub

#End Region

#Region "Properties"

		''' <summary>
		''' Through a ColorSelector reference, Enabled reads and writes Visible, so disabling it
		''' hides the swatch.
		''' </summary>
		Public Overloads Property Enabled() As Boolean
			Get
				Return Me.Visible
			End Get
			Set(ByVal Value As Boolean)
				Me.Visible = Value
			End Set
		End Property

		''' <summary>
		''' Setting this does not raise ColorChanged or call Invalidate; only a choice made in the
		''' dialog raises the event.
		''' </summary>
		Public Property ColorSelected() As Color
			Get
				Return _color
			End Get
			Set(ByVal Value As Color)
				_color = Value
			End Set
		End Property

#End Region
#Region "Events"

		Event ColorChanged(ByVal sender As Object, ByVal e As ColorSelectorEventArgs)

#End Region
#Region "Private stuff"
		Private Sub Init()
			Me.Width = _iWidth
			Me.Height = _iHeight
			Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
			' Transparent until a color is set or picked.
			_color = Color.Transparent
		End Sub

#End Region
#Region "Overloaded events"

		Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
			Try
				Dim rect As New RectangleF(0, 0, Me.Width, Me.Height)
				' A new brush is created for each paint and disposed by Using; paint errors are
				' ignored.
				Using brush As New SolidBrush(_color)
					e.Graphics.FillRectangle(brush, rect)
				End Using
			Catch ex As Exception
			End Try
		End Sub

		Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
			Try
				Dim _colorDialog As New ColorDialog
				Dim dr As DialogResult = _colorDialog.ShowDialog

				' If the dialog is cancelled, the color stays unchanged and no event is raised.
				If dr = DialogResult.OK Then
					_color = _colorDialog.Color
					RaiseEvent ColorChanged(Me, New ColorSelectorEventArgs(_color))
				End If

			Catch ex As Exception
				ClientHelper.HandleException(ex)
			End Try
		End Sub

#End Region


	End Class

	''' <summary>
	''' Not derived from EventArgs; Cancel starts False and is the only value handlers can change.
	''' </summary>
	Public Class SliderEventArgs

#Region "Member variables"

		Private _bCancel As Boolean
		Private _iY As Integer

#End Region

#Region "Constructor"

		Public Sub New(ByVal slider As Slider.SliderType, ByVal y As Integer)
			_bCancel = False
			_iY = y
			enmSliderType = slider
		End Sub

#End Region


		Private enmSliderType As Slider.SliderType
		ReadOnly Property SliderType() As Slider.SliderType
			Get
				Return enmSliderType
			End Get
		End Property
		Property Cancel() As Boolean
			Get
				Return _bCancel
			End Get
			Set(ByVal Value As Boolean)
				_bCancel = Value
			End Set
		End Property

		''' <summary>
		''' Declared without a type, so it returns the Integer boxed as Object.
		''' </summary>
		ReadOnly Property Y()
			Get
				Return _iY
			End Get
		End Property
	End Class

	Public Class ColorSelectorEventArgs

#Region "Member variables"

		Private _color As Color

#End Region

#Region "Constructor"

		Public Sub New(ByVal colorSelected As Color)
			_color = colorSelected
		End Sub

#End Region

#Region "Properties"

		Public Property ColorSelected() As Color
			Get
				Return _color
			End Get
			Set(ByVal Value As Color)
				_color = Value
			End Set
		End Property

#End Region
	End Class

	''' <summary>
	''' Holds a fixed minimum and maximum pair that is set only in the constructor.
	''' </summary>
	Public Class ColorSliderEventArgs
		ReadOnly Property MinValue() As Decimal
			Get
				Return _dMinValue
			End Get
		End Property

		Private _dMinValue As Decimal

		ReadOnly Property MaxValue() As Decimal
			Get
				Return _dMaxValue
			End Get
		End Property
		Private _dMaxValue As Decimal

		Public Sub New(ByVal MinValue As Decimal, ByVal MaxValue As Decimal)
			Try
				_dMinValue = MinValue
				_dMaxValue = MaxValue
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			End Try
		End Sub
	End Class

	''' <summary>
	''' A stored width for one grid column index; UserSet marks widths the two-argument constructor
	''' does not, since that constructor sets it to False.
	''' </summary>
	Public Class ColWidth

		Private _iCol As Integer
		Private _iColWidth As Integer
		Private _bUserSet As Boolean

		Public Sub New(ByVal col As Integer, ByVal colWidth As Integer)
			Try
				_iCol = col
				_iColWidth = colWidth
				_bUserSet = False
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			End Try
		End Sub

		Public Sub New(ByVal col As Integer, ByVal colWidth As Integer, ByVal userSet As Boolean)
			Try
				_iCol = col
				_iColWidth = colWidth
				_bUserSet = userSet
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			End Try
		End Sub

		Property UserSet() As Boolean
			Get
				Return _bUserSet
			End Get
			Set(ByVal Value As Boolean)
				_bUserSet = Value
			End Set
		End Property

		Property Col() As Integer
			Get
				Return _iCol
			End Get
			Set(ByVal Value As Integer)
				_iCol = Value
			End Set
		End Property

		Property Width() As Integer
			Get
				Return _iColWidth
			End Get
			Set(ByVal Value As Integer)
				_iColWidth = Value
			End Set
		End Property
	End Class
End Namespace

''' <summary>
''' An ArrayList of ColWidth items looked up by column index through a linear Find.
''' </summary>
Public Class ColWidthList
	Inherits System.Collections.ArrayList

	''' <summary>
	''' Any existing entry for the column is removed first, so the new entry goes to the end of the
	''' list with UserSet False.
	''' </summary>
	Public Overloads Sub Add(ByVal col As Integer, ByVal colWidth As Integer)
		Try
			If Not Find(col) Is Nothing Then
				Remove(col)
			End If
			Dim colWidth_ As New GUI.OLAPControls.ColWidth(col, colWidth, False)
			MyBase.Add(colWidth_)
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub

	''' <summary>
	''' Declared without a return type, so the Boolean comes back as Object; an absent column gives
	''' False.
	''' </summary>
	Function IsUserSet(ByVal col As Integer)
		Dim bReturn As Boolean = False
		Try

			Dim colWidth As Brinolin.GUI.OLAPControls.ColWidth = Find(col)
			If Not colWidth Is Nothing Then
				bReturn = colWidth.UserSet
			End If

			Return bReturn

		Catch ex As Exception

			Throw New Exception(ex.Message, ex)

		End Try

	End Function

	Public Overloads Sub Add(ByVal col As Integer, ByVal colWidth As Integer, ByVal userSet As Boolean)
		Try
			If Not Find(col) Is Nothing Then
				Remove(col)
			End If
			Dim colWidth_ As New GUI.OLAPControls.ColWidth(col, colWidth, userSet)
			MyBase.Add(colWidth_)
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub
	''' <summary>
	''' Only widens a column unless override is True, e.g. grid width 80 and stored 100 gives 100,
	''' while stored 60 leaves 80; an entry whose column is outside the grid is removed.
	''' </summary>
	Public Sub ResizeCol(ByVal grid As GUI.OLAPControls.OLAPGrid, ByVal col As Integer, ByVal override As Boolean)
		Try
			Dim colWidth As GUI.OLAPControls.ColWidth = Find(col)
			If Not colWidth Is Nothing Then
				If col < grid.Cols.Count And col >= 0 Then
					If grid.Cols(col).Width < colWidth.Width Or override Then
						grid.Cols(col).Width = colWidth.Width
					End If
				Else
					MyBase.Remove(colWidth)
				End If
			End If
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try

	End Sub
	''' <summary>
	''' The same as the override version with override False: widths only grow.
	''' </summary>
	Public Sub ResizeCol(ByVal grid As GUI.OLAPControls.OLAPGrid, ByVal col As Integer)
		Try
			Dim colWidth As GUI.OLAPControls.ColWidth = Find(col)
			If Not colWidth Is Nothing Then
				If col < grid.Cols.Count And col >= 0 Then
					If grid.Cols(col).Width < colWidth.Width Then
						grid.Cols(col).Width = colWidth.Width
					End If
				Else
					MyBase.Remove(colWidth)
				End If
			End If
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try

	End Sub

	''' <summary>
	''' The loop runs backwards because ResizeCol may remove the current entry, and removal only
	''' shifts items that have already been visited.
	''' </summary>
	Public Sub ResizeCols(ByVal grid As GUI.OLAPControls.OLAPGrid)
		Try
			For i As Integer = Count - 1 To 0 Step -1
				Dim colWidth As GUI.OLAPControls.ColWidth = DirectCast(Me(i), GUI.OLAPControls.ColWidth)
				ResizeCol(grid, colWidth.Col)
			Next
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub


	Public Sub ResizeCols(ByVal grid As GUI.OLAPControls.OLAPGrid, ByVal override As Boolean)
		Try
			For i As Integer = Count - 1 To 0 Step -1
				Dim colWidth As GUI.OLAPControls.ColWidth = DirectCast(Me(i), GUI.OLAPControls.ColWidth)
				ResizeCol(grid, colWidth.Col, override)
			Next
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub

	''' <summary>
	''' Removes the first entry for the column; does nothing when none exists.
	''' </summary>
	Public Overloads Function Remove(ByVal col As Integer)
		Try
			Dim colWidth As GUI.OLAPControls.ColWidth
			colWidth = Find(col)
			If Not colWidth Is Nothing Then
				MyBase.Remove(colWidth)
			End If
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

	''' <summary>
	''' Returns the first entry whose Col matches, or Nothing.
	''' </summary>
	Public Function Find(ByVal col As Integer) As GUI.OLAPControls.ColWidth
		Try
			Dim bFound As Boolean = False
			Dim colWidth As GUI.OLAPControls.ColWidth
			' For Each casts every item to ColWidth, so a different object added through the
			' inherited Add(Object) makes this throw.
			For Each colWidth In Me
				If colWidth.Col = col Then
					bFound = True
					Exit For
				End If
			Next
			' bFound is needed because when the loop ends without a match, colWidth still holds
			' the last item.
			If bFound Then
				Return colWidth
			Else
				Return Nothing
			End If
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

	''' <summary>
	''' True removes only entries not set by the user; False clears every entry. The loop runs
	''' backwards so RemoveAt does not skip items.
	''' </summary>
	Public Overloads Sub Remove(ByVal keepUserSet As Boolean)
		Try
			Dim i As Integer
			Dim colWidth As GUI.OLAPControls.ColWidth
			For i = MyBase.Count - 1 To 0 Step -1
				colWidth = DirectCast(MyBase.Item(i), GUI.OLAPControls.ColWidth)
				If keepUserSet Then
					If Not colWidth.UserSet Then
						MyBase.RemoveAt(i)
					End If
				Else
					MyBase.RemoveAt(i)
				End If
			Next
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub

End Class

Namespace GUI.OLAPControls
	''' <summary>
	''' Describes a cube by server, database, cube name and provider; the provider can only be set
	''' through the constructor.
	''' </summary>
	Public Class Cube

		Property Server() As String
			Get
				Return _sServer
			End Get
			Set(ByVal Value As String)
				_sServer = Value
			End Set
		End Property
		Private _sServer As String

		Property Database() As String
			Get
				Return _sDatabase
			End Get
			Set(ByVal Value As String)
				_sDatabase = Value
			End Set
		End Property
		Private _sDatabase As String

		Property Cube() As String
			Get
				Return _sCube
			End Get
			Set(ByVal Value As String)
				_sCube = Value
			End Set
		End Property
		Private _sCube As String

		ReadOnly Property Provider() As String
			Get
				Return _sProvider
			End Get
		End Property
		Private _sProvider As String

		Public Sub New(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal provider As String)
			_sServer = server
			_sDatabase = database
			_sCube = cube
			_sProvider = provider
		End Sub

		''' <summary>
		''' Returns only the cube name, which list controls show as the item text.
		''' </summary>
		Public Overrides Function ToString() As String
			Return _sCube
		End Function
	End Class
End Namespace

Public Class CustomColoring
	''' <summary>
	''' The loaded documents are shared by all callers and loaded at most once each.
	''' </summary>
	Private Shared _memberDocUtfall As System.Xml.XmlDocument
	Private Shared _memberDocPrognos As System.Xml.XmlDocument
	Private Shared DOCUMENT_PATH As String

	Private Shared Sub GetXMLDocument(ByVal cube As String)
		Try
			' The cube name is appended directly, e.g. "Utfall" gives
			' StartupPath\Adaption\WritebackMemberNamesUtfall.xml.
			DOCUMENT_PATH = System.Windows.Forms.Application.StartupPath & "\Adaption\WritebackMemberNames" & cube & ".xml"
			If cube = "Utfall" Then
				If _memberDocUtfall Is Nothing Then
					If System.IO.File.Exists(DOCUMENT_PATH) Then
						_memberDocUtfall = New System.Xml.XmlDocument
						' With no resolver, Load does not fetch external DTDs or entities.
						_memberDocUtfall.XmlResolver = Nothing
						_memberDocUtfall.Load(DOCUMENT_PATH)
					Else
						' A missing file ends the lookup with an ArgumentException, which the
						' outer Catch then wraps.
						Throw New ArgumentException("File '" & DOCUMENT_PATH & "' does not exist.")
					End If
				End If
			ElseIf cube = "Prognos" Then
				If _memberDocPrognos Is Nothing Then
					If System.IO.File.Exists(DOCUMENT_PATH) Then
						_memberDocPrognos = New System.Xml.XmlDocument
						_memberDocPrognos.XmlResolver = Nothing
						_memberDocPrognos.Load(DOCUMENT_PATH)
					Else
						Throw New ArgumentException("File '" & DOCUMENT_PATH & "' does not exist.")
					End If
				End If
			End If
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub

	''' <summary>
	''' Picks the cached document for the cube, loads it if needed, then reads the shared field
	''' again because the local copy was Nothing before loading. A cube other than "Utfall" or
	''' "Prognos" leaves memberDoc Nothing, so the query throws.
	''' </summary>
	Public Shared Function ExistsMember(ByVal cube As String, ByVal member As String) As Boolean
		Try
			Dim memberDoc As System.Xml.XmlDocument
			If cube = "Utfall" Then
				memberDoc = _memberDocUtfall
			ElseIf cube = "Prognos" Then
				memberDoc = _memberDocPrognos
			End If

			If memberDoc Is Nothing Then
				GetXMLDocument(cube)
			End If

			If cube = "Utfall" Then
				memberDoc = _memberDocUtfall
			ElseIf cube = "Prognos" Then
				memberDoc = _memberDocPrognos
			End If

			' For member "Sales" the query is XML/WritebackMember[@Member="Sales"]; any matching
			' node means True.
			Dim node As System.Xml.XmlNode = memberDoc.SelectSingleNode("XML/WritebackMember[@Member=" & Chr(34) & member & Chr(34) & "]")
			If node Is Nothing Then
				Return False
			Else
				Return True
			End If
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
End Class

Namespace GUI.OLAPControls
	''' <summary>
	''' A tree node that carries the Report given at construction, which can only be read
	''' afterwards.
	''' </summary>
	Public Class DependantReportTreeNode
		Inherits System.Windows.Forms.TreeNode

		Private _report As Report

		Public ReadOnly Property Report() As Report
			Get
				Return _report
			End Get
		End Property

		Public Sub New(ByVal text As String, ByVal report As Report)
			Me.Text = text
			Me._report = report
		End Sub

	End Class
End Namespace
