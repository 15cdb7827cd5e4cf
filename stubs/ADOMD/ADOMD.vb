' Stand-in for the OLAP server and its client libraries (ADODB and ADOMD), written from how this program calls
' them. This file holds the ADOMD objects the program uses: Cellset (CellsetClass), Axes, Positions, Members and
' Cells. Open runs the MDX through the ADODB stand-in's evaluator and keeps the whole result, so a cellset stays
' readable after its connection is closed.

Namespace ADOMD

    Public Interface ICellset
        Sub Close()
    End Interface

    Public Class Cellset
        Implements ICellset
        Private _r As ADODB.CellResult
        Private _axes As Axes

        Public Property ActiveConnection As Object
        Public Property Source As String = ""

        Public ReadOnly Property State As Integer
            Get
                Return If(_r Is Nothing, 0, 1)
            End Get
        End Property

        ''' <summary>DataSource is the MDX; ActiveConnection an open ADODB.Connection or a connection string.</summary>
        Public Sub Open(Optional ByVal DataSource As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing)
            If DataSource IsNot Nothing Then Source = CStr(DataSource)
            If ActiveConnection IsNot Nothing Then Me.ActiveConnection = ActiveConnection
            Dim conn As ADODB.Connection = TryCast(Me.ActiveConnection, ADODB.Connection)
            If conn Is Nothing AndAlso TypeOf Me.ActiveConnection Is String Then
                conn = New ADODB.Connection()
                conn.Open(CStr(Me.ActiveConnection))
            End If
            If conn Is Nothing Then Throw ADODB.OlapError("The cellset has no active connection.")
            _r = conn.Query(Source)
            _axes = New Axes(_r.Axes.Select(Function(s) New Axis(s)).ToList())
        End Sub

        Public Sub Close() Implements ICellset.Close
            _r = Nothing
            _axes = Nothing
        End Sub

        Private Function Result() As ADODB.CellResult
            If _r Is Nothing Then Throw ADODB.OlapError("Operation is not allowed when the object is closed.")
            Return _r
        End Function

        Public ReadOnly Property Axes As Axes
            Get
                Result()
                Return _axes
            End Get
        End Property

        ''' <summary>The WHERE tuple as one position.</summary>
        Public ReadOnly Property FilterAxis As Axis
            Get
                Return New Axis(New ADODB.MemberSet From {Result().Slicer})
            End Get
        End Property

        ''' <summary>One index per axis (axis 0 first), or a single cell ordinal.</summary>
        Default Public ReadOnly Property Item(ByVal Index1 As Object, ByVal ParamArray More As Object()) As Cell
            Get
                Dim r As ADODB.CellResult = Result()
                Dim Index As Object() = {Index1}.Concat(More).ToArray()
                Dim o As Integer = 0
                If Index.Length = 1 Then
                    o = CInt(Index(0))
                Else
                    If Index.Length <> r.Axes.Count Then Throw ADODB.OlapError("The cellset has " & r.Axes.Count & " axes.")
                    Dim f As Integer = 1
                    For i As Integer = 0 To Index.Length - 1
                        If CInt(Index(i)) < 0 OrElse CInt(Index(i)) >= r.Axes(i).Count Then Throw New ArgumentOutOfRangeException("Index")
                        o += CInt(Index(i)) * f
                        f *= r.Axes(i).Count
                    Next
                End If
                If o < 0 OrElse o >= r.Values.Length Then Throw New ArgumentOutOfRangeException("Index")
                Return New Cell(r, o)
            End Get
        End Property
    End Class

    Public Class CellsetClass
        Inherits Cellset
    End Class

    ''' <summary>A read-only list with Count, a default Item and For Each.</summary>
    Public MustInherit Class ItemList(Of T)
        Implements IEnumerable
        Friend ReadOnly List As List(Of T)
        Friend Sub New(ByVal items As List(Of T))
            List = items
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As T
            Get
                Return List(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Axes
        Inherits ItemList(Of Axis)
        Friend Sub New(ByVal items As List(Of Axis))
            MyBase.New(items)
        End Sub
    End Class

    Public Class Axis
        Private ReadOnly _set As ADODB.MemberSet
        Private _positions As Positions

        Friend Sub New(ByVal s As ADODB.MemberSet)
            _set = s
        End Sub

        Public ReadOnly Property DimensionCount As Integer
            Get
                Return If(_set.Count = 0, 0, _set(0).Length)
            End Get
        End Property

        Public ReadOnly Property Positions As Positions
            Get
                If _positions Is Nothing Then _positions = New Positions(Enumerable.Range(0, _set.Count).Select(Function(i) New Position(_set, i)).ToList())
                Return _positions
            End Get
        End Property
    End Class

    Public Class Positions
        Inherits ItemList(Of Position)
        Friend Sub New(ByVal items As List(Of Position))
            MyBase.New(items)
        End Sub
    End Class

    Public Class Position
        Private ReadOnly _members As Members
        Public ReadOnly Property Ordinal As Integer

        Friend Sub New(ByVal s As ADODB.MemberSet, ByVal i As Integer)
            Ordinal = i
            _members = New Members(Enumerable.Range(0, s(i).Length).Select(Function(k) CType(New __ComObject(s, i, k), Member)).ToList())
        End Sub

        Public ReadOnly Property Members As Members
            Get
                Return _members
            End Get
        End Property
    End Class

    Public Class Members
        Inherits ItemList(Of Member)
        Friend Sub New(ByVal items As List(Of Member))
            MyBase.New(items)
        End Sub
    End Class

    ''' <summary>A member of a position. Its runtime class is __ComObject, the name the program tests for.</summary>
    Public MustInherit Class Member
        Friend M As ADODB.OlapMember
        Private ReadOnly _drilled, _sameParent As Boolean

        Friend Sub New(ByVal s As ADODB.MemberSet, ByVal i As Integer, ByVal k As Integer)
            M = s(i)(k)
            Dim same As Func(Of ADODB.OlapMember(), Boolean) = Function(t) Enumerable.Range(0, k).All(Function(j) t(j).Base() Is s(i)(j).Base())
            _drilled = i + 1 < s.Count AndAlso same(s(i + 1)) AndAlso M.IsAncestorOf(s(i + 1)(k))
            _sameParent = i > 0 AndAlso s(i - 1)(k).Base().Parent Is M.Base().Parent
        End Sub

        Public ReadOnly Property UniqueName As String
            Get
                Return M.UniqueName
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return M.Name
            End Get
        End Property
        ''' <summary>The VisualTotals pattern for a visual total.</summary>
        Public ReadOnly Property Caption As String
            Get
                Return M.Caption
            End Get
        End Property
        Public ReadOnly Property Description As String
            Get
                Return ""
            End Get
        End Property
        ''' <summary>The level's unique name, e.g. [Product].[Product Family].</summary>
        Public ReadOnly Property LevelName As String
            Get
                Return M.LevelInfo.UniqueName
            End Get
        End Property
        Public ReadOnly Property LevelDepth As Integer
            Get
                Return M.Level
            End Get
        End Property
        Public ReadOnly Property ChildCount As Integer
            Get
                Return M.Base().Children.Count
            End Get
        End Property
        ''' <summary>True when the next position holds a descendant of this member at the same place.</summary>
        Public ReadOnly Property DrilledDown As Boolean
            Get
                Return _drilled
            End Get
        End Property
        Public ReadOnly Property ParentSameAsPrev As Boolean
            Get
                Return _sameParent
            End Get
        End Property
        Public ReadOnly Property Type As Integer
            Get
                Return M.MemberType
            End Get
        End Property
    End Class

    Public NotInheritable Class __ComObject
        Inherits Member
        Friend Sub New(ByVal s As ADODB.MemberSet, ByVal i As Integer, ByVal k As Integer)
            MyBase.New(s, i, k)
        End Sub
    End Class

    Public Class Cell
        Private ReadOnly _r As ADODB.CellResult, _o As Integer

        Friend Sub New(ByVal r As ADODB.CellResult, ByVal o As Integer)
            _r = r
            _o = o
        End Sub

        ''' <summary>Nothing for an empty cell.</summary>
        Public ReadOnly Property Value As Object
            Get
                Return _r.Values(_o)
            End Get
        End Property
        Public ReadOnly Property FormattedValue As String
            Get
                Return _r.Formatted(_o)
            End Get
        End Property
        Public ReadOnly Property Ordinal As Integer
            Get
                Return _o
            End Get
        End Property
        ''' <summary>VALUE, FORMATTED_VALUE, CELL_ORDINAL, FORMAT_STRING; the font and colour properties are DBNull.</summary>
        Public ReadOnly Property Properties As Properties
            Get
                Return New Properties(New List(Of [Property]) From {
                    New [Property]("VALUE", If(Value, DBNull.Value)), New [Property]("FORMATTED_VALUE", FormattedValue),
                    New [Property]("CELL_ORDINAL", _o), New [Property]("FORMAT_STRING", _r.Formats(_o)),
                    New [Property]("FORE_COLOR", DBNull.Value), New [Property]("BACK_COLOR", DBNull.Value),
                    New [Property]("FONT_NAME", DBNull.Value), New [Property]("FONT_SIZE", DBNull.Value), New [Property]("FONT_FLAGS", DBNull.Value)})
            End Get
        End Property
    End Class

    Public Class Properties
        Implements IEnumerable
        Private ReadOnly _list As List(Of [Property])
        Friend Sub New(ByVal list As List(Of [Property]))
            _list = list
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        ''' <summary>By position or by name, any case, brackets optional.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As [Property]
            Get
                If Not TypeOf Index Is String Then Return _list(CInt(Index))
                Dim p As [Property] = _list.Find(Function(x) String.Equals(x.Name, CStr(Index).Trim("["c, "]"c), StringComparison.OrdinalIgnoreCase))
                If p Is Nothing Then Throw ADODB.OlapError("The cell property '" & CStr(Index) & "' does not exist.")
                Return p
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class [Property]
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As Object
        Friend Sub New(ByVal name As String, ByVal value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

End Namespace
