' Stand-in for the ComponentOne C1FlexGrid library, written from how this program calls it.
' Rows, columns, their collections and outline nodes. Collections hold Nothing for a row or
' column never touched, so a grid of 20,000 empty rows costs one list slot per row; the cell
' values of a row live in a dictionary keyed by column that exists only once a value is set.

Namespace C1.Win.C1FlexGrid

    Public MustInherit Class RowCol
        Friend ReadOnly Owner As RowColCollection
        Friend SizeSet As Integer = -1
        Private _visible As Boolean = True
        Private _merge As Boolean
        Private _style As CellStyle

        Friend Sub New(owner As RowColCollection)
            Me.Owner = owner
        End Sub

        ''' <summary>With AllowMergingEnum.FixedOnly, equal neighbouring fixed cells of this row (across) or column (down) merge.</summary>
        Public Property AllowMerging As Boolean
            Get
                Return _merge
            End Get
            Set(value As Boolean)
                _merge = value
                Owner.Grid.Repaint()
            End Set
        End Property

        ''' <summary>Values set into scrollable cells are converted to this type; Boolean shows check boxes.</summary>
        Public Property DataType As Type

        Public Property Style As CellStyle
            Get
                Return _style
            End Get
            Set(value As CellStyle)
                _style = value
                Owner.Grid.Repaint()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Owner.Grid.LayoutChanged()
            End Set
        End Property

        Friend Overridable ReadOnly Property Shown As Boolean
            Get
                Return _visible
            End Get
        End Property

        Friend ReadOnly Property Size As Integer
            Get
                Return If(SizeSet < 0, Owner.DefaultSize, SizeSet)
            End Get
        End Property

        Friend Sub SetSize(value As Integer)
            SizeSet = value
            Owner.Grid.LayoutChanged()
        End Sub
    End Class

    Public Class Row
        Inherits RowCol
        Friend Data As Dictionary(Of RowCol, Object)
        Friend TreeHidden As Boolean
        Private _node As Node

        Friend Sub New(owner As RowColCollection)
            MyBase.New(owner)
        End Sub

        Public Property Height As Integer
            Get
                Return Size
            End Get
            Set(value As Integer)
                SetSize(value)
            End Set
        End Property

        ''' <summary>Pixel offset of the row from the top of the grid (hidden rows take no space).</summary>
        Public ReadOnly Property Top As Integer
            Get
                Return Owner.Grid.OffsetOf(Owner, Owner.IndexOf(Me))
            End Get
        End Property

        Public Property IsNode As Boolean
            Get
                Return _node IsNot Nothing
            End Get
            Set(value As Boolean)
                If value AndAlso _node Is Nothing Then
                    _node = New Node(Me)
                ElseIf Not value Then
                    _node = Nothing
                End If
            End Set
        End Property

        ''' <summary>The outline node of the row, Nothing unless IsNode.</summary>
        Public ReadOnly Property Node As Node
            Get
                Return _node
            End Get
        End Property

        Friend Overrides ReadOnly Property Shown As Boolean
            Get
                Return MyBase.Shown AndAlso Not TreeHidden
            End Get
        End Property
    End Class

    Public Class Column
        Inherits RowCol

        Friend Sub New(owner As RowColCollection)
            MyBase.New(owner)
        End Sub

        Public Property Width As Integer
            Get
                Return Size
            End Get
            Set(value As Integer)
                SetSize(value)
            End Set
        End Property

        ''' <summary>False keeps the column's cells from being edited.</summary>
        Public Property AllowEditing As Boolean = True

        ''' <summary>"..." gives the column's cells an ellipsis button that raises CellButtonClick (no other lists are offered).</summary>
        Public Property ComboList As String

        ''' <summary>Pixel offset of the column from the left of the grid (hidden columns take no space).</summary>
        Public ReadOnly Property Left As Integer
            Get
                Return Owner.Grid.OffsetOf(Owner, Owner.IndexOf(Me))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Outline node of a row. Collapsing hides the rows below that are deeper than this node
    ''' (up to the next row of the same or a lower level); expanding shows them again except
    ''' those under a collapsed node inside.
    ''' </summary>
    Public Class Node
        Private ReadOnly _row As Row
        Private _collapsed As Boolean

        Friend Sub New(row As Row)
            _row = row
        End Sub

        Public Property Level As Integer
        Public Property Key As Object

        Public Property Collapsed As Boolean
            Get
                Return _collapsed
            End Get
            Set(value As Boolean)
                If value = _collapsed Then Return
                _collapsed = value
                _row.Owner.Grid.ApplyTree(_row.Owner.IndexOf(_row))
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return Not Collapsed
            End Get
            Set(value As Boolean)
                Collapsed = Not value
            End Set
        End Property
    End Class

    Public Class GridTree
        ''' <summary>Column that holds the outline (the program paints the tree itself).</summary>
        Public Property Column As Integer
    End Class

    Public MustInherit Class RowColCollection
        Friend ReadOnly Grid As C1FlexGrid
        Friend ReadOnly Items As New List(Of RowCol)
        Private _fixed As Integer
        Private _default As Integer

        Friend Sub New(grid As C1FlexGrid, count As Integer, fixedCount As Integer, defaultSize As Integer)
            Me.Grid = grid
            Items.AddRange(New RowCol(count - 1) {})
            _fixed = fixedCount
            _default = defaultSize
        End Sub

        Friend MustOverride Function NewItem() As RowCol

        ''' <summary>The item, created on first use.</summary>
        Friend Function GetItem(index As Integer) As RowCol
            Dim item As RowCol = Items(index)
            If item Is Nothing Then
                item = NewItem()
                Items(index) = item
            End If
            Return item
        End Function

        Friend Function IndexOf(item As RowCol) As Integer
            Return Items.IndexOf(item)
        End Function

        ''' <summary>Size of an item, hidden ones 0.</summary>
        Friend Function SizeAt(index As Integer) As Integer
            Dim item As RowCol = Items(index)
            If item Is Nothing Then Return DefaultSize
            Return If(item.Shown, item.Size, 0)
        End Function

        ''' <summary>Growing keeps the existing items; shrinking drops the last ones.</summary>
        Public Property Count As Integer
            Get
                Return Items.Count
            End Get
            Set(value As Integer)
                If value < Items.Count Then
                    Items.RemoveRange(value, Items.Count - value)
                Else
                    Items.AddRange(New RowCol(value - Items.Count - 1) {})
                End If
                If _fixed > value Then _fixed = value
                Grid.StructureChanged()
            End Set
        End Property

        ''' <summary>Number of leading header items (not scrolled, not selectable).</summary>
        Public Property Fixed As Integer
            Get
                Return _fixed
            End Get
            Set(value As Integer)
                If value > Items.Count Then Count = value
                _fixed = value
                Grid.StructureChanged()
            End Set
        End Property

        ''' <summary>Size of items whose size was never set (rows: from the font unless set).</summary>
        Public Property DefaultSize As Integer
            Get
                Return If(_default > 0, _default, Grid.Font.Height + 3)
            End Get
            Set(value As Integer)
                _default = value
                Grid.LayoutChanged()
            End Set
        End Property

        ''' <summary>Limits for sizing by the user (0 = none).</summary>
        Public Property MinSize As Integer
        Public Property MaxSize As Integer

        Public Sub Remove(index As Integer)
            RemoveRange(index, 1)
        End Sub

        Public Sub RemoveRange(index As Integer, count As Integer)
            Items.RemoveRange(index, count)
            _fixed -= Math.Max(0, Math.Min(_fixed, index + count) - index)
            Grid.StructureChanged()
        End Sub
    End Class

    Public Class RowCollection
        Inherits RowColCollection

        Friend Sub New(grid As C1FlexGrid)
            MyBase.New(grid, 50, 1, 0)
        End Sub

        Friend Overrides Function NewItem() As RowCol
            Return New Row(Me)
        End Function

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return DirectCast(GetItem(index), Row)
            End Get
        End Property

        Public Function Add() As Row
            Return Insert(Items.Count)
        End Function

        ''' <summary>Inserts an empty row before index.</summary>
        Public Function Insert(index As Integer) As Row
            Dim r As New Row(Me)
            Items.Insert(index, r)
            Grid.StructureChanged()
            Return r
        End Function
    End Class

    Public Class ColumnCollection
        Inherits RowColCollection

        Friend Sub New(grid As C1FlexGrid)
            MyBase.New(grid, 10, 1, 75)
        End Sub

        Friend Overrides Function NewItem() As RowCol
            Return New Column(Me)
        End Function

        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return DirectCast(GetItem(index), Column)
            End Get
        End Property
    End Class

End Namespace
