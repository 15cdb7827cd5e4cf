' Stand-in for the ComponentOne C1FlexGrid library, written from how this program calls it.
' The grid control: fixed header rows/columns, sparse cells, selection, scrolling, editing,
' outline rows, merging of equal fixed cells, sorting and cell painting (owner draw).

Imports System.ComponentModel
Imports System.Globalization
Imports System.Text

Namespace C1.Win.C1FlexGrid

    Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

        Public Event AfterEdit As RowColEventHandler
        Public Event AfterResizeColumn As RowColEventHandler
        Public Event AfterScroll As RangeEventHandler
        Public Event AfterSelChange As RangeEventHandler
        Public Event BeforeEdit As RowColEventHandler
        Public Event BeforeMouseDown As BeforeMouseDownEventHandler
        Public Event BeforeScroll As RangeEventHandler
        ''' <summary>Raised while the scroll thumb is dragged with ScrollTips on; e.Row is the row scrolled to.</summary>
        Public Event BeforeScrollTip As RowColEventHandler
        Public Event BeforeSelChange As RangeEventHandler
        Public Event BeforeSort As SortColEventHandler
        Public Event CellButtonClick As RowColEventHandler
        Public Event OwnerDrawCell As OwnerDrawCellEventHandler
        Public Event SelChange As EventHandler
        Public Event StartEdit As RowColEventHandler
        Public Event ValidateEdit As ValidateEditEventHandler

        Private Const BoxSize As Integer = 13
        Private ReadOnly _rows As RowCollection
        Private ReadOnly _cols As ColumnCollection
        Private _styles As New CellStyleCollection("")
        Private ReadOnly _tree As New GridTree
        Private ReadOnly _vs As New VScrollBar
        Private ReadOnly _hs As New HScrollBar
        Private ReadOnly _tb As New TextBox
        Private ReadOnly _tip As New ToolTip
        Private _vOn, _hOn As Boolean

        ' Layout: visible fixed and scrollable rows/columns (indices, ascending), rebuilt when stale.
        Private _layoutOk As Boolean
        Private ReadOnly _fixRows As New List(Of Integer), _scrRows As New List(Of Integer)
        Private ReadOnly _fixCols As New List(Of Integer), _scrCols As New List(Of Integer)
        Private _fixH, _fixW, _lastTopOrd, _lastLeftOrd As Integer
        Private _topRow, _leftCol As Integer

        Private _row As Integer = -1, _col As Integer = -1, _rowSel As Integer = -1, _colSel As Integer = -1
        Private _redraw As Boolean = True
        Private _initDepth As Integer
        Private _editing, _finishing, _selecting, _painting As Boolean
        Private _editRow, _editCol As Integer
        Private _sizeCol As Integer = -1, _sizing As Boolean, _sizeX, _sizeW As Integer
        Private _downRow As Integer = -1, _downCol As Integer = -1
        Private _sortCol As Integer = -1, _sortAsc As Boolean

        Public Sub New()
            _rows = New RowCollection(Me)
            _cols = New ColumnCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            ForeColor = SystemColors.WindowText
            _vs.Visible = False : _hs.Visible = False : _tb.Visible = False
            _tb.BorderStyle = System.Windows.Forms.BorderStyle.None
            Controls.Add(_vs) : Controls.Add(_hs) : Controls.Add(_tb)
            AddHandler _vs.Scroll, AddressOf ScrollBarScroll
            AddHandler _hs.Scroll, AddressOf ScrollBarScroll
            AddHandler _tb.LostFocus, Sub() If _editing Then FinishEditing()
            Size = New Size(240, 150)
            StructureChanged()
        End Sub

#Region " Settings "

        Public Property AllowDragging As AllowDraggingEnum
        Public Property AllowEditing As Boolean = True
        Public Property AllowMerging As AllowMergingEnum
        Public Property AllowResizing As AllowResizingEnum = AllowResizingEnum.Columns
        Public Property AllowSorting As AllowSortingEnum = AllowSortingEnum.Free
        ''' <summary>Kept for the program; there is no data binding that would resize columns.</summary>
        Public Property AutoResize As Boolean
        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.FixedSingle
        Public Property DragMode As DragModeEnum
        Public Property DrawMode As DrawModeEnum
        Public Property DropMode As DropModeEnum
        ''' <summary>The last column stretches to the right edge of the grid.</summary>
        Public Property ExtendLastCol As Boolean
        Public Property FocusRect As FocusRectEnum = FocusRectEnum.Light
        Public Property ScrollTips As Boolean
        Public Property ScrollTipText As String
        ''' <summary>False: dragging the scroll thumb scrolls only when it is released.</summary>
        Public Property ScrollTrack As Boolean = True
        Public Property SelectionMode As SelectionModeEnum
        Public Property ShowButtons As ShowButtonsEnum

        Public ReadOnly Property Rows As RowCollection
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return _cols
            End Get
        End Property

        Public Property Styles As CellStyleCollection
            Get
                Return _styles
            End Get
            Set(value As CellStyleCollection)
                _styles = value
                Repaint()
            End Set
        End Property

        Public ReadOnly Property Tree As GridTree
            Get
                Return _tree
            End Get
        End Property

        ''' <summary>"count,fixed,,,,defaultWidth,Columns:..." as the designer writes it; the per-column part is not read.</summary>
        Public Property ColumnInfo As String
            Get
                Return String.Format(CultureInfo.InvariantCulture, "{0},{1},0,0,0,{2},Columns:", _cols.Count, _cols.Fixed, _cols.DefaultSize)
            End Get
            Set(value As String)
                Dim head() As String = value.Split(":"c)(0).Split(","c)
                _cols.Count = Integer.Parse(head(0), CultureInfo.InvariantCulture)
                If head.Length > 1 Then _cols.Fixed = Integer.Parse(head(1), CultureInfo.InvariantCulture)
                If head.Length > 5 Then _cols.DefaultSize = Integer.Parse(head(5), CultureInfo.InvariantCulture)
            End Set
        End Property

        ''' <summary>False suspends painting (bulk updates); True repaints.</summary>
        Public Property Redraw As Boolean
            Get
                Return _redraw
            End Get
            Set(value As Boolean)
                _redraw = value
                Repaint()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initDepth += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initDepth = Math.Max(0, _initDepth - 1)
            LayoutChanged()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub

#End Region

#Region " Cells "

        ''' <summary>Value of a cell; Nothing for a cell never written.</summary>
        Public Function GetData(row As Integer, col As Integer) As Object
            Dim r As Row = DirectCast(_rows.Items(row), Row)
            Dim c As RowCol = _cols.Items(col)
            Dim v As Object = Nothing
            If r IsNot Nothing AndAlso c IsNot Nothing AndAlso r.Data IsNot Nothing Then r.Data.TryGetValue(c, v)
            Return v
        End Function

        Public Function SetData(row As Integer, col As Integer, value As Object) As Boolean
            Dim r As Row = _rows(row)
            Dim c As Column = _cols(col)
            If row >= _rows.Fixed AndAlso c.DataType IsNot Nothing AndAlso value IsNot Nothing AndAlso Not c.DataType.IsInstanceOfType(value) Then
                Try
                    value = Convert.ChangeType(value, c.DataType, CultureInfo.CurrentCulture)
                Catch ex As Exception
                End Try
            End If
            If value IsNot Nothing Then
                If r.Data Is Nothing Then r.Data = New Dictionary(Of RowCol, Object)
                r.Data(c) = value
            ElseIf r.Data IsNot Nothing Then
                r.Data.Remove(c)
            End If
            Repaint()
            Return True
        End Function

        Private Function CellText(row As Integer, col As Integer) As String
            Return Convert.ToString(GetData(row, col), CultureInfo.CurrentCulture)
        End Function

        Public Sub Clear(flags As ClearFlags)
            If (flags And ClearFlags.Content) = 0 Then Return
            For Each r As Row In _rows.Items
                If r IsNot Nothing Then r.Data = Nothing
            Next
            Repaint()
        End Sub

        Public Function GetCellRange(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer) As CellRange
            Return New CellRange(r1, c1, r2, c2)
        End Function

        ''' <summary>First row from rowStart (then from the top if wrap) whose text in col matches s, or -1.</summary>
        Public Function FindRow(s As String, rowStart As Integer, col As Integer, caseSensitive As Boolean, fullMatch As Boolean, wrap As Boolean) As Integer
            Dim cmp As StringComparison = If(caseSensitive, StringComparison.CurrentCulture, StringComparison.CurrentCultureIgnoreCase)
            Dim last As Integer = If(wrap, rowStart + _rows.Count - 1, _rows.Count - 1)
            For i As Integer = Math.Max(rowStart, 0) To last
                Dim r As Integer = i Mod _rows.Count
                Dim t As String = CellText(r, col)
                If If(fullMatch, String.Equals(t, s, cmp), t.StartsWith(s, cmp)) Then Return r
            Next
            Return -1
        End Function

        ''' <summary>Statistic over the numeric cells (numbers or number text) of a range.</summary>
        Public Function Aggregate(f As AggregateEnum, rg As CellRange) As Double
            Dim values As New List(Of Double)
            For r As Integer = Math.Max(0, Math.Min(rg.r1, rg.r2)) To Math.Min(_rows.Count - 1, Math.Max(rg.r1, rg.r2))
                For c As Integer = Math.Max(0, Math.Min(rg.c1, rg.c2)) To Math.Min(_cols.Count - 1, Math.Max(rg.c1, rg.c2))
                    Dim d As Double
                    If ToNumber(GetData(r, c), d) Then values.Add(d)
                Next
            Next
            Dim n As Integer = values.Count
            If n = 0 Then Return 0
            Dim mean As Double = values.Average()
            Dim sq As Double = values.Sum(Function(v) (v - mean) * (v - mean))
            Select Case f
                Case AggregateEnum.Sum : Return values.Sum()
                Case AggregateEnum.Count : Return n
                Case AggregateEnum.Average : Return mean
                Case AggregateEnum.Max : Return values.Max()
                Case AggregateEnum.Min : Return values.Min()
                Case AggregateEnum.Var : Return If(n > 1, sq / (n - 1), 0)
                Case AggregateEnum.Std : Return If(n > 1, Math.Sqrt(sq / (n - 1)), 0)
                Case AggregateEnum.VarPop : Return sq / n
                Case Else : Return Math.Sqrt(sq / n)
            End Select
        End Function

        Private Shared Function ToNumber(v As Object, ByRef d As Double) As Boolean
            If v Is Nothing OrElse TypeOf v Is Boolean Then Return False
            If TypeOf v Is String Then Return Double.TryParse(DirectCast(v, String), NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, d)
            If Not (TypeOf v Is IConvertible AndAlso IsNumericType(v.GetType())) Then Return False
            d = Convert.ToDouble(v, CultureInfo.CurrentCulture)
            Return True
        End Function

        Private Shared Function IsNumericType(t As Type) As Boolean
            Select Case Type.GetTypeCode(t)
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>The selection as text: TAB between cells, CR between rows.</summary>
        Public ReadOnly Property Clip As String
            Get
                Dim s As CellRange = Selection
                Dim sb As New StringBuilder
                If s.r1 < 0 OrElse s.c1 < 0 Then Return ""
                For r As Integer = s.r1 To s.r2
                    If r > s.r1 Then sb.Append(vbCr)
                    For c As Integer = s.c1 To s.c2
                        If c > s.c1 Then sb.Append(vbTab)
                        sb.Append(CellText(r, c))
                    Next
                Next
                Return sb.ToString()
            End Get
        End Property

        ''' <summary>Sorts the scrollable rows by the values in col (numbers by value, text ignoring case).</summary>
        Public Sub Sort(order As SortFlags, col As Integer)
            FinishEditing()
            Dim first As Integer = _rows.Fixed
            If _rows.Count - first < 2 Then Return
            Dim key As RowCol = _cols.GetItem(col)
            Dim items As List(Of RowCol) = Enumerable.Range(first, _rows.Count - first).Select(Function(i) _rows.GetItem(i)).ToList()
            Dim valueOf As Func(Of RowCol, Object) =
                Function(r)
                    Dim v As Object = Nothing
                    Dim d As Dictionary(Of RowCol, Object) = DirectCast(r, Row).Data
                    If d IsNot Nothing Then d.TryGetValue(key, v)
                    Return v
                End Function
            Dim sorted As List(Of RowCol) = If((order And SortFlags.Descending) <> 0,
                items.OrderByDescending(valueOf, New ValueComparer()), items.OrderBy(valueOf, New ValueComparer())).ToList()
            For i As Integer = 0 To sorted.Count - 1
                _rows.Items(first + i) = sorted(i)
            Next
            StructureChanged()
        End Sub

        Private Class ValueComparer
            Implements IComparer(Of Object)

            Public Function Compare(a As Object, b As Object) As Integer Implements IComparer(Of Object).Compare
                If a Is Nothing OrElse b Is Nothing Then Return If(a Is Nothing, If(b Is Nothing, 0, -1), 1)
                Dim x, y As Double
                If Not TypeOf a Is String AndAlso Not TypeOf b Is String AndAlso ToNumber(a, x) AndAlso ToNumber(b, y) Then Return x.CompareTo(y)
                Return String.Compare(Convert.ToString(a, CultureInfo.CurrentCulture), Convert.ToString(b, CultureInfo.CurrentCulture), StringComparison.CurrentCultureIgnoreCase)
            End Function
        End Class

        ''' <summary>Sizes every column to its widest text.</summary>
        Public Sub AutoSizeCols()
            Dim widths(_cols.Count - 1) As Integer
            Dim index As New Dictionary(Of RowCol, Integer)
            For c As Integer = 0 To _cols.Count - 1
                If _cols.Items(c) IsNot Nothing Then index(_cols.Items(c)) = c
            Next
            For r As Integer = 0 To _rows.Count - 1
                Dim rw As Row = DirectCast(_rows.Items(r), Row)
                If rw Is Nothing OrElse rw.Data Is Nothing OrElse Not rw.Shown Then Continue For
                For Each kv As KeyValuePair(Of RowCol, Object) In rw.Data
                    Dim c As Integer
                    If Not index.TryGetValue(kv.Key, c) Then Continue For
                    Dim w As Integer = If(IsCheckCell(r, c), BoxSize, TextRenderer.MeasureText(Convert.ToString(kv.Value, CultureInfo.CurrentCulture), Font).Width)
                    widths(c) = Math.Max(widths(c), w + 8)
                Next
            Next
            For c As Integer = 0 To _cols.Count - 1
                If widths(c) = 0 Then Continue For
                If _cols.MinSize > 0 Then widths(c) = Math.Max(widths(c), _cols.MinSize)
                If _cols.MaxSize > 0 Then widths(c) = Math.Min(widths(c), _cols.MaxSize)
                _cols(c).Width = widths(c)
            Next
        End Sub

        Private Function IsFixedCell(row As Integer, col As Integer) As Boolean
            Return row < _rows.Fixed OrElse col < _cols.Fixed
        End Function

        ''' <summary>Scrollable cell of a Boolean column: shown and edited as a check box.</summary>
        Private Function IsCheckCell(row As Integer, col As Integer) As Boolean
            Dim c As RowCol = _cols.Items(col)
            Return Not IsFixedCell(row, col) AndAlso c IsNot Nothing AndAlso c.DataType Is GetType(Boolean)
        End Function

#End Region

#Region " Layout "

        ''' <summary>Repaints later, unless painting is suspended or in progress (a value set while a cell paints does not start another paint).</summary>
        Friend Sub Repaint()
            If _redraw AndAlso _initDepth = 0 AndAlso Not _painting Then Invalidate()
        End Sub

        Friend Sub LayoutChanged()
            _layoutOk = False
            Repaint()
        End Sub

        ''' <summary>Rows or columns were added, removed, moved or re-fixed.</summary>
        Friend Sub StructureChanged()
            _row = Fit(_row, _rows) : _rowSel = Fit(_rowSel, _rows)
            _col = Fit(_col, _cols) : _colSel = Fit(_colSel, _cols)
            If _editing AndAlso (_editRow >= _rows.Count OrElse _editCol >= _cols.Count) Then FinishEditing(True)
            LayoutChanged()
        End Sub

        ''' <summary>Keeps a selection index inside the scrollable items (-1 when there are none).</summary>
        Private Shared Function Fit(i As Integer, rc As RowColCollection) As Integer
            If rc.Count <= rc.Fixed Then Return -1
            Return Math.Min(Math.Max(i, rc.Fixed), rc.Count - 1)
        End Function

        ''' <summary>Applies a node's Collapsed state to the rows below it.</summary>
        Friend Sub ApplyTree(index As Integer)
            If index < 0 Then Return
            Dim level As Integer = LevelOf(index)
            If level = Integer.MaxValue Then Return
            Dim self As Row = _rows(index)
            Dim hideBelow As Integer = If(self.TreeHidden OrElse self.Node.Collapsed, level, Integer.MaxValue)
            For j As Integer = index + 1 To _rows.Count - 1
                Dim lv As Integer = LevelOf(j)
                If lv <= level Then Exit For
                Dim hide As Boolean = lv > hideBelow
                If hide OrElse _rows.Items(j) IsNot Nothing Then _rows(j).TreeHidden = hide
                If Not hide Then hideBelow = If(lv <> Integer.MaxValue AndAlso _rows(j).Node.Collapsed, lv, Integer.MaxValue)
            Next
            LayoutChanged()
        End Sub

        ''' <summary>Outline level of a row; rows that are not nodes count as deeper than any node.</summary>
        Private Function LevelOf(i As Integer) As Integer
            Dim r As Row = DirectCast(_rows.Items(i), Row)
            Return If(r IsNot Nothing AndAlso r.IsNode, r.Node.Level, Integer.MaxValue)
        End Function

        Private Sub EnsureLayout()
            If _layoutOk Then Return
            _layoutOk = True
            Collect(_rows, _fixRows, _scrRows)
            Collect(_cols, _fixCols, _scrCols)
            _fixH = SumSizes(_rows, _fixRows, 0, _fixRows.Count)
            _fixW = SumSizes(_cols, _fixCols, 0, _fixCols.Count)
            Dim totH As Integer = _fixH + SumSizes(_rows, _scrRows, 0, _scrRows.Count)
            Dim totW As Integer = _fixW + SumSizes(_cols, _scrCols, 0, _scrCols.Count)
            Dim cw As Integer = ClientSize.Width, ch As Integer = ClientSize.Height
            _vOn = totH > ch
            _hOn = totW > cw - If(_vOn, _vs.Width, 0)
            _vOn = totH > ch - If(_hOn, _hs.Height, 0)
            Dim area As Rectangle = CellArea()
            _lastTopOrd = LastStart(_rows, _scrRows, area.Height - _fixH)
            _lastLeftOrd = LastStart(_cols, _scrCols, area.Width - _fixW)
            _vs.Bounds = New Rectangle(cw - _vs.Width, 0, _vs.Width, area.Height)
            _hs.Bounds = New Rectangle(0, ch - _hs.Height, area.Width, _hs.Height)
            SetBar(_vs, _vOn, _scrRows.Count - _lastTopOrd, _lastTopOrd, TopOrd())
            SetBar(_hs, _hOn, _scrCols.Count - _lastLeftOrd, _lastLeftOrd, LeftOrd())
            _topRow = If(_scrRows.Count > 0, _scrRows(TopOrd()), _rows.Fixed)
            _leftCol = If(_scrCols.Count > 0, _scrCols(LeftOrd()), _cols.Fixed)
        End Sub

        Private Shared Sub Collect(rc As RowColCollection, fix As List(Of Integer), scr As List(Of Integer))
            fix.Clear() : scr.Clear()
            For i As Integer = 0 To rc.Count - 1
                Dim item As RowCol = rc.Items(i)
                If item Is Nothing OrElse item.Shown Then
                    If i < rc.Fixed Then fix.Add(i) Else scr.Add(i)
                End If
            Next
        End Sub

        Private Shared Function SumSizes(rc As RowColCollection, list As List(Of Integer), first As Integer, count As Integer) As Integer
            Dim s As Integer
            For i As Integer = first To first + count - 1
                s += rc.SizeAt(list(i))
            Next
            Return s
        End Function

        ''' <summary>Smallest first position from which the remaining items fit into avail pixels.</summary>
        Private Shared Function LastStart(rc As RowColCollection, list As List(Of Integer), avail As Integer) As Integer
            Dim i As Integer = list.Count - 1, sum As Integer
            Do While i >= 0
                sum += rc.SizeAt(list(i))
                If sum > avail Then Exit Do
                i -= 1
            Loop
            Return Math.Max(0, Math.Min(i + 1, list.Count - 1))
        End Function

        Private Shared Sub SetBar(bar As ScrollBar, show As Boolean, page As Integer, last As Integer, value As Integer)
            bar.Visible = show
            bar.Minimum = 0
            bar.LargeChange = Math.Max(1, page)
            bar.SmallChange = 1
            bar.Maximum = last + bar.LargeChange - 1
            bar.Value = Math.Min(value, last)
        End Sub

        ''' <summary>Client area left for cells (without the scroll bars).</summary>
        Private Function CellArea() As Rectangle
            Return New Rectangle(0, 0, Math.Max(0, ClientSize.Width - If(_vOn, _vs.Width, 0)), Math.Max(0, ClientSize.Height - If(_hOn, _hs.Height, 0)))
        End Function

        ''' <summary>Position of an index in a visible list; a hidden index maps to the next visible one.</summary>
        Private Shared Function Ord(list As List(Of Integer), index As Integer) As Integer
            Dim i As Integer = list.BinarySearch(index)
            Return If(i >= 0, i, Math.Min(Not i, Math.Max(0, list.Count - 1)))
        End Function

        Private Function TopOrd() As Integer
            Return Math.Min(Ord(_scrRows, _topRow), _lastTopOrd)
        End Function

        Private Function LeftOrd() As Integer
            Return Math.Min(Ord(_scrCols, _leftCol), _lastLeftOrd)
        End Function

        ''' <summary>Offset of an item from the grid's origin, not scrolled (Row.Top, Column.Left).</summary>
        Friend Function OffsetOf(rc As RowColCollection, index As Integer) As Integer
            Dim s As Integer
            For i As Integer = 0 To index - 1
                s += rc.SizeAt(i)
            Next
            Return s
        End Function

        ''' <summary>One visible row or column in the painted area.</summary>
        Private Structure Band
            Public Index, Pos, Size As Integer
            Public Fixed As Boolean
        End Structure

        Private Shared Function MakeBand(rc As RowColCollection, fix As List(Of Integer), scr As List(Of Integer), firstOrd As Integer, limit As Integer, extend As Boolean) As List(Of Band)
            Dim band As New List(Of Band)
            Dim pos As Integer
            For Each i As Integer In fix
                band.Add(New Band With {.Index = i, .Pos = pos, .Size = rc.SizeAt(i), .Fixed = True})
                pos += rc.SizeAt(i)
            Next
            Dim o As Integer = firstOrd
            Do While o < scr.Count AndAlso pos < limit
                band.Add(New Band With {.Index = scr(o), .Pos = pos, .Size = rc.SizeAt(scr(o))})
                pos += rc.SizeAt(scr(o))
                o += 1
            Loop
            If extend AndAlso band.Count > 0 AndAlso o >= scr.Count AndAlso pos < limit Then
                Dim b As Band = band(band.Count - 1)
                b.Size += limit - pos
                band(band.Count - 1) = b
            End If
            Return band
        End Function

        Private Function RowBand() As List(Of Band)
            EnsureLayout()
            Return MakeBand(_rows, _fixRows, _scrRows, TopOrd(), CellArea().Height, False)
        End Function

        Private Function ColBand() As List(Of Band)
            EnsureLayout()
            Return MakeBand(_cols, _fixCols, _scrCols, LeftOrd(), CellArea().Width, ExtendLastCol)
        End Function

        Protected Overrides Sub OnResize(e As EventArgs)
            _layoutOk = False
            MyBase.OnResize(e)
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            _tb.Font = Font
            LayoutChanged()
            MyBase.OnFontChanged(e)
        End Sub

#End Region

#Region " Positions "

        ''' <summary>Cell rectangle in client coordinates (scrolled; may lie outside the client area).</summary>
        Public Function GetCellRect(row As Integer, col As Integer) As Rectangle
            Return GetCellRect(row, col, False)
        End Function

        Public Function GetCellRect(row As Integer, col As Integer, show As Boolean) As Rectangle
            ' A hit test off the cells gives -1, which has no rectangle.
            If row < 0 OrElse col < 0 OrElse row >= _rows.Count OrElse col >= _cols.Count Then Return Rectangle.Empty
            If show Then ShowCell(row, col)
            EnsureLayout()
            Dim y As Integer = Offset(_rows, _fixRows, _scrRows, _fixH, TopOrd(), row)
            Dim x As Integer = Offset(_cols, _fixCols, _scrCols, _fixW, LeftOrd(), col)
            Dim w As Integer = _cols.SizeAt(col)
            Dim area As Rectangle = CellArea()
            If ExtendLastCol AndAlso _scrCols.Count > 0 AndAlso col = _scrCols(_scrCols.Count - 1) AndAlso x + w < area.Width Then w = area.Width - x
            Return New Rectangle(x, y, w, _rows.SizeAt(row))
        End Function

        Public Function GetCellRectDisplay(row As Integer, col As Integer) As Rectangle
            Return GetCellRectDisplay(row, col, True, False)
        End Function

        ''' <summary>As GetCellRect; clip cuts the rectangle to the cell area.</summary>
        Public Function GetCellRectDisplay(row As Integer, col As Integer, clip As Boolean, show As Boolean) As Rectangle
            Dim r As Rectangle = GetCellRect(row, col, show)
            If clip Then r.Intersect(CellArea())
            Return r
        End Function

        Private Shared Function Offset(rc As RowColCollection, fix As List(Of Integer), scr As List(Of Integer), fixSize As Integer, firstOrd As Integer, index As Integer) As Integer
            If index < rc.Fixed Then Return SumSizes(rc, fix, 0, Ord(fix, index))
            Dim o As Integer = Ord(scr, index)
            If o >= firstOrd Then Return fixSize + SumSizes(rc, scr, firstOrd, o - firstOrd)
            Return fixSize - SumSizes(rc, scr, o, firstOrd - o)
        End Function

        Public Function HitTest(x As Integer, y As Integer) As HitTestInfo
            Dim area As Rectangle = CellArea()
            If Not area.Contains(x, y) Then Return New HitTestInfo(-1, -1)
            Return New HitTestInfo(Find(RowBand(), y), Find(ColBand(), x))
        End Function

        Private Shared Function Find(band As List(Of Band), p As Integer) As Integer
            For Each b As Band In band
                If p >= b.Pos AndAlso p < b.Pos + b.Size Then Return b.Index
            Next
            Return -1
        End Function

#End Region

#Region " Scrolling "

        ''' <summary>First visible scrollable row; setting it scrolls (clamped to the scrollable rows).</summary>
        Public Property TopRow As Integer
            Get
                EnsureLayout()
                Return _topRow
            End Get
            Set(value As Integer)
                EnsureLayout()
                ScrollTo(Ord(_scrRows, value), LeftOrd())
            End Set
        End Property

        Public Property LeftCol As Integer
            Get
                EnsureLayout()
                Return _leftCol
            End Get
            Set(value As Integer)
                EnsureLayout()
                ScrollTo(TopOrd(), Ord(_scrCols, value))
            End Set
        End Property

        ''' <summary>Last (at least partly) visible scrollable row.</summary>
        Public ReadOnly Property BottomRow As Integer
            Get
                Return LastShown(RowBand(), _rows.Fixed)
            End Get
        End Property

        Public ReadOnly Property RightCol As Integer
            Get
                Return LastShown(ColBand(), _cols.Fixed)
            End Get
        End Property

        Private Shared Function LastShown(band As List(Of Band), fixedCount As Integer) As Integer
            If band.Count = 0 OrElse band(band.Count - 1).Fixed Then Return fixedCount - 1
            Return band(band.Count - 1).Index
        End Function

        ''' <summary>Scroll offset in pixels, as negative X/Y.</summary>
        Public Property ScrollPosition As Point
            Get
                EnsureLayout()
                Return New Point(-SumSizes(_cols, _scrCols, 0, LeftOrd()), -SumSizes(_rows, _scrRows, 0, TopOrd()))
            End Get
            Set(value As Point)
                EnsureLayout()
                ScrollTo(OrdAtPixel(_rows, _scrRows, -value.Y), OrdAtPixel(_cols, _scrCols, -value.X))
            End Set
        End Property

        Private Shared Function OrdAtPixel(rc As RowColCollection, list As List(Of Integer), px As Integer) As Integer
            Dim s As Integer
            For o As Integer = 0 To list.Count - 1
                If s >= px Then Return o
                s += rc.SizeAt(list(o))
            Next
            Return Math.Max(0, list.Count - 1)
        End Function

        Private Function VisibleRange() As CellRange
            Return New CellRange(TopRow, LeftCol, BottomRow, RightCol)
        End Function

        Private Sub ScrollTo(topOrd As Integer, leftOrd As Integer)
            EnsureLayout()
            topOrd = Math.Max(0, Math.Min(topOrd, _lastTopOrd))
            leftOrd = Math.Max(0, Math.Min(leftOrd, _lastLeftOrd))
            Dim newTop As Integer = If(_scrRows.Count > 0, _scrRows(topOrd), _rows.Fixed)
            Dim newLeft As Integer = If(_scrCols.Count > 0, _scrCols(leftOrd), _cols.Fixed)
            If newTop = _topRow AndAlso newLeft = _leftCol Then Return
            Dim old As CellRange = VisibleRange()
            Dim before As New RangeEventArgs(old, old)
            RaiseEvent BeforeScroll(Me, before)
            If before.Cancel Then Return
            If _editing Then FinishEditing()
            _topRow = newTop : _leftCol = newLeft
            If _vs.Maximum >= topOrd Then _vs.Value = topOrd
            If _hs.Maximum >= leftOrd Then _hs.Value = leftOrd
            Repaint()
            RaiseEvent AfterScroll(Me, New RangeEventArgs(old, VisibleRange()))
        End Sub

        ''' <summary>Scrolls so that the cell is in view.</summary>
        Public Function ShowCell(row As Integer, col As Integer) As Boolean
            EnsureLayout()
            Dim area As Rectangle = CellArea()
            Dim t As Integer = TopOrd(), l As Integer = LeftOrd()
            If row >= _rows.Fixed AndAlso row < _rows.Count Then t = InView(_rows, _scrRows, Ord(_scrRows, row), t, area.Height - _fixH)
            If col >= _cols.Fixed AndAlso col < _cols.Count Then l = InView(_cols, _scrCols, Ord(_scrCols, col), l, area.Width - _fixW)
            ScrollTo(t, l)
            Return True
        End Function

        Private Shared Function InView(rc As RowColCollection, list As List(Of Integer), o As Integer, first As Integer, avail As Integer) As Integer
            If o <= first OrElse list.Count = 0 Then Return Math.Min(o, first)
            Dim start As Integer = o, used As Integer = rc.SizeAt(list(o))
            Do While start > 0 AndAlso used + rc.SizeAt(list(start - 1)) <= avail
                start -= 1
                used += rc.SizeAt(list(start))
            Loop
            Return Math.Max(first, start)
        End Function

        Private Sub ScrollBarScroll(sender As Object, e As ScrollEventArgs)
            Dim vertical As Boolean = sender Is _vs
            If e.Type = ScrollEventType.ThumbTrack AndAlso Not ScrollTrack Then
                If vertical AndAlso ScrollTips AndAlso e.NewValue < _scrRows.Count Then
                    ScrollTipText = Nothing
                    RaiseEvent BeforeScrollTip(Me, New RowColEventArgs(_scrRows(e.NewValue), -1))
                    If Not String.IsNullOrEmpty(ScrollTipText) Then _tip.Show(ScrollTipText, Me, _vs.Left - 150, PointToClient(Cursor.Position).Y)
                End If
                Return
            End If
            _tip.Hide(Me)
            If vertical Then ScrollTo(e.NewValue, LeftOrd()) Else ScrollTo(TopOrd(), e.NewValue)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            ScrollTo(TopOrd() - Math.Sign(e.Delta) * 3, LeftOrd())
            MyBase.OnMouseWheel(e)
        End Sub

#End Region

#Region " Selection "

        ''' <summary>Current cell row; -1 when the grid has no scrollable rows. Setting it collapses the selection.</summary>
        Public Property Row As Integer
            Get
                Return _row
            End Get
            Set(value As Integer)
                SetSelection(value, _col, value, _col)
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return _col
            End Get
            Set(value As Integer)
                SetSelection(_row, value, _row, value)
            End Set
        End Property

        ''' <summary>End row of the selection; with SelectionMode CellRange setting it extends the selection, else it selects that row.</summary>
        Public Property RowSel As Integer
            Get
                Return _rowSel
            End Get
            Set(value As Integer)
                If SelectionMode = SelectionModeEnum.CellRange Then SetSelection(_row, _col, value, _colSel) Else SetSelection(value, _col, value, _col)
            End Set
        End Property

        Public Property ColSel As Integer
            Get
                Return _colSel
            End Get
            Set(value As Integer)
                If SelectionMode = SelectionModeEnum.CellRange Then SetSelection(_row, _col, _rowSel, value) Else SetSelection(_row, value, _row, value)
            End Set
        End Property

        ''' <summary>The selected block, normalized (whole rows in SelectionMode Row).</summary>
        Public ReadOnly Property Selection As CellRange
            Get
                If _row < 0 OrElse _col < 0 Then Return New CellRange(-1, -1, -1, -1)
                If SelectionMode = SelectionModeEnum.Row Then Return New CellRange(Math.Min(_row, _rowSel), _cols.Fixed, Math.Max(_row, _rowSel), _cols.Count - 1)
                Return New CellRange(Math.Min(_row, _rowSel), Math.Min(_col, _colSel), Math.Max(_row, _rowSel), Math.Max(_col, _colSel))
            End Get
        End Property

        Public Overloads Sub [Select](row As Integer, col As Integer)
            [Select](row, col, row, col, True)
        End Sub

        Public Overloads Sub [Select](row As Integer, col As Integer, show As Boolean)
            [Select](row, col, row, col, show)
        End Sub

        Public Overloads Sub [Select](r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            [Select](r1, c1, r2, c2, True)
        End Sub

        Public Overloads Sub [Select](r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, show As Boolean)
            If SetSelection(r1, c1, r2, c2) AndAlso show AndAlso _rowSel >= 0 AndAlso _colSel >= 0 Then ShowCell(_rowSel, _colSel)
        End Sub

        ''' <summary>Moves the selection (raising BeforeSelChange, which may cancel, AfterSelChange and SelChange).</summary>
        Private Function SetSelection(row As Integer, col As Integer, rowSel As Integer, colSel As Integer) As Boolean
            row = Fit(row, _rows) : col = Fit(col, _cols) : rowSel = Fit(rowSel, _rows) : colSel = Fit(colSel, _cols)
            If SelectionMode = SelectionModeEnum.Cell Then rowSel = row : colSel = col
            If SelectionMode = SelectionModeEnum.Row Then colSel = col
            If row = _row AndAlso col = _col AndAlso rowSel = _rowSel AndAlso colSel = _colSel Then Return True
            Dim old As CellRange = Selection
            Dim before As New RangeEventArgs(old, New CellRange(row, col, rowSel, colSel))
            RaiseEvent BeforeSelChange(Me, before)
            If before.Cancel Then Return False
            If _editing Then FinishEditing()
            _row = row : _col = col : _rowSel = rowSel : _colSel = colSel
            Repaint()
            RaiseEvent AfterSelChange(Me, New RangeEventArgs(old, Selection))
            RaiseEvent SelChange(Me, EventArgs.Empty)
            Return True
        End Function

        Private Function IsSelected(row As Integer, col As Integer) As Boolean
            Dim s As CellRange = Selection
            Return s.r1 >= 0 AndAlso row >= s.r1 AndAlso row <= s.r2 AndAlso col >= s.c1 AndAlso col <= s.c2
        End Function

        Public Overloads Sub Invalidate(row As Integer, col As Integer)
            Invalidate()
        End Sub

        Public Overloads Sub Invalidate(rg As CellRange)
            Invalidate()
        End Sub

#End Region

#Region " Editing "

        ''' <summary>The text box editing a cell, Nothing when no cell is being edited.</summary>
        Public ReadOnly Property Editor As Control
            Get
                Return If(_editing, _tb, Nothing)
            End Get
        End Property

        ''' <summary>Opens the editor on a cell (BeforeEdit may cancel; StartEdit follows). A check box cell toggles instead.</summary>
        Public Function StartEditing(row As Integer, col As Integer) As Boolean
            If Not FinishEditing() Then Return False
            If Not CanEdit(row, col) Then Return False
            If IsCheckCell(row, col) Then Return ToggleCheck(row, col)
            Dim e As New RowColEventArgs(row, col)
            RaiseEvent BeforeEdit(Me, e)
            If e.Cancel Then Return False
            [Select](row, col, True)
            _editRow = row : _editCol = col : _editing = True
            _tb.Font = Font
            _tb.Text = CellText(row, col)
            _tb.Bounds = GetCellRect(row, col)
            _tb.Visible = True
            _tb.Focus()
            _tb.SelectAll()
            RaiseEvent StartEdit(Me, New RowColEventArgs(row, col))
            Return True
        End Function

        Private Function CanEdit(row As Integer, col As Integer) As Boolean
            Return AllowEditing AndAlso row >= _rows.Fixed AndAlso row < _rows.Count AndAlso col >= _cols.Fixed AndAlso col < _cols.Count AndAlso _cols(col).AllowEditing
        End Function

        Public Function FinishEditing() As Boolean
            Return FinishEditing(False)
        End Function

        ''' <summary>Ends editing: cancel drops the text; otherwise ValidateEdit (may cancel) runs, then the editor's text is stored and AfterEdit raised.</summary>
        Public Function FinishEditing(cancel As Boolean) As Boolean
            If Not _editing Then Return True
            If _finishing Then Return False
            _finishing = True
            Try
                If Not cancel Then
                    Dim v As New ValidateEditEventArgs(_editRow, _editCol)
                    RaiseEvent ValidateEdit(Me, v)
                    If v.Cancel Then
                        If _tb.Visible Then _tb.Focus()
                        Return False
                    End If
                    SetData(_editRow, _editCol, _tb.Text)
                End If
                _editing = False
                _tb.Visible = False
                If ContainsFocus Then Focus()
                If Not cancel Then RaiseEvent AfterEdit(Me, New RowColEventArgs(_editRow, _editCol))
                Return True
            Finally
                _finishing = False
            End Try
        End Function

        Private Function ToggleCheck(row As Integer, col As Integer) As Boolean
            Dim e As New RowColEventArgs(row, col)
            RaiseEvent BeforeEdit(Me, e)
            If e.Cancel Then Return False
            Dim v As New ValidateEditEventArgs(row, col)
            RaiseEvent ValidateEdit(Me, v)
            If v.Cancel Then Return False
            Dim d As Double
            Dim cur As Object = GetData(row, col)
            SetData(row, col, Not (If(TypeOf cur Is Boolean, DirectCast(cur, Boolean), ToNumber(cur, d) AndAlso d <> 0)))
            RaiseEvent AfterEdit(Me, New RowColEventArgs(row, col))
            Return True
        End Function

        ''' <summary>Enter ends the edit and Escape cancels it, before the form's AcceptButton or CancelButton sees the key.</summary>
        Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
            If _editing AndAlso (keyData = Keys.Enter OrElse keyData = Keys.Escape) Then
                FinishEditing(keyData = Keys.Escape)
                Return True
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End Function

#End Region

#Region " Painting "

        ''' <summary>Raises OwnerDrawCell for a painted cell (DrawMode OwnerDraw).</summary>
        Protected Overridable Sub OnOwnerDrawCell(sender As Object, e As OwnerDrawCellEventArgs)
            RaiseEvent OwnerDrawCell(sender, e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Not _redraw OrElse _initDepth > 0 Then Return
            EnsureLayout()
            Dim area As Rectangle = CellArea()
            Using bg As New SolidBrush(BackColor)
                e.Graphics.FillRectangle(bg, ClientRectangle)
            End Using
            If _vOn AndAlso _hOn Then e.Graphics.FillRectangle(SystemBrushes.Control, area.Right, area.Bottom, _vs.Width, _hs.Height)
            PaintCells(e.Graphics, RowBand(), ColBand(), area)
            If FocusRect <> FocusRectEnum.None AndAlso Focused AndAlso _row >= 0 AndAlso _col >= 0 Then
                Dim r As Rectangle = GetCellRect(_row, _col)
                If r.IntersectsWith(area) Then ControlPaint.DrawFocusRectangle(e.Graphics, New Rectangle(r.X, r.Y, r.Width - 1, r.Height - 1))
            End If
            If BorderStyle = Util.BaseControls.BorderStyleEnum.FixedSingle Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>Paints every cell of the bands (merged fixed cells once), each clipped to its part of the grid.</summary>
        Private Sub PaintCells(g As Graphics, rows As List(Of Band), cols As List(Of Band), area As Rectangle)
            Dim fixH As Integer = rows.Where(Function(b) b.Fixed).Sum(Function(b) b.Size)
            Dim fixW As Integer = cols.Where(Function(b) b.Fixed).Sum(Function(b) b.Size)
            _painting = True
            Try
                For ri As Integer = 0 To rows.Count - 1
                    For ci As Integer = 0 To cols.Count - 1
                        Dim m As CellRange = MergeAt(rows, cols, ri, ci)
                        If m.r1 <> ri OrElse m.c1 <> ci Then Continue For
                        Dim rb As Band = rows(ri), cb As Band = cols(ci)
                        Dim bounds As New Rectangle(cb.Pos, rb.Pos, cols(m.c2).Pos + cols(m.c2).Size - cb.Pos, rows(m.r2).Pos + rows(m.r2).Size - rb.Pos)
                        Dim part As Rectangle = Rectangle.FromLTRB(If(cb.Fixed, 0, fixW), If(rb.Fixed, 0, fixH), If(cb.Fixed, fixW, area.Right), If(rb.Fixed, fixH, area.Bottom))
                        g.SetClip(Rectangle.Intersect(bounds, part))
                        Dim e As New OwnerDrawCellEventArgs(Me, g, rb.Index, cb.Index, bounds, StyleOf(rb.Index, cb.Index))
                        If DrawMode = DrawModeEnum.OwnerDraw Then OnOwnerDrawCell(Me, e)
                        If Not e.Handled Then e.DrawCell(DrawCellFlags.All)
                    Next
                Next
            Finally
                _painting = False
                g.ResetClip()
            End Try
        End Sub

        ''' <summary>
        ''' Band positions of the merged block holding a cell: with AllowMerging FixedOnly a fixed
        ''' cell merges across with equal neighbours when its row allows merging, else down when
        ''' its column does (never across the fixed/scrollable boundary).
        ''' </summary>
        Private Function MergeAt(rows As List(Of Band), cols As List(Of Band), ri As Integer, ci As Integer) As CellRange
            Dim m As New CellRange(ri, ci, ri, ci)
            Dim rb As Band = rows(ri), cb As Band = cols(ci)
            If AllowMerging = AllowMergingEnum.None OrElse Not (rb.Fixed OrElse cb.Fixed) Then Return m
            Dim t As String = CellText(rb.Index, cb.Index)
            If t.Length = 0 Then Return m
            Dim rw As RowCol = _rows.Items(rb.Index), cl As RowCol = _cols.Items(cb.Index)
            If rw IsNot Nothing AndAlso rw.AllowMerging Then
                Do While m.c1 > 0 AndAlso cols(m.c1 - 1).Fixed = cb.Fixed AndAlso CellText(rb.Index, cols(m.c1 - 1).Index) = t
                    m.c1 -= 1
                Loop
                Do While m.c2 < cols.Count - 1 AndAlso cols(m.c2 + 1).Fixed = cb.Fixed AndAlso CellText(rb.Index, cols(m.c2 + 1).Index) = t
                    m.c2 += 1
                Loop
            End If
            If m.c1 = m.c2 AndAlso cl IsNot Nothing AndAlso cl.AllowMerging Then
                Do While m.r1 > 0 AndAlso rows(m.r1 - 1).Fixed = rb.Fixed AndAlso CellText(rows(m.r1 - 1).Index, cb.Index) = t
                    m.r1 -= 1
                Loop
                Do While m.r2 < rows.Count - 1 AndAlso rows(m.r2 + 1).Fixed = rb.Fixed AndAlso CellText(rows(m.r2 + 1).Index, cb.Index) = t
                    m.r2 += 1
                Loop
            End If
            Return m
        End Function

        Private Function StyleOf(row As Integer, col As Integer) As CellStyle
            Dim isFixed As Boolean = IsFixedCell(row, col)
            If Not isFixed AndAlso IsSelected(row, col) Then
                If SelectionMode <> SelectionModeEnum.Row AndAlso row = _row AndAlso col = _col Then Return _styles.Focus
                Return _styles.Highlight
            End If
            Dim rw As RowCol = _rows.Items(row)
            If rw IsNot Nothing AndAlso rw.Style IsNot Nothing Then Return rw.Style
            Return If(isFixed, _styles.Fixed, _styles.Normal)
        End Function

        Private Function BackOf(s As CellStyle) As Color
            If Not s.BackColor.IsEmpty Then Return s.BackColor
            Return If(_styles.Normal.BackColor.IsEmpty, BackColor, _styles.Normal.BackColor)
        End Function

        Private Function ForeOf(s As CellStyle) As Color
            If Not s.ForeColor.IsEmpty Then Return s.ForeColor
            Return If(_styles.Normal.ForeColor.IsEmpty, ForeColor, _styles.Normal.ForeColor)
        End Function

        ''' <summary>Paints the parts of a cell not painted yet: background, content (text or check box), grid lines.</summary>
        Friend Sub DrawCellParts(e As OwnerDrawCellEventArgs, flags As DrawCellFlags)
            flags = flags And Not e.Drawn
            e.Drawn = e.Drawn Or flags
            Dim g As Graphics = e.Graphics, b As Rectangle = e.Bounds
            If (flags And DrawCellFlags.Background) <> 0 Then
                Using br As New SolidBrush(BackOf(e.Style))
                    g.FillRectangle(br, b)
                End Using
            End If
            If (flags And Not (DrawCellFlags.Background Or DrawCellFlags.Border)) <> 0 Then DrawContent(g, e.Row, e.Col, b, e.Style)
            If (flags And DrawCellFlags.Border) <> 0 AndAlso e.Style.Border.Style <> BorderStyleEnum.None Then
                Using p As New Pen(e.Style.Border.Color)
                    g.DrawLine(p, b.Right - 1, b.Top, b.Right - 1, b.Bottom - 1)
                    g.DrawLine(p, b.Left, b.Bottom - 1, b.Right - 1, b.Bottom - 1)
                End Using
            End If
        End Sub

        Private Sub DrawContent(g As Graphics, row As Integer, col As Integer, b As Rectangle, s As CellStyle)
            Dim v As Object = GetData(row, col)
            If IsCheckCell(row, col) Then
                Dim box As New Rectangle(b.X + (b.Width - BoxSize) \ 2, b.Y + (b.Height - BoxSize) \ 2, BoxSize, BoxSize)
                ControlPaint.DrawCheckBox(g, box, If(TypeOf v Is Boolean AndAlso DirectCast(v, Boolean), ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
                Return
            End If
            Dim t As String = Convert.ToString(v, CultureInfo.CurrentCulture)
            If t.Length > 0 Then
                Dim d As Double
                Using br As New SolidBrush(ForeOf(s)), sf As New StringFormat(StringFormatFlags.NoWrap)
                    sf.LineAlignment = StringAlignment.Center
                    sf.Trimming = StringTrimming.EllipsisCharacter
                    sf.Alignment = If(Not TypeOf v Is String AndAlso ToNumber(v, d), StringAlignment.Far, StringAlignment.Near)
                    g.DrawString(t, Font, br, New RectangleF(b.X + 2, b.Y, b.Width - 4, b.Height), sf)
                End Using
            End If
            If HasButton(row, col) Then
                Dim r As Rectangle = ButtonRect(b)
                ControlPaint.DrawButton(g, r, ButtonState.Normal)
                TextRenderer.DrawText(g, "...", Font, r, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
        End Sub

        ''' <summary>Editable cells of a ComboList "..." column show a button: all of them with ShowButtons Always, else the current cell.</summary>
        Private Function HasButton(row As Integer, col As Integer) As Boolean
            Return _cols.Items(col) IsNot Nothing AndAlso _cols(col).ComboList = "..." AndAlso CanEdit(row, col) AndAlso
                (ShowButtons = ShowButtonsEnum.Always OrElse (row = _row AndAlso col = _col)) AndAlso Not (_editing AndAlso row = _editRow AndAlso col = _editCol)
        End Function

        Private Shared Function ButtonRect(b As Rectangle) As Rectangle
            Return New Rectangle(b.Right - 18, b.Y + 1, 16, Math.Max(1, b.Height - 3))
        End Function

        ''' <summary>Picture of the whole grid (all visible rows and columns, not scrolled).</summary>
        Public Function CreateImage() As Image
            EnsureLayout()
            Dim rows As List(Of Band) = MakeBand(_rows, _fixRows, _scrRows, 0, Integer.MaxValue, False)
            Dim cols As List(Of Band) = MakeBand(_cols, _fixCols, _scrCols, 0, Integer.MaxValue, False)
            Dim area As New Rectangle(0, 0, Math.Max(1, cols.Sum(Function(b) b.Size)), Math.Max(1, rows.Sum(Function(b) b.Size)))
            Dim bmp As New Bitmap(area.Width, area.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(BackColor)
                PaintCells(g, rows, cols, area)
            End Using
            Return bmp
        End Function

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            Invalidate()
            MyBase.OnGotFocus(e)
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            Invalidate()
            MyBase.OnLostFocus(e)
        End Sub

#End Region

#Region " Mouse and keyboard "

        ''' <summary>Column whose right edge in a fixed row lies under x (for sizing), or -1.</summary>
        Private Function SizingColumn(x As Integer, y As Integer) As Integer
            If AllowResizing <> AllowResizingEnum.Columns OrElse y >= _fixH Then Return -1
            For Each b As Band In ColBand()
                If Math.Abs(x - (b.Pos + b.Size)) <= 3 Then Return b.Index
            Next
            Return -1
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If Not FinishEditing() Then Return
            If Not ContainsFocus Then Focus()
            RaiseEvent BeforeMouseDown(Me, New BeforeMouseDownEventArgs(e.Button, e.Clicks, e.X, e.Y))
            Dim hit As HitTestInfo = HitTest(e.X, e.Y)
            _downRow = hit.Row : _downCol = hit.Column
            If e.Button = MouseButtons.Left AndAlso _sizeCol >= 0 Then
                _sizing = True : _sizeX = e.X : _sizeW = _cols(_sizeCol).Width
            ElseIf e.Button = MouseButtons.Left AndAlso hit.Row >= _rows.Fixed AndAlso hit.Column >= _cols.Fixed Then
                Dim range As Boolean = SelectionMode = SelectionModeEnum.CellRange OrElse SelectionMode = SelectionModeEnum.Default
                Dim onButton As Boolean = HasButton(hit.Row, hit.Column) AndAlso ButtonRect(GetCellRect(hit.Row, hit.Column)).Contains(e.Location)
                If range AndAlso (ModifierKeys And Keys.Shift) <> 0 Then
                    SetSelection(_row, _col, hit.Row, hit.Column)
                Else
                    SetSelection(hit.Row, hit.Column, hit.Row, hit.Column)
                End If
                _selecting = range
                If onButton Then
                    RaiseEvent CellButtonClick(Me, New RowColEventArgs(hit.Row, hit.Column))
                ElseIf IsCheckCell(hit.Row, hit.Column) Then
                    If e.Clicks = 1 Then StartEditing(hit.Row, hit.Column)
                ElseIf e.Clicks = 2 Then
                    StartEditing(hit.Row, hit.Column)
                End If
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            If _sizing Then
                Dim w As Integer = Math.Max(1, _sizeW + e.X - _sizeX)
                If _cols.MinSize > 0 Then w = Math.Max(w, _cols.MinSize)
                If _cols.MaxSize > 0 Then w = Math.Min(w, _cols.MaxSize)
                _cols(_sizeCol).Width = w
            ElseIf _selecting AndAlso e.Button = MouseButtons.Left Then
                Dim hit As HitTestInfo = HitTest(e.X, e.Y)
                If hit.Row >= _rows.Fixed AndAlso hit.Column >= _cols.Fixed Then SetSelection(_row, _col, hit.Row, hit.Column)
            ElseIf e.Button = MouseButtons.None Then
                Dim c As Integer = SizingColumn(e.X, e.Y)
                If c >= 0 Then
                    Cursor = Cursors.SizeWE
                ElseIf _sizeCol >= 0 Then
                    Cursor = Cursors.Default
                End If
                _sizeCol = c
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            _selecting = False
            If _sizing Then
                _sizing = False
                RaiseEvent AfterResizeColumn(Me, New RowColEventArgs(-1, _sizeCol))
            ElseIf e.Button = MouseButtons.Left AndAlso AllowSorting = AllowSortingEnum.Free AndAlso _downRow >= 0 AndAlso _downRow < _rows.Fixed AndAlso _downCol >= 0 Then
                Dim hit As HitTestInfo = HitTest(e.X, e.Y)
                If hit.Row = _downRow AndAlso hit.Column = _downCol Then
                    Dim s As New SortColEventArgs
                    RaiseEvent BeforeSort(Me, s)
                    If Not s.Cancel Then
                        _sortAsc = Not (_sortCol = hit.Column AndAlso _sortAsc)
                        _sortCol = hit.Column
                        Sort(If(_sortAsc, SortFlags.Ascending, SortFlags.Descending), hit.Column)
                    End If
                End If
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse _row < 0 OrElse _col < 0 Then Return
            EnsureLayout()
            Dim page As Integer = Math.Max(1, _vs.LargeChange)
            Dim r As Integer = If(e.Shift, _rowSel, _row), c As Integer = If(e.Shift, _colSel, _col)
            Select Case e.KeyCode
                Case Keys.Up : r = StepBy(_scrRows, r, -1)
                Case Keys.Down : r = StepBy(_scrRows, r, 1)
                Case Keys.Left : c = StepBy(_scrCols, c, -1)
                Case Keys.Right : c = StepBy(_scrCols, c, 1)
                Case Keys.PageUp : r = StepBy(_scrRows, r, -page)
                Case Keys.PageDown : r = StepBy(_scrRows, r, page)
                Case Keys.Home : If e.Control Then r = StepBy(_scrRows, r, -_scrRows.Count) Else c = StepBy(_scrCols, c, -_scrCols.Count)
                Case Keys.End : If e.Control Then r = StepBy(_scrRows, r, _scrRows.Count) Else c = StepBy(_scrCols, c, _scrCols.Count)
                Case Keys.F2 : StartEditing(_row, _col) : Return
                Case Keys.Space : If IsCheckCell(_row, _col) Then StartEditing(_row, _col)
                    Return
                Case Else : Return
            End Select
            e.Handled = True
            If e.Shift AndAlso SelectionMode <> SelectionModeEnum.Cell AndAlso SelectionMode <> SelectionModeEnum.Row Then
                [Select](_row, _col, r, c, True)
            Else
                [Select](r, c, True)
            End If
        End Sub

        Private Shared Function StepBy(list As List(Of Integer), index As Integer, delta As Integer) As Integer
            If list.Count = 0 Then Return index
            Return list(Math.Max(0, Math.Min(list.Count - 1, Ord(list, index) + delta)))
        End Function

        ''' <summary>Typing on the current cell starts editing with the typed character.</summary>
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse _row < 0 OrElse _col < 0 OrElse IsCheckCell(_row, _col) Then Return
            If StartEditing(_row, _col) AndAlso _editing Then
                _tb.Text = e.KeyChar.ToString()
                _tb.SelectionStart = 1
                e.Handled = True
            End If
        End Sub

#End Region

    End Class

End Namespace
