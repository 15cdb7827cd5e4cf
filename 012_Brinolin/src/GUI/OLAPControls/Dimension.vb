' Defines the tile that shows one dimension, with an optional hierarchy, on the row or column axis
' of an OLAP layout. It also defines a sortable name pair and a list type that holds such tiles. A
' tile paints itself with a close mark and removes itself from its axis when that mark is clicked.
' Otherwise it can be dragged: mouse-down lifts it off its axis onto the form, mouse-move follows
' the cursor and has the layout manager move it between or within axes, and mouse-up puts it back
' on whichever axis now lists it. The layout manager, reached as the parent of the owner control,
' holds the axis lists and does the moving and arranging.
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Constants.OLAPConstants
Imports System.Drawing.Drawing2D
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.OLAPControls.Axes


Namespace GUI.OLAPControls

    ''' <summary>
    ''' A tile control for one dimension/hierarchy pair. It must be created with an owner whose
    ''' parent is a LayoutManager, because painting and every mouse handler reach the manager
    ''' through that owner.
    ''' </summary>
    Public Class Dimension

        ''' <summary>
        ''' Raised once for every mouse move that arrives while a drag is in progress, after any
        ''' axis change for that move has been made.
        ''' </summary>
        Public Event DimensionMoving(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Event DimensionMouseDown(ByVal sender As Object, ByVal e As System.EventArgs)
        Private _sDimension As String
        Private _sHierarchy As String
        Private _bDrawClose As Boolean
        ''' <summary>
        ''' True from a mouse-down on the header of a movable tile until the next mouse-up. It
        ''' selects the highlighted background and gates the work done in OnMouseMove.
        ''' </summary>
        Private _bDragging As Boolean
        ''' <summary>
        ''' Together with _iMouseY, holds the negated point inside the tile where it was grabbed.
        ''' Offsetting the cursor's form position by these values gives the tile's top-left corner.
        ''' </summary>
        Private _iMouseX As Integer
        Private _iMouseY As Integer
        ''' <summary>
        ''' The axis control passed in at construction. It is kept for the whole drag, so the layout
        ''' manager stays reachable even while Parent is the form.
        ''' </summary>
        Private _owner As Control

        Public Const DEFAULT_HEIGHT As Integer = 25

        Public Sub New(ByVal owner As Control, ByVal dimension As String, ByVal hierarchy As String)
            Try
                'This call is required by the Windows Form Designer.
                InitializeComponent()

                'Remove the background paint event
                '(the dimesnion paints the background)
                Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
                ' Double buffering with user painting lets OnPaint draw the whole tile at once.
                ' ResizeRedraw repaints it after a size change.
                Me.SetStyle(ControlStyles.DoubleBuffer, True)
                Me.SetStyle(ControlStyles.UserPaint, True)
                Me.SetStyle(ControlStyles.ResizeRedraw, True)

                Me._sDimension = dimension
                Me._sHierarchy = hierarchy
                Me._bDrawClose = False
                Me._owner = owner

                ' The tooltip shows the dimension, then the hierarchy between spaces when there is
                ' one. The hierarchy must not be Nothing, since its Length is read here, in
                ' OnPaint and in DimensionGroup.
                Me.toolTipDimension.SetToolTip(Me, Me._sDimension & IIf(Me._sHierarchy.Length = 0, String.Empty, " " & Me._sHierarchy & " "))

                'Add any initialization after the InitializeComponent() call
                Me.Initialize()
            Catch ex As Exception
                ' Failures are rethrown as a plain Exception that keeps the message and carries
                ' the original as its inner exception.
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ''' <summary>
        ''' An instance field set from DEFAULT_HEIGHT, so a new tile starts as a 25 by 25 square.
        ''' The initializer runs before the constructor body calls Initialize.
        ''' </summary>
        Public DEFAULT_WIDTH As Integer = DEFAULT_HEIGHT

        Private Sub Initialize()
            Try
                Me.Height = DEFAULT_HEIGHT
                Me.Width = DEFAULT_WIDTH

                Me.AllowDrop = True

                Me._bDragging = False
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        Public ReadOnly Property d() As String
            Get
                Return Me._sDimension
            End Get
        End Property

        Public ReadOnly Property Hierarchy() As String
            Get
                Return Me._sHierarchy
            End Get
        End Property

        ''' <summary>
        ''' Returns the current Parent rather than the owner passed to the constructor. During a
        ''' drag this is the form.
        ''' </summary>
        Public ReadOnly Property Owner() As Object
            Get
                Return Me.Parent
            End Get
        End Property

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Try
                ' For example, dimension "Time" with hierarchy "Fiscal" draws "Time Fiscal", and
                ' an empty hierarchy draws just "Time".
                Dim strText As String = Me._sDimension & IIf(Me._sHierarchy.Length = 0, String.Empty, " " & Me._sHierarchy)

                'LEFT MARGIN FOR TEXT
                Dim nMargin As Integer = 4

                'SO STRING AT CENTER
                Dim nTop As Integer = CInt((Me.Height - e.Graphics.MeasureString(strText, Me.Font).Height) / 2)
                ' No wrapping plus ellipsis trimming keeps a long name on one line, cut off with
                ' "..." at the edge of the text rectangle.
                Dim stringFormat As New StringFormat
                stringFormat.Trimming = StringTrimming.EllipsisCharacter
                stringFormat.Alignment = StringAlignment.Near
                stringFormat.LineAlignment = StringAlignment.Near
                stringFormat.FormatFlags = StringFormatFlags.NoWrap

                'FILL BACKGROUND
                Dim r As New RectangleF(0, 0, Me.Width, Me.Height)


                Dim bg As LinearGradientBrush

                ' The owner's LayoutManager member is reached late-bound. If it is disabled, the
                ' tile is flat grey. If it is enabled, a dragged tile is flat steel blue and any
                ' other tile shades from grey to white.
                If CType(Me._owner, Object).LayoutManager.Enabled Then
                    If _bDragging Then
                        bg = New LinearGradientBrush(r, Color.LightSteelBlue, Color.LightSteelBlue, LinearGradientMode.BackwardDiagonal)
                    Else
                        bg = New LinearGradientBrush(r, Color.LightGray, Color.White, LinearGradientMode.BackwardDiagonal)
                    End If
                Else
                    bg = New LinearGradientBrush(r, Color.LightGray, Color.LightGray, LinearGradientMode.BackwardDiagonal)
                End If

                e.Graphics.FillRectangle(bg, r)
                ' The brush is created on every paint, so it is disposed here after the fill.
                bg.Dispose()

                'DRAW BOX
                e.Graphics.DrawRectangle(Pens.Black, 0, 0, CInt(Me.Width - 1), CInt(Me.Height - 1))

                'DRAW TEXT
                r = New RectangleF(nMargin, nTop, Me.Width - 15, Me.Height)
                ' The text rectangle is 15 pixels narrower than the tile so the name never runs
                ' into the close mark. A 25-pixel tile leaves 10 pixels for text.
                e.Graphics.DrawString(strText, Me.Font, Brushes.Black, r, stringFormat)
                stringFormat.Dispose()


                'DRAW X
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

                ' The two lines form the close X. They span x from Width-12 to Width-6 and y from
                ' 8 to Height-8, which on a 25 by 25 tile is 13 to 19 by 8 to 17.
                e.Graphics.DrawLine(Pens.Black, CInt(Me.Width - 12), 8, CInt(Me.Width - 6), CInt(Me.Height - 8))

                e.Graphics.DrawLine(Pens.Black, CInt(Me.Width - 6), 8, CInt(Me.Width - 12), CInt(Me.Height - 8))
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Refresh repaints the tile at once instead of waiting for the next paint message.
        ''' </summary>
        Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
            Try
                Me._bDrawClose = True

                Me.Refresh()
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
            Try
                Me._bDrawClose = False

                Me.Refresh()
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' The layout manager is the owner's parent. If that parent is not a LayoutManager, the
        ''' cast failure is rethrown as an ApplicationException.
        ''' </summary>
        Private Function GetLayoutManager() As LayoutManager
            Try
                Return CType(_owner.Parent(), LayoutManager)
            Catch ex As Exception
                Throw New ApplicationException(ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' Marks this tile as the active one, then either removes it from its axis or starts a
        ''' drag.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            Try
                Me.GetLayoutManager.DimensionActive = Me

                'FIND OUT IF THEY CLICKED IN THE X AREA WITH THE TOP RIGHT CORNER
                'TO REMOVE DIMENSION
                If (e.X > Me.Width - 13) Then
                    ' A click right of Width-13 (x 13 to 24 on the default width) counts as the
                    ' close X. The parent's exact type picks the axis to remove from. Any other
                    ' parent type falls through without removing anything.
                    If CType(Me.Parent, Object).GetType Is GetType(Rows) Then
                        Me.GetLayoutManager.RemoveDimension(Axis.Row, Me.d, Me.Hierarchy, e.Button)
                        Exit Sub
                    End If

                    If CType(Me.Parent, Object).GetType Is GetType(Cols) Then
                        Me.GetLayoutManager.RemoveDimension(Axis.Column, Me.d, Me.Hierarchy, e.Button)
                        Exit Sub
                    End If

                Else

                    'CLICKED THE HEADER
                    If Me.GetLayoutManager.DimensionsCanBeMoved Then

                        'SET FORM REFERENCE FOR MOVING THE DIMENSION
                        Dim frm As Form = Me.GetProjectForm
                        ' The tile is lifted off its axis control so that it can float on the form
                        ' above the axes while it is dragged.
                        Dim cntrl As Control = Me.Parent

                        'REMOVE THE DIMENSION FROM THE PARENT CONTROL BECAUSE
                        'WE ARE GOING TO MOVE IT
                        cntrl.Controls.Remove(Me)

                        'SET MOVE POINTS
                        Dim sX As Integer
                        Dim sY As Integer
                        Dim p As Point = cntrl.PointToClient(Control.MousePosition)

                        ' sX keeps the horizontal distance between the cursor and the tile's left
                        ' edge. The tile is then placed on the form at the same distance from the
                        ' cursor.
                        sX = p.X - Me.Left
                        sY = p.Y - 32

                        ' Convert the location into coordinates relative to the form.

                        p = CType(frm, Control).PointToClient(Control.MousePosition)

                        ' Move the control to the new location.
                        Me.Left = p.X - sX
                        Me.Top = p.Y - sY

                        'ADD DIMENSION TO FORM AND BRING TO THE FRONT
                        Me.Visible = False
                        ' The tile is hidden while it changes parent and shown again once it sits
                        ' on the form.
                        CType(frm, Control).Controls.Add(Me)

                        Me.Visible = True

                        'SET DRAGGING PROPERTIES
                        Me._bDragging = True
                        Me.Cursor = Cursors.SizeAll
                        ' For example, a grab at (10, 5) stores (-10, -5). OnMouseMove then places
                        ' the tile 10 pixels left of and 5 pixels above the cursor.
                        Me._iMouseX = -e.X
                        Me._iMouseY = -e.Y

                        Me.BringToFront()
                        Me.Refresh()

                        ' Capturing the mouse sends every later move and the mouse-up here, even
                        ' when the cursor leaves the tile.
                        Me.Capture = True
                    End If
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Ends a drag by docking the tile on whichever axis the layout manager now lists it under.
        ''' </summary>
        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim isRow As Boolean
            Dim parent As Control
            Try
                'STOP DRAGGING
                Me._bDrawClose = False

                If Me._bDragging Then
                    Me._bDragging = False
                    Me.Refresh()

                    ' We're now going to dock the Dimension to a new control.
                    Dim dimens As Dimension = Me.GetLayoutManager.FindDimension(Axis.Column, Me.d, Me.Hierarchy)

                    ' If the column axis holds an entry with this dimension and hierarchy, the
                    ' tile goes back to the columns. Otherwise it goes back to the rows. This
                    ' relies on OnMouseMove having already moved it in the manager's lists.
                    If Not (dimens Is Nothing) Then
                        parent = Me.GetLayoutManager.Cols
                        isRow = False
                    Else
                        parent = Me.GetLayoutManager.Rows
                        isRow = True
                    End If

                    ' Take the Dimension off the form and put it back on its axis.
                    CType(Me.GetProjectForm, Control).Controls.Remove(Me)
                    ' After leaving the form the tile is added to its axis control, and
                    ' ArrangeDimensions then lays out the axis again.
                    parent.Controls.Add(Me)

                    'REARRANGE DIMENSIONS
                    Me.GetLayoutManager.ArrangeDimensions()
                End If

            Catch ex As Exception
                ClientHelper.HandleException(ex)
            Finally
                ' The cursor is reset even when docking throws. This undoes the SizeAll cursor set
                ' in OnMouseDown.
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        Public ReadOnly Property Dragging() As Boolean
            Get
                Return Me._bDragging
            End Get
        End Property

        ''' <summary>
        ''' Returns the form that holds the tile. If FindForm throws, the error is handled and the
        ''' result is Nothing.
        ''' </summary>
        Private Function GetProjectForm() As Form
            Try
                Dim frm As Form = Me.FindForm
                GetProjectForm = frm
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Function

        ''' <summary>
        ''' While dragging, moves the tile after the cursor and changes its axis or its place on an
        ''' axis to match where the cursor is over the layout manager.
        ''' </summary>
        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            Try
                Dim hasDuplicate As Boolean = False
                Dim valid As Boolean = True
                If Me._bDragging Then

                    'SET PARENT REFERENCE TO FORM
                    Dim frm As Form = Me.GetProjectForm
                    Dim curxy As Point = CType(frm, Control).PointToClient(Control.MousePosition)

                    ' Example: the cursor at form point (100, 200) with a stored offset of (-10,
                    ' -5) gives the tile position (90, 195).
                    curxy.Offset(Me._iMouseX, Me._iMouseY)

                    ' Test if the location of the control is still
                    ' on the form and if not, correct it.
                    If curxy.X < 6 Then valid = False

                    ' The tile must stay at least 6 pixels inside the left, right and bottom edges
                    ' of the form, and at least 60 pixels below its top.
                    If (curxy.X + Me.Width > CType(frm, Control).Width - 6) Then valid = False

                    If curxy.Y < 60 Then valid = False

                    If (curxy.Y + Me.Height > CType(frm, Control).Height - 6) Then valid = False

                    'SET THE DIMENSION LOCATION
                    If valid Then
                        ' If the new position breaks a limit, the tile stays where it last was.
                        ' The axis checks below still run for this move.
                        Me.Left = curxy.X
                        Me.Top = curxy.Y
                    End If

                    ' Locate the parent where the mouse is
                    If (CType(Me.GetLayoutManager, Control).ClientRectangle.Contains(CType(Me.GetLayoutManager, Control).PointToClient(Control.MousePosition))) Then

                        Dim parent As Object
                        Dim index As Integer
                        Dim isRow As Boolean
                        Dim xy As Point = CType(Me.GetLayoutManager, Control).PointToClient(Control.MousePosition)

                        ' The left half of the layout manager stands for the column axis and the
                        ' right half for the row axis.
                        If xy.X < CType(Me.GetLayoutManager, Control).Width / 2 Then
                            parent = Me.GetLayoutManager.Cols
                            isRow = False
                        Else
                            parent = Me.GetLayoutManager.Rows
                            isRow = True
                        End If

                        ' Get the index relative to the parent I am over and I 
                        ' want to use this index if I end up inserting Dimension there.
                        ' first, we need to make sure it's not the parent we got 
                        ' this Dimension from.
                        index = parent.DimensionList.IndexOf(Me)
                        ' A negative index means the tile is not yet on the hovered axis. It is
                        ' then moved from the other axis to the end of this one. The FindDimension
                        ' check stops a second entry with the same name pair.
                        If index < 0 Then

                            If isRow Then
                                If Me.GetLayoutManager.FindDimension(Axis.Row, Me.d, Me.Hierarchy) Is Nothing Then
                                    Me.GetLayoutManager.MoveDimension(Axis.Column, Axis.Row, Me.GetLayoutManager.Cols.DimensionList.IndexOf(Me), Me.GetLayoutManager.Rows.DimensionList.Count, False)
                                End If

                            Else
                                If Me.GetLayoutManager.FindDimension(Axis.Column, Me.d, Me.Hierarchy) Is Nothing Then
                                    Me.GetLayoutManager.MoveDimension(Axis.Row, Axis.Column, Me.GetLayoutManager.Rows.DimensionList.IndexOf(Me), Me.GetLayoutManager.Cols.DimensionList.Count, False)
                                End If

                            End If

                        End If

                        ' The index is read again because the move above may have put the tile on
                        ' this axis.
                        index = parent.dimensionlist.indexof(Me)

                        ' So If we have a valid parent And we got an Dimension layer
                        ' from the drag Then let's check for a duplicate
                        Dim dimens As Dimension
                        ' Finds the first other tile whose horizontal band, across the full width
                        ' of its parent, holds the cursor. This tile then moves to that tile's
                        ' position on the same axis.
                        For Each dimens In parent.DimensionList
                            If dimens IsNot Me Then
                                ' Here we test to see If it's under the mouse
                                Dim rect As System.Drawing.Rectangle = New Rectangle( _
                                                            0, dimens.Bounds.Y, _
                                                            dimens.Parent.Width, _
                                                            dimens.Bounds.Height)

                                If (rect.Contains(parent.PointToClient(Control.MousePosition))) Then
                                    ' So we set our duplicate flag to true And in the
                                    ' process of checking we might as well get the 
                                    ' layer to swap places with. This helps ferret
                                    ' the dimension to this parent rather quickly.
                                    hasDuplicate = True
                                    Dim currDimensionIndex As Integer = parent.DimensionList.IndexOf(dimens)

                                    If isRow Then 'IS ON ROWS
                                        Me.GetLayoutManager.MoveDimension(Axis.Row, Axis.Row, index, currDimensionIndex, False)
                                    Else
                                        Me.GetLayoutManager.MoveDimension(Axis.Column, Axis.Column, index, currDimensionIndex, False)
                                    End If

                                    ' The axis is rearranged at once so that the tiles show their
                                    ' new order during the drag.
                                    Me.GetLayoutManager.ArrangeDimensions()

                                    Exit For
                                End If
                            End If
                        Next

                    End If

                    RaiseEvent DimensionMoving(Me, New EventArgs)
                End If


            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Gives the dimension name only, without the hierarchy.
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Return d
            End Get
        End Property


        ''' <summary>
        ''' Repaints the tile whenever its size changes.
        ''' </summary>
        Private Sub Dimension_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
            Me.Refresh()
        End Sub

    End Class

    ''' <summary>
    ''' A dimension and hierarchy pair that sorts by its display text, for example in a sorted
    ''' ArrayList.
    ''' </summary>
    Public Class DimensionGroup
        Implements IComparable

        Private _sDimension As String
        Private _sHierarchy As String

        Public Sub New(ByVal dimension As String, ByVal hierarchy As String)
            Me._sDimension = dimension
            Me._sHierarchy = hierarchy
        End Sub

        Public Property Dimension() As String
            Get
                Return Me._sDimension
            End Get
            Set(ByVal Value As String)
                Me._sDimension = Value
            End Set
        End Property

        Public Property Hierarchy() As String
            Get
                Return Me._sHierarchy
            End Get
            Set(ByVal Value As String)
                Me._sHierarchy = Value
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' Uses the same display text as the tiles: the dimension, then a space and the
            ' hierarchy when the hierarchy is not empty.
            Return Me._sDimension & IIf(Me._sHierarchy.Length = 0, String.Empty, " " & Me._sHierarchy)
        End Function

        ''' <summary>
        ''' Compares the display strings with the language's string operators. For example, "Time"
        ''' sorts before "Time Fiscal" and gives -1. An argument that is not a DimensionGroup fails
        ''' the cast and is rethrown as a plain Exception.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Try
                'YOU COULD ALSO DO AN INT COMPARISON BASED ON THE ORDINAL
                ' VALUE OF THE DATA SOURCE OF THE OBJECT IN OLAP.
                If (Me.ToString < CType(obj, DimensionGroup).ToString) Then Return -1

                If (Me.ToString = CType(obj, DimensionGroup).ToString) Then Return 0

                Return 1
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' An ArrayList of Dimension tiles. The axes expose it as DimensionList, and the drag code uses
    ''' its IndexOf and Count.
    ''' </summary>
    Public Class DimensionList
        Inherits ArrayList

    End Class


End Namespace
