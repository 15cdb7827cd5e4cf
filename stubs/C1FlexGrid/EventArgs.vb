' Stand-in for the ComponentOne C1FlexGrid library, written from how this program calls it.
' Value types and event arguments handed out by the grid.

Namespace C1.Win.C1FlexGrid

    ''' <summary>A block of cells, r1/c1 the top-left and r2/c2 the bottom-right corner.</summary>
    Public Structure CellRange
        Public r1 As Integer
        Public c1 As Integer
        Public r2 As Integer
        Public c2 As Integer

        Friend Sub New(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            r1 = row1 : c1 = col1 : r2 = row2 : c2 = col2
        End Sub
    End Structure

    ''' <summary>Row and column under a point; -1 where the point hits no row or column.</summary>
    Public Structure HitTestInfo
        ''' <summary>
        ''' This stub's HitTestInfo carries only a row and a column, while the library's HitTestInfo
        ''' also reports the hit point and the kind of grid area that was hit, through its Type
        ''' property.
        ''' </summary>
        Private ReadOnly _row, _col As Integer

        Friend Sub New(row As Integer, col As Integer)
            _row = row : _col = col
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return _col
            End Get
        End Property
    End Structure

    Public Delegate Sub RowColEventHandler(sender As Object, e As RowColEventArgs)
    Public Delegate Sub RangeEventHandler(sender As Object, e As RangeEventArgs)
    Public Delegate Sub ValidateEditEventHandler(sender As Object, e As ValidateEditEventArgs)
    Public Delegate Sub SortColEventHandler(sender As Object, e As SortColEventArgs)
    Public Delegate Sub BeforeMouseDownEventHandler(sender As Object, e As BeforeMouseDownEventArgs)
    Public Delegate Sub OwnerDrawCellEventHandler(sender As Object, e As OwnerDrawCellEventArgs)

    Public Class RowColEventArgs
        Inherits EventArgs
        Private ReadOnly _row, _col As Integer

        Public Sub New(row As Integer, col As Integer)
            _row = row : _col = col
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property

        Public Property Cancel As Boolean
    End Class

    Public Class RangeEventArgs
        Inherits EventArgs
        Private ReadOnly _old, _new As CellRange

        Public Sub New(oldRange As CellRange, newRange As CellRange)
            _old = oldRange : _new = newRange
        End Sub

        Public ReadOnly Property OldRange As CellRange
            Get
                Return _old
            End Get
        End Property

        Public ReadOnly Property NewRange As CellRange
            Get
                Return _new
            End Get
        End Property

        Public Property Cancel As Boolean
    End Class

    ''' <summary>Raised before an edited value is stored; Cancel keeps the editor open.</summary>
    Public Class ValidateEditEventArgs
        Inherits RowColEventArgs

        Public Sub New(row As Integer, col As Integer)
            MyBase.New(row, col)
        End Sub
    End Class

    ''' <summary>
    ''' SortColEventArgs here holds only Cancel, while the library's version also tells which column
    ''' is being sorted and in what order, and offers a Handled flag.
    ''' </summary>
    Public Class SortColEventArgs
        Inherits EventArgs

        Public Property Cancel As Boolean
    End Class

    ''' <summary>Raised on a mouse press before the grid moves the selection.</summary>
    Public Class BeforeMouseDownEventArgs
        Inherits EventArgs
        Private ReadOnly _button As MouseButtons
        Private ReadOnly _clicks, _x, _y As Integer

        Public Sub New(button As MouseButtons, clicks As Integer, x As Integer, y As Integer)
            _button = button : _clicks = clicks : _x = x : _y = y
        End Sub

        Public ReadOnly Property Button As MouseButtons
            Get
                Return _button
            End Get
        End Property

        Public ReadOnly Property Clicks As Integer
            Get
                Return _clicks
            End Get
        End Property

        Public ReadOnly Property X As Integer
            Get
                Return _x
            End Get
        End Property

        Public ReadOnly Property Y As Integer
            Get
                Return _y
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One cell being painted. Handled = True keeps the grid from painting it; DrawCell paints
    ''' the given parts at once (each part at most once per cell).
    ''' </summary>
    Public Class OwnerDrawCellEventArgs
        Inherits EventArgs
        Private ReadOnly _grid As C1FlexGrid
        Private ReadOnly _g As System.Drawing.Graphics
        Private ReadOnly _row, _col As Integer
        Private ReadOnly _bounds As Rectangle
        Friend ReadOnly Style As CellStyle
        Friend Drawn As DrawCellFlags

        Friend Sub New(grid As C1FlexGrid, g As System.Drawing.Graphics, row As Integer, col As Integer, bounds As Rectangle, style As CellStyle)
            _grid = grid : _g = g : _row = row : _col = col : _bounds = bounds : Me.Style = style
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property

        Public ReadOnly Property Bounds As Rectangle
            Get
                Return _bounds
            End Get
        End Property

        Public ReadOnly Property Graphics As System.Drawing.Graphics
            Get
                Return _g
            End Get
        End Property

        Public Property Handled As Boolean

        Public Sub DrawCell(flags As DrawCellFlags)
            _grid.DrawCellParts(Me, flags)
        End Sub
    End Class

End Namespace
