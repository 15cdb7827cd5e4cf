' Stand-in for the OLAP server and its client libraries (ADODB and ADOMD), written from how this program calls
' them. This file holds the MDX evaluator: sets, members and values over the cube's fact rows, calculated
' members by solve order, NON EMPTY, VisualTotals, formatting, DRILLTHROUGH and UPDATE CUBE.
Imports System.Globalization

Namespace ADODB

    ''' <summary>A set: a list of tuples, each one member per dimension it spans.</summary>
    Friend Class MemberSet
        Inherits List(Of OlapMember())
        Public Sub New()
        End Sub
        Public Sub New(ByVal items As IEnumerable(Of OlapMember()))
            MyBase.New(items)
        End Sub
    End Class

    ''' <summary>What a SELECT returns: the tuples of each axis, the slicer and every cell, ordinal = i0 + i1 * |axis 0| + ...</summary>
    Friend Class CellResult
        Public Axes As New List(Of MemberSet), Slicer As OlapMember() = New OlapMember() {}
        Public Values As Object(), Formatted As String(), Formats As String()
    End Class

    ''' <summary>The value of a cell whose calculation refers back to itself.</summary>
    Friend Class CellError
        Inherits Exception
        Public Shared ReadOnly Value As New Object
    End Class

    Friend Class MdxQuery
        Public ReadOnly Cube As OlapCube
        Private ReadOnly _extra As List(Of Delta)
        Private ReadOnly _calcs As New List(Of OlapMember)
        Private ReadOnly _calcKeys As New Dictionary(Of String, OlapMember)
        Private ReadOnly _setDefs As New Dictionary(Of String, MdxNode)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _sets As New Dictionary(Of String, MemberSet)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _stored As New Dictionary(Of String, Object)
        Private ReadOnly _active As New HashSet(Of String)

        Public Sub New(ByVal cube As OlapCube, ByVal staged As List(Of Delta))
            Me.Cube = cube
            _extra = If(staged, New List(Of Delta))
            For Each m As OlapMember In cube.Calcs
                AddCalc(m, Nothing)
            Next
            For Each s As String() In cube.Sets
                _setDefs(s(0)) = MdxParser.ParseExpression(s(2))
            Next
        End Sub

        Private Shared Function Key(ByVal segs As IEnumerable(Of String)) As String
            Return String.Join(ChrW(1), segs.Select(Function(s) s.ToLowerInvariant()))
        End Function

        Private Sub AddCalc(ByVal m As OlapMember, ByVal written As MdxNode)
            _calcs.RemoveAll(Function(x) x.UniqueName = m.UniqueName)
            _calcs.Add(m)
            _calcKeys(Key(NameParts(m.UniqueName))) = m
            If written IsNot Nothing Then _calcKeys(Key(written.Args.Select(Function(s) s.Text))) = m
        End Sub

        Private Function Defaults() As OlapMember()
            Return Cube.Dims.Select(Function(d) d.DefaultMember).ToArray()
        End Function

        ''' <summary>Resolves a name such as a member unique name; Nothing when it names nothing.</summary>
        Friend Function Resolve(ByVal text As String) As Object
            Try
                Return Evaluate(MdxParser.ParseExpression(text), Defaults())
            Catch ex As System.Runtime.InteropServices.COMException
                Return Nothing
            End Try
        End Function

#Region "Statements"
        Private Sub Define(ByVal st As MdxStatement)
            For Each d As MdxNode In st.Defs
                Dim segs As List(Of MdxNode) = d.Args(0).Args
                If d.Kind = "SET" Then
                    _setDefs(segs.Last().Text) = d.Args(1)
                    _sets.Remove(segs.Last().Text)
                    Continue For
                End If
                Dim dm As OlapDim = Cube.FindDim(segs(0).Text)
                If dm Is Nothing OrElse segs.Count < 2 Then Throw OlapError("The calculated member " & Text(d.Args(0)) & " must name a dimension of cube [" & Cube.Name & "].")
                Dim parent As OlapMember = Nothing
                If segs.Count > 2 Then
                    Dim pn As New MdxNode With {.Kind = "PATH", .Args = segs.Take(segs.Count - 1).ToList()}
                    parent = ToMbr(Evaluate(pn, Defaults()))
                End If
                AddCalc(OlapMember.NewCalc(dm, parent, segs.Last().Text, d.Args(1), CInt(d.Value), d.Text, _calcs.Count), d.Args(0))
            Next
        End Sub

        Private Function Slicer(ByVal st As MdxStatement, ByRef tuple As OlapMember()) As OlapMember()
            Dim c As OlapMember() = Defaults()
            tuple = New OlapMember() {}
            If st.Where Is Nothing Then Return c
            Dim s As MemberSet = ToSet(Evaluate(st.Where, c))
            If s.Count <> 1 Then Throw OlapError("The WHERE clause must name exactly one tuple.")
            tuple = s(0)
            Return WithTuple(c, tuple)
        End Function

        Public Function Run(ByVal st As MdxStatement) As CellResult
            Define(st)
            Dim res As New CellResult
            Dim c As OlapMember() = Slicer(st, res.Slicer)
            Dim axes As List(Of MdxNode) = st.Axes.OrderBy(Function(a) CInt(a.Value)).ToList()
            For i As Integer = 0 To axes.Count - 1
                If CInt(axes(i).Value) <> i Then Throw OlapError("Axis numbers must run from 0 without gaps.")
            Next
            Dim sets As List(Of MemberSet) = axes.Select(Function(a) ToSet(Evaluate(a.Args(0), c))).ToList()
            Dim used As New List(Of OlapDim)(res.Slicer.Select(Function(m) m.Dimension))
            For Each m As OlapMember In sets.Where(Function(s) s.Count > 0).SelectMany(Function(s) s(0))
                If used.Contains(m.Dimension) Then Throw OlapError("The " & m.Dimension.Name & " dimension is used by more than one axis or by an axis and the WHERE clause.")
                used.Add(m.Dimension)
            Next
            Dim full As List(Of MemberSet) = sets.ToList()
            For k As Integer = 0 To axes.Count - 1
                If Not axes(k).Flag Then Continue For
                Dim kk As Integer = k
                sets(k) = New MemberSet(full(k).Where(Function(t) Combos(full, kk).Any(Function(o) Not IsNothing(SafeCell(WithTuple(WithTuple(c, t), o))))))
            Next
            res.Axes = sets
            Dim n As Integer = sets.Aggregate(1, Function(acc, s) acc * s.Count)
            res.Values = New Object(n - 1) {} : res.Formatted = New String(n - 1) {} : res.Formats = New String(n - 1) {}
            For o As Integer = 0 To n - 1
                Dim ctx As OlapMember() = c, rest As Integer = o
                For Each s As MemberSet In sets
                    ctx = WithTuple(ctx, s(rest Mod s.Count))
                    rest \= s.Count
                Next
                Dim v As Object = SafeCell(ctx)
                res.Formats(o) = FormatOf(ctx)
                res.Values(o) = If(v Is CellError.Value, "#ERR", v)
                res.Formatted(o) = If(v Is CellError.Value, "#ERR", FormatValue(v, res.Formats(o)))
            Next
            Return res
        End Function

        ''' <summary>Every tuple that joins the positions of all axes except axis k (one empty tuple when there are none).</summary>
        Private Shared Function Combos(ByVal sets As List(Of MemberSet), ByVal k As Integer) As IEnumerable(Of OlapMember())
            Dim r As IEnumerable(Of OlapMember()) = {New OlapMember() {}}
            For i As Integer = 0 To sets.Count - 1
                If i = k Then Continue For
                Dim s As MemberSet = sets(i)
                r = r.SelectMany(Function(a) s.Select(Function(b) a.Concat(b).ToArray()))
            Next
            Return r
        End Function

        Public Function DrillThrough(ByVal st As MdxStatement) As Recordset
            If Not Cube.Drill Then Throw OlapError("Drillthrough is not enabled on cube [" & Cube.Name & "].")
            If st.Axes.Count > 0 Then Throw OlapError("DRILLTHROUGH takes SELECT FROM [cube] WHERE (tuple) only.")
            Define(st)
            Dim c As OlapMember() = Slicer(st, Nothing)
            If c.Any(Function(m) m.IsCalc) Then Throw OlapError("Drillthrough is not allowed on a calculated cell.")
            Dim dims As List(Of OlapDim) = Cube.Dims.Skip(1).ToList()
            Dim measures As List(Of OlapMember) = Cube.Dims(0).Roots.FindAll(Function(m) m.Col >= 0)
            Dim cols As String() = dims.Select(Function(d) d.UniqueName & "." & Bracket(d.Levels.Last().Name)).Concat(measures.Select(Function(m) m.UniqueName)).ToArray()
            Dim leaves As List(Of Dictionary(Of Integer, OlapMember)) = dims.Select(Function(d) d.All.Where(Function(m) m.Children.Count = 0).ToDictionary(Function(m) m.Lo)).ToList()
            Dim rows As New List(Of Object())
            For r As Integer = 0 To Cube.NFacts - 1
                If rows.Count >= st.MaxRows Then Exit For
                If Not Matches(c, Cube.Leaf, r) Then Continue For
                Dim rr As Integer = r
                rows.Add(dims.Select(Function(d, i) CObj(leaves(i)(Cube.Leaf(d.Index)(rr)).Name)).Concat(measures.Select(Function(m) CObj(Cube.Vals(m.Col)(rr)))).ToArray())
            Next
            Return New Recordset(cols, rows)
        End Function

        ''' <summary>UPDATE CUBE: the value is spread over the leaf cells under the tuple; returns the deltas to add.</summary>
        Public Function Update(ByVal st As MdxStatement) As List(Of Delta)
            If Not Cube.Write Then Throw OlapError("The cube [" & Cube.Name & "] is not write-enabled.")
            Dim all As New List(Of Delta)
            For Each u As MdxNode In st.Updates
                Dim s As MemberSet = ToSet(Evaluate(u.Args(0), Defaults()))
                If s.Count <> 1 Then Throw OlapError("UPDATE CUBE needs a single tuple.")
                Dim c As OlapMember() = WithTuple(Defaults(), s(0))
                If c.Any(Function(m) m.IsCalc OrElse m.VTItems IsNot Nothing) Then Throw OlapError("Cannot write to a calculated member.")
                Dim ms As OlapMember = c(0)
                If ms.Col < 0 OrElse ms.Agg <> "sum" Then Throw OlapError("The measure " & ms.UniqueName & " cannot be written to.")
                Dim v As Double = ToNumber(ValueOf(u.Args(1), c))
                Dim sizes As Integer() = c.Select(Function(m) If(m.Dimension.IsMeasures, 1, m.Hi - m.Lo + 1)).ToArray()
                Dim n As Long = sizes.Aggregate(1L, Function(a, b) a * b)
                If n > 2000000 Then Throw OlapError("The tuple covers too many leaf cells to allocate.")
                Dim cur As Double() = New Double(CInt(n) - 1) {}
                Dim total As Double = 0
                Dim index As Func(Of Func(Of Integer, Integer), Integer) =
                    Function(leafOf)
                        Dim x As Integer = 0
                        For d As Integer = c.Length - 1 To 1 Step -1
                            x = x * sizes(d) + leafOf(d) - c(d).Lo
                        Next
                        Return x
                    End Function
                For r As Integer = 0 To Cube.NFacts - 1
                    If Not Matches(c, Cube.Leaf, r) Then Continue For
                    Dim rr As Integer = r
                    cur(index(Function(d) Cube.Leaf(d)(rr))) += Cube.Vals(ms.Col)(r)
                    total += Cube.Vals(ms.Col)(r)
                Next
                For Each dl As Delta In Deltas().Concat(all)
                    If dl.Col = ms.Col AndAlso Matches(c, dl.Leaf) Then
                        cur(index(Function(d) dl.Leaf(d))) += dl.Value
                        total += dl.Value
                    End If
                Next
                If u.Text <> "USE_EQUAL_ALLOCATION" AndAlso u.Text <> "USE_EQUAL_INCREMENT" Then Throw OlapError(u.Text & " is not supported.")
                For x As Integer = 0 To CInt(n) - 1
                    Dim dv As Double = If(u.Text = "USE_EQUAL_INCREMENT", (v - total) / n, v / n - cur(x))
                    If dv = 0 Then Continue For
                    Dim leaf As Integer() = New Integer(c.Length - 1) {}, rest As Integer = x
                    For d As Integer = 1 To c.Length - 1
                        leaf(d) = c(d).Lo + rest Mod sizes(d)
                        rest \= sizes(d)
                    Next
                    all.Add(New Delta With {.Cube = Cube, .Leaf = leaf, .Col = ms.Col, .Value = dv})
                Next
            Next
            Return all
        End Function
#End Region

#Region "Cells"
        Private Function Deltas() As List(Of Delta)
            SyncLock Cube.Deltas
                Return Cube.Deltas.Concat(_extra).ToList()
            End SyncLock
        End Function

        Private Shared Function Matches(ByVal c As OlapMember(), ByVal leaf As Integer()(), ByVal r As Integer) As Boolean
            For d As Integer = 1 To c.Length - 1
                Dim l As Integer = leaf(d)(r)
                If l < c(d).Lo OrElse l > c(d).Hi Then Return False
            Next
            Return True
        End Function

        Private Shared Function Matches(ByVal c As OlapMember(), ByVal leaf As Integer()) As Boolean
            For d As Integer = 1 To c.Length - 1
                If leaf(d) < c(d).Lo OrElse leaf(d) > c(d).Hi Then Return False
            Next
            Return True
        End Function

        Private Shared Function CtxKey(ByVal c As OlapMember()) As String
            Return String.Join(",", c.Select(Function(m) m.Id))
        End Function

        Private Function SafeCell(ByVal c As OlapMember()) As Object
            Try
                Return Cell(c)
            Catch ex As CellError
                Return CellError.Value
            End Try
        End Function

        ''' <summary>
        ''' The value at a full coordinate. A calculated member in it is evaluated first, the one with the highest
        ''' solve order (on a tie the one of the first dimension, Measures first); a VisualTotals member adds up its
        ''' visible descendants. Otherwise the measure's aggregator folds the fact rows under every coordinate.
        ''' </summary>
        Private Function Cell(ByVal c As OlapMember()) As Object
            If c Is Nothing Then Return Nothing
            Dim best As OlapMember = Nothing
            For Each m As OlapMember In c
                If (m.IsCalc OrElse m.VTItems IsNot Nothing) AndAlso (best Is Nothing OrElse m.Solve > best.Solve) Then best = m
            Next
            If best Is Nothing Then Return Stored(c)
            Dim k As String = best.Id & ":" & CtxKey(c)
            If Not _active.Add(k) Then Throw New CellError()
            Try
                If best.VTItems IsNot Nothing Then Return Fold(New MemberSet(best.VTItems.Select(Function(m) New OlapMember() {m})), c, Nothing, Nothing)
                Return ToValue(Evaluate(best.Expr, c), c)
            Finally
                _active.Remove(k)
            End Try
        End Function

        Private Function Stored(ByVal c As OlapMember()) As Object
            Dim k As String = CtxKey(c), v As Object = Nothing
            If _stored.TryGetValue(k, v) Then Return v
            Dim ms As OlapMember = c(0), n As Integer = 0, acc As Double = 0, sum As Decimal = 0     ' sums in Decimal: 0.1 + 0.2 gives 0.3
            For r As Integer = 0 To Cube.NFacts - 1
                If Not Matches(c, Cube.Leaf, r) Then Continue For
                Dim x As Double = If(ms.Col >= 0, Cube.Vals(ms.Col)(r), 1)
                n += 1
                Select Case ms.Agg
                    Case "min" : acc = If(n = 1, x, Math.Min(acc, x))
                    Case "max" : acc = If(n = 1, x, Math.Max(acc, x))
                    Case Else : sum += CDec(x)
                End Select
            Next
            If ms.Agg = "sum" Then
                For Each dl As Delta In Deltas()
                    If dl.Col = ms.Col AndAlso Matches(c, dl.Leaf) Then
                        sum += CDec(dl.Value)
                        n += 1
                    End If
                Next
            End If
            v = If(n = 0, Nothing, CObj(If(ms.Agg = "min" OrElse ms.Agg = "max", acc, CDbl(sum))))
            _stored(k) = v
            Return v
        End Function

        ''' <summary>FORMAT_STRING of a cell: that of the outermost calculated member that has one, else the measure's.</summary>
        Private Function FormatOf(ByVal c As OlapMember()) As String
            For Each m As OlapMember In c.Where(Function(x) x.IsCalc AndAlso x.Fmt <> "").OrderByDescending(Function(x) x.Solve)
                Return m.Fmt
            Next
            Return If(c(0).Fmt, "")
        End Function

        Friend Shared Function FormatValue(ByVal v As Object, ByVal fmt As String) As String
            If v Is Nothing Then Return ""
            If Not TypeOf v Is Double Then Return Convert.ToString(v, Inv)
            Dim d As Double = CDbl(v)
            If Double.IsNaN(d) Then Return "-1.#IND"
            If Double.IsInfinity(d) Then Return If(d > 0, "1.#INF", "-1.#INF")
            Select Case If(fmt, "").ToLowerInvariant()
                Case "" , "general number" : Return d.ToString(Inv)
                Case "standard" : Return d.ToString("#,##0.00", Inv)
                Case "currency" : Return d.ToString("$#,##0.00;($#,##0.00)", Inv)
                Case "fixed" : Return d.ToString("0.00", Inv)
                Case "percent" : Return d.ToString("0.00%", Inv)
                Case "short date" : Return DateTime.FromOADate(d).ToString("d", Inv)
                Case "short time" : Return DateTime.FromOADate(d).ToString("t", Inv)
                Case Else : Return d.ToString(fmt, Inv)
            End Select
        End Function
#End Region

#Region "Conversions"
        Private Shared Function WithTuple(ByVal c As OlapMember(), ByVal t As OlapMember()) As OlapMember()
            If c Is Nothing Then Return Nothing
            Dim r As OlapMember() = CType(c.Clone(), OlapMember())
            For Each m As OlapMember In t
                If m Is Nothing Then Return Nothing
                r(m.Dimension.Index) = m
            Next
            Return r
        End Function

        Private Function ToSet(ByVal x As Object) As MemberSet
            Dim r As New MemberSet
            AddTo(r, x)
            Return r
        End Function

        Private Sub AddTo(ByVal r As MemberSet, ByVal x As Object)
            If x Is Nothing Then Return
            If TypeOf x Is MemberSet Then
                r.AddRange(CType(x, MemberSet))
            ElseIf TypeOf x Is OlapMember Then
                r.Add({CType(x, OlapMember)})
            ElseIf TypeOf x Is OlapMember() Then
                If Not CType(x, OlapMember()).Contains(Nothing) Then r.Add(CType(x, OlapMember()))
            ElseIf TypeOf x Is OlapLevel Then
                r.AddRange(CType(x, OlapLevel).Members().Select(Function(m) New OlapMember() {m}))
            ElseIf TypeOf x Is OlapDim Then
                r.Add({CType(x, OlapDim).DefaultMember})
            Else
                Throw OlapError("A set was expected, but the expression gives the value '" & Convert.ToString(x, Inv) & "'.")
            End If
        End Sub

        Private Function ToMbr(ByVal x As Object) As OlapMember
            If x Is Nothing OrElse TypeOf x Is OlapMember Then Return CType(x, OlapMember)
            If TypeOf x Is OlapDim Then Return CType(x, OlapDim).DefaultMember
            If TypeOf x Is OlapMember() AndAlso CType(x, OlapMember()).Length = 1 Then Return CType(x, OlapMember())(0)
            If TypeOf x Is MemberSet AndAlso CType(x, MemberSet).Count = 1 AndAlso CType(x, MemberSet)(0).Length = 1 Then Return CType(x, MemberSet)(0)(0)
            Throw OlapError("A member was expected.")
        End Function

        Private Shared Function DimOf(ByVal x As Object) As OlapDim
            If TypeOf x Is OlapDim Then Return CType(x, OlapDim)
            If TypeOf x Is OlapMember Then Return CType(x, OlapMember).Dimension
            If TypeOf x Is OlapLevel Then Return CType(x, OlapLevel).Dimension
            Throw OlapError("A dimension was expected.")
        End Function

        Private Function ToValue(ByVal x As Object, ByVal c As OlapMember()) As Object
            If x Is Nothing OrElse TypeOf x Is Double OrElse TypeOf x Is String OrElse TypeOf x Is Boolean Then Return x
            If TypeOf x Is OlapMember Then Return Cell(WithTuple(c, {CType(x, OlapMember)}))
            If TypeOf x Is OlapMember() Then Return Cell(WithTuple(c, CType(x, OlapMember())))
            If TypeOf x Is OlapDim Then Return Cell(c)
            If TypeOf x Is MemberSet AndAlso CType(x, MemberSet).Count = 1 Then Return Cell(WithTuple(c, CType(x, MemberSet)(0)))
            Throw OlapError("A value was expected, but the expression gives a set or a level.")
        End Function

        Private Function ValueOf(ByVal n As MdxNode, ByVal c As OlapMember()) As Object
            Return ToValue(Evaluate(n, c), c)
        End Function

        Private Shared Function ToNumber(ByVal v As Object) As Double
            If v Is Nothing Then Return 0
            If TypeOf v Is Double Then Return CDbl(v)
            If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
            Dim d As Double
            If Double.TryParse(CStr(v), NumberStyles.Float, Inv, d) Then Return d
            Throw OlapError("The string '" & CStr(v) & "' is not a number.")
        End Function

        Private Shared Function ToText(ByVal v As Object) As String
            Return If(v Is Nothing, "", Convert.ToString(v, Inv))
        End Function

        Private Shared Function ToBoolean(ByVal v As Object) As Boolean
            If TypeOf v Is Boolean Then Return CBool(v)
            Return ToNumber(v) <> 0
        End Function

        ''' <summary>Numbers (empty = 0) by value; strings without regard to case.</summary>
        Private Shared Function Compare(ByVal a As Object, ByVal b As Object) As Integer
            Dim x As Double, y As Double
            If (TypeOf a Is String OrElse TypeOf b Is String) AndAlso Not (Double.TryParse(ToText(a), NumberStyles.Float, Inv, x) AndAlso Double.TryParse(ToText(b), NumberStyles.Float, Inv, y) AndAlso Not (TypeOf a Is String AndAlso TypeOf b Is String)) Then
                Return Math.Sign(String.Compare(ToText(a), ToText(b), StringComparison.OrdinalIgnoreCase))
            End If
            Return ToNumber(a).CompareTo(ToNumber(b))
        End Function

        Private Shared Function TupleKey(ByVal t As OlapMember()) As String
            Return String.Join(",", t.Select(Function(m) m.Base().Id))
        End Function

        Private Shared Function Text(ByVal path As MdxNode) As String
            Return String.Join(".", path.Args.Select(Function(s) If(s.Flag, If(CStr(s.Value) = "&", "&", "") & Bracket(s.Text), s.Text)))
        End Function
#End Region

#Region "Expressions"
        Private Function Evaluate(ByVal n As MdxNode, ByVal c As OlapMember()) As Object
            Select Case n.Kind
                Case "NUM" : Return n.Value
                Case "STR" : Return n.Text
                Case "NULL", "EMPTY" : Return Nothing
                Case "PATH" : Return Path(n, c)
                Case "SET"
                    Dim r As New MemberSet
                    For Each a As MdxNode In n.Args
                        AddTo(r, Evaluate(a, c))
                    Next
                    Return r
                Case "TUPLE"
                    Dim t As New List(Of OlapMember)
                    For Each a As MdxNode In n.Args
                        Dim x As Object = Evaluate(a, c)
                        If TypeOf x Is OlapMember() Then t.AddRange(CType(x, OlapMember())) Else t.Add(ToMbr(x))
                    Next
                    Return t.ToArray()
                Case "RANGE"
                    Dim a As OlapMember = ToMbr(Evaluate(n.Args(0), c)), b As OlapMember = ToMbr(Evaluate(n.Args(1), c))
                    If a Is Nothing OrElse b Is Nothing Then Return New MemberSet
                    Dim lm As List(Of OlapMember) = a.LevelInfo.Members()
                    Dim i As Integer = lm.IndexOf(a), j As Integer = lm.IndexOf(b)
                    If i < 0 OrElse j < 0 OrElse a.Level <> b.Level Then Throw OlapError("A range needs two stored members of one level.")
                    Return New MemberSet(lm.Skip(Math.Min(i, j)).Take(Math.Abs(j - i) + 1).Select(Function(m) New OlapMember() {m}))
                Case "UN"
                    If n.Text = "NOT" Then Return Not ToBoolean(ValueOf(n.Args(0), c))
                    Dim v As Object = ValueOf(n.Args(0), c)
                    Return If(v Is Nothing, Nothing, CObj(-ToNumber(v)))
                Case "BIN" : Return Binary(n, c)
                Case "CALL" : Return [Call](n, c)
                Case "DOT" : Return Method(n, c)
            End Select
            Throw OlapError("Unsupported expression.")
        End Function

        Private Function Binary(ByVal n As MdxNode, ByVal c As OlapMember()) As Object
            If n.Text = "IS" Then
                Dim a As Object = Evaluate(n.Args(0), c), b As Object = Evaluate(n.Args(1), c)
                If TypeOf a Is OlapMember AndAlso TypeOf b Is OlapMember Then Return CType(a, OlapMember).Base() Is CType(b, OlapMember).Base()
                Return a Is b
            End If
            Dim l As Object = ValueOf(n.Args(0), c)
            Select Case n.Text
                Case "AND" : Return ToBoolean(l) AndAlso ToBoolean(ValueOf(n.Args(1), c))
                Case "OR" : Return ToBoolean(l) OrElse ToBoolean(ValueOf(n.Args(1), c))
            End Select
            Dim r As Object = ValueOf(n.Args(1), c)
            Select Case n.Text
                Case "XOR" : Return ToBoolean(l) Xor ToBoolean(r)
                Case "=" : Return Compare(l, r) = 0
                Case "<>" : Return Compare(l, r) <> 0
                Case "<" : Return Compare(l, r) < 0
                Case ">" : Return Compare(l, r) > 0
                Case "<=" : Return Compare(l, r) <= 0
                Case ">=" : Return Compare(l, r) >= 0
                Case "&" : Return ToText(l) & ToText(r)
            End Select
            If l Is Nothing AndAlso r Is Nothing Then Return Nothing
            If n.Text = "+" AndAlso (TypeOf l Is String OrElse TypeOf r Is String) Then Return ToText(l) & ToText(r)
            Dim x As Double = ToNumber(l), y As Double = ToNumber(r)
            Select Case n.Text
                Case "+" : Return x + y
                Case "-" : Return x - y
                Case "*" : Return x * y
                Case "/" : Return x / y
                Case Else : Return Math.Pow(x, y)
            End Select
        End Function

        ''' <summary>
        ''' Names: a calculated member, a named set, a dimension, a level ([Dim].[Level]) or a member path. A member
        ''' path may leave out the All member or start anywhere in the hierarchy ([Product].[Drink]); &amp;[key] names a key.
        ''' </summary>
        Private Function Path(ByVal n As MdxNode, ByVal c As OlapMember()) As Object
            Dim segs As List(Of MdxNode) = n.Args
            Dim m As OlapMember = Nothing
            If _calcKeys.TryGetValue(Key(segs.Select(Function(s) s.Text)), m) Then Return m
            If segs.Count = 1 AndAlso _setDefs.ContainsKey(segs(0).Text) Then Return NamedSet(segs(0).Text, c)
            Dim d As OlapDim = Cube.FindDim(segs(0).Text)
            If d Is Nothing Then Throw OlapError("Formula error - cannot find the name " & Text(n) & " in cube [" & Cube.Name & "].")
            If segs.Count = 1 Then Return d
            If segs.Count = 2 AndAlso CStr(segs(1).Value) <> "&" AndAlso d.Level(segs(1).Text) IsNot Nothing Then Return d.Level(segs(1).Text)
            Dim lv As OlapLevel = Nothing, first As Integer = 1     ' [Dim].[Level].[Member] names a member of that level
            If CStr(segs(1).Value) <> "&" AndAlso d.Level(segs(1).Text) IsNot Nothing Then lv = d.Level(segs(1).Text) : first = 2
            For i As Integer = first To segs.Count - 1
                Dim s As MdxNode = segs(i), p As OlapMember = m
                If CStr(s.Value) = "&" Then
                    m = Nothing
                    If d.ByKey.TryGetValue(s.Text, m) AndAlso ((i > first AndAlso m.Parent IsNot p) OrElse (lv IsNot Nothing AndAlso m.Level <> lv.Number)) Then m = Nothing
                ElseIf i = first Then
                    m = d.Named(s.Text).FirstOrDefault(Function(x) lv Is Nothing OrElse x.Level = lv.Number)
                    If m Is Nothing Then m = _calcs.Find(Function(x) x.Dimension Is d AndAlso x.Parent Is Nothing AndAlso Same(x.Name, s.Text))
                Else
                    m = If(p.Children.Find(Function(x) Same(x.Name, s.Text)), _calcs.Find(Function(x) x.Parent Is p AndAlso Same(x.Name, s.Text)))
                End If
                If m Is Nothing Then Throw OlapError("Formula error - cannot find the dimension member " & Text(n) & " in cube [" & Cube.Name & "].")
            Next
            Return m
        End Function

        Private Function NamedSet(ByVal name As String, ByVal c As OlapMember()) As MemberSet
            Dim s As MemberSet = Nothing
            If _sets.TryGetValue(name, s) Then
                If s Is Nothing Then Throw OlapError("The named set [" & name & "] refers to itself.")
                Return s
            End If
            _sets(name) = Nothing
            s = ToSet(Evaluate(_setDefs(name), c))
            _sets(name) = s
            Return s
        End Function

        Private Shared Function Flag(ByVal n As MdxNode) As String
            If n.Kind = "PATH" AndAlso n.Args.Count = 1 AndAlso Not n.Args(0).Flag Then Return n.Args(0).Text.ToUpperInvariant()
            If n.Kind = "STR" Then Return n.Text.ToUpperInvariant()
            Return ""
        End Function

        Private Function ArgumentAt(ByVal n As MdxNode, ByVal i As Integer) As MdxNode
            If i >= n.Args.Count OrElse n.Args(i).Kind = "EMPTY" Then Return Nothing
            Return n.Args(i)
        End Function

        Private Sub Need(ByVal n As MdxNode, ByVal min As Integer, ByVal max As Integer)
            If n.Args.Count < min OrElse n.Args.Count > max Then Throw OlapError("The function " & n.Text & " takes " & If(min = max, CStr(min), min & " to " & max) & " arguments.")
        End Sub

        Private Function [Call](ByVal n As MdxNode, ByVal c As OlapMember()) As Object
            Dim a As List(Of MdxNode) = n.Args
            Select Case n.Text
                Case "CROSSJOIN"
                    Need(n, 2, 10)
                    Dim r As MemberSet = ToSet(Evaluate(a(0), c))
                    For i As Integer = 1 To a.Count - 1
                        Dim b As MemberSet = ToSet(Evaluate(a(i), c)), left As MemberSet = r
                        If left.Count > 0 AndAlso b.Count > 0 AndAlso left(0).Any(Function(x) b(0).Any(Function(y) y.Dimension Is x.Dimension)) Then Throw OlapError("The CrossJoin function cannot join a dimension with itself.")
                        r = New MemberSet(left.SelectMany(Function(x) b.Select(Function(y) x.Concat(y).ToArray())))
                    Next
                    Return r
                Case "HIERARCHIZE"
                    Need(n, 1, 2)
                    Dim post As Boolean = a.Count > 1 AndAlso Flag(a(1)) = "POST"
                    Return New MemberSet(ToSet(Evaluate(a(0), c)).OrderBy(Function(t) t, Comparer(Of OlapMember()).Create(Function(x, y) TupleOrder(x, y, post))))
                Case "ADDCALCULATEDMEMBERS"
                    Need(n, 1, 1)
                    Dim s As MemberSet = ToSet(Evaluate(a(0), c))
                    Dim r As New MemberSet(s)
                    Dim levels As New HashSet(Of OlapLevel)(s.SelectMany(Function(t) t).Where(Function(m) Not m.IsCalc).Select(Function(m) m.LevelInfo))
                    For Each m As OlapMember In _calcs
                        If levels.Contains(m.LevelInfo) AndAlso Not s.Any(Function(t) t.Contains(m)) Then r.Add({m})
                    Next
                    Return r
                Case "EXCEPT", "INTERSECT", "UNION"
                    Need(n, 2, 3)
                    Dim x As MemberSet = ToSet(Evaluate(a(0), c)), y As MemberSet = ToSet(Evaluate(a(1), c))
                    If x.Count > 0 AndAlso y.Count > 0 AndAlso x(0).Length <> y(0).Length Then Throw OlapError("The sets of " & n.Text & " must have the same dimensionality.")
                    Dim keepAll As Boolean = a.Count > 2 AndAlso Flag(a(2)) = "ALL"
                    If n.Text = "UNION" Then x = New MemberSet(x.Concat(y))
                    Dim ys As New HashSet(Of String)(y.Select(Function(t) TupleKey(t)))
                    Dim seen As New HashSet(Of String)
                    Return New MemberSet(x.Where(Function(t) (n.Text = "UNION" OrElse ys.Contains(TupleKey(t)) = (n.Text = "INTERSECT")) AndAlso (seen.Add(TupleKey(t)) OrElse keepAll)))
                Case "FILTER"
                    Need(n, 2, 2)
                    Return New MemberSet(ToSet(Evaluate(a(0), c)).Where(Function(t) ToBoolean(ValueOf(a(1), WithTuple(c, t)))))
                Case "ORDER"
                    Need(n, 2, 3)
                    Dim s As MemberSet = ToSet(Evaluate(a(0), c))
                    Dim f As String = If(a.Count > 2, Flag(a(2)), "ASC")
                    If f = "BASC" OrElse f = "BDESC" Then Return Sorted(s, a(1), c, f = "BDESC")
                    If f <> "ASC" AndAlso f <> "DESC" Then Throw OlapError("ORDER takes ASC, DESC, BASC or BDESC.")
                    Dim cache As New Dictionary(Of String, Object)
                    Return New MemberSet(s.OrderBy(Function(t) t, Comparer(Of OlapMember()).Create(Function(x, y) HierOrder(x, y, a(1), c, f = "DESC", cache))))
                Case "TOPCOUNT", "BOTTOMCOUNT", "TOPPERCENT", "BOTTOMPERCENT", "TOPSUM", "BOTTOMSUM"
                    Need(n, 2, 3)
                    Dim s As MemberSet = ToSet(Evaluate(a(0), c))
                    Dim lim As Double = ToNumber(ValueOf(a(1), c))
                    Dim top As Boolean = n.Text.StartsWith("TOP")
                    If n.Text.EndsWith("COUNT") Then Return New MemberSet(If(a.Count > 2, Sorted(s, a(2), c, top), s).Take(CInt(Math.Max(0, lim))))
                    If a.Count < 3 Then Throw OlapError("The function " & n.Text & " needs a numeric expression.")
                    Dim vals As List(Of Double) = s.Select(Function(t) ToNumber(ValueOf(a(2), WithTuple(c, t)))).ToList()
                    Dim order As List(Of Integer) = Enumerable.Range(0, s.Count).OrderBy(Function(i) If(top, -vals(i), vals(i))).ToList()
                    Dim target As Double = If(n.Text.EndsWith("PERCENT"), vals.Sum() * lim / 100, lim)
                    Dim r As New MemberSet, cum As Double = 0
                    For Each i As Integer In order
                        If r.Count > 0 AndAlso cum >= target Then Exit For
                        r.Add(s(i))
                        cum += vals(i)
                    Next
                    Return r
                Case "VISUALTOTALS"
                    Need(n, 1, 2)
                    Return VisualTotals(ToSet(Evaluate(a(0), c)), If(a.Count > 1, ToText(ValueOf(a(1), c)), "*"))
                Case "DESCENDANTS"
                    Need(n, 1, 3)
                    Return Descendants(n, c)
                Case "HEAD", "TAIL"
                    Need(n, 1, 2)
                    Dim s As MemberSet = ToSet(Evaluate(a(0), c))
                    Dim k As Integer = If(a.Count > 1, CInt(ToNumber(ValueOf(a(1), c))), 1)
                    Return New MemberSet(If(n.Text = "HEAD", s.Take(k), s.Skip(Math.Max(0, s.Count - k))))
                Case "SUBSET"
                    Need(n, 2, 3)
                    Dim s As MemberSet = ToSet(Evaluate(a(0), c))
                    Dim st As Integer = CInt(ToNumber(ValueOf(a(1), c)))
                    Return New MemberSet(s.Skip(st).Take(If(a.Count > 2, CInt(ToNumber(ValueOf(a(2), c))), s.Count)))
                Case "DISTINCT"
                    Need(n, 1, 1)
                    Dim seen As New HashSet(Of String)
                    Return New MemberSet(ToSet(Evaluate(a(0), c)).Where(Function(t) seen.Add(TupleKey(t))))
                Case "GENERATE"
                    Need(n, 2, 3)
                    Dim r As New MemberSet, seen As New HashSet(Of String)
                    For Each t As OlapMember() In ToSet(Evaluate(a(0), c))
                        For Each u As OlapMember() In ToSet(Evaluate(a(1), WithTuple(c, t)))
                            If seen.Add(TupleKey(u)) OrElse (a.Count > 2 AndAlso Flag(a(2)) = "ALL") Then r.Add(u)
                        Next
                    Next
                    Return r
                Case "STRTOSET"
                    Need(n, 1, 1)
                    Return ToSet(Evaluate(MdxParser.ParseExpression(ToText(ValueOf(a(0), c))), c))
                Case "STRTOMEMBER"
                    Need(n, 1, 1)
                    Return ToMbr(Evaluate(MdxParser.ParseExpression(ToText(ValueOf(a(0), c))), c))
                Case "ANCESTOR"
                    Need(n, 2, 2)
                    Dim m As OlapMember = ToMbr(Evaluate(a(0), c)), x As Object = Evaluate(a(1), c)
                    If m Is Nothing Then Return Nothing
                    m = m.Base()
                    If TypeOf x Is OlapLevel Then
                        Dim lv As OlapLevel = CType(x, OlapLevel)
                        If lv.Dimension IsNot m.Dimension Then Throw OlapError("ANCESTOR needs a level of the member's dimension.")
                        While m IsNot Nothing AndAlso m.Level > lv.Number : m = m.Parent : End While
                        Return If(m IsNot Nothing AndAlso m.Level = lv.Number, m, Nothing)
                    End If
                    For i As Integer = 1 To CInt(ToNumber(ToValue(x, c)))
                        If m Is Nothing Then Exit For
                        m = m.Parent
                    Next
                    Return m
                Case "AGGREGATE", "SUM", "AVG", "MIN", "MAX"
                    Need(n, 1, 2)
                    Return Fold(ToSet(Evaluate(a(0), c)), c, ArgumentAt(n, 1), If(n.Text = "AGGREGATE", Nothing, n.Text))
                Case "COUNT"
                    Need(n, 1, 2)
                    Dim s As MemberSet = ToSet(Evaluate(a(0), c))
                    If a.Count > 1 AndAlso Flag(a(1)) = "EXCLUDEEMPTY" Then Return CDbl(s.Where(Function(t) SafeCell(WithTuple(c, t)) IsNot Nothing).Count())
                    Return CDbl(s.Count)
                Case "IIF"
                    Need(n, 3, 3)
                    Return Evaluate(If(ToBoolean(ValueOf(a(0), c)), a(1), a(2)), c)
                Case "ISEMPTY"
                    Need(n, 1, 1)
                    Return ValueOf(a(0), c) Is Nothing
                Case "COALESCEEMPTY"
                    For Each x As MdxNode In a
                        Dim v As Object = ValueOf(x, c)
                        If v IsNot Nothing Then Return v
                    Next
                    Return Nothing
                Case "LEFT", "RIGHT"
                    Need(n, 2, 2)
                    Dim s As String = ToText(ValueOf(a(0), c))
                    Dim k As Integer = Math.Max(0, Math.Min(s.Length, CInt(ToNumber(ValueOf(a(1), c)))))
                    Return If(n.Text = "LEFT", s.Substring(0, k), s.Substring(s.Length - k))
                Case "LEN"
                    Need(n, 1, 1)
                    Return CDbl(ToText(ValueOf(a(0), c)).Length)
                Case "INSTR"
                    Need(n, 2, 3)
                    Dim st As Integer = If(a.Count = 3, CInt(ToNumber(ValueOf(a(0), c))), 1)
                    Dim s As String = ToText(ValueOf(a(a.Count - 2), c)), t As String = ToText(ValueOf(a(a.Count - 1), c))
                    If st < 1 OrElse st > s.Length + 1 Then Return 0.0
                    Return CDbl(s.IndexOf(t, st - 1, StringComparison.OrdinalIgnoreCase) + 1)
                Case "MID"
                    Need(n, 2, 3)
                    Dim s As String = ToText(ValueOf(a(0), c))
                    Dim st As Integer = Math.Min(s.Length, Math.Max(0, CInt(ToNumber(ValueOf(a(1), c))) - 1))
                    Return s.Substring(st, If(a.Count > 2, Math.Min(s.Length - st, CInt(ToNumber(ValueOf(a(2), c)))), s.Length - st))
                Case "UCASE" : Return ToText(ValueOf(a(0), c)).ToUpperInvariant()
                Case "LCASE" : Return ToText(ValueOf(a(0), c)).ToLowerInvariant()
            End Select
            Throw OlapError("The function " & n.Text & " is not supported.")
        End Function

        Private Function Method(ByVal n As MdxNode, ByVal c As OlapMember()) As Object
            Dim t As Object = Evaluate(n.Args(0), c)
            Dim m As OlapMember = If(TypeOf t Is OlapMember OrElse TypeOf t Is OlapMember(), ToMbr(t), Nothing)
            If m IsNot Nothing Then m = m.Base()
            Dim arg As Func(Of Integer, Object) = Function(i) If(n.Args.Count > i, ValueOf(n.Args(i), c), Nothing)
            Select Case n.Text
                Case "CHILDREN"
                    Return New MemberSet(If(m Is Nothing, New List(Of OlapMember), m.Children).Select(Function(x) New OlapMember() {x}))
                Case "MEMBERS", "ALLMEMBERS"
                    Dim calcs As Boolean = n.Text = "ALLMEMBERS"
                    If TypeOf t Is OlapLevel Then
                        Dim lv As OlapLevel = CType(t, OlapLevel)
                        Return New MemberSet(lv.Members().Concat(If(calcs, _calcs.Where(Function(x) x.LevelInfo Is lv), {})).Select(Function(x) New OlapMember() {x}))
                    End If
                    Dim d As OlapDim = DimOf(t)
                    Dim all As New MemberSet(d.All.Concat(If(calcs, _calcs.Where(Function(x) x.Dimension Is d), {})).Select(Function(x) New OlapMember() {x}))
                    Return New MemberSet(all.OrderBy(Function(x) x, Comparer(Of OlapMember()).Create(Function(x, y) TupleOrder(x, y, False))))
                Case "CURRENTMEMBER" : Return c(DimOf(t).Index)
                Case "DEFAULTMEMBER" : Return DimOf(t).DefaultMember
                Case "DIMENSION", "HIERARCHY" : Return DimOf(t)
                Case "LEVELS"
                    Dim d As OlapDim = DimOf(t), x As Object = arg(1)
                    Dim lv As OlapLevel = If(TypeOf x Is String, d.Level(CStr(x)), d.Levels.ElementAtOrDefault(CInt(ToNumber(x))))
                    If lv Is Nothing Then Throw OlapError("The dimension " & d.UniqueName & " has no level " & ToText(x) & ".")
                    Return lv
                Case "NAME", "UNIQUENAME", "CAPTION"
                    If TypeOf t Is OlapLevel Then Return If(n.Text = "UNIQUENAME", CType(t, OlapLevel).UniqueName, CType(t, OlapLevel).Name)
                    If TypeOf t Is OlapDim Then Return If(n.Text = "UNIQUENAME", CType(t, OlapDim).UniqueName, CType(t, OlapDim).Name)
                    If m Is Nothing Then Return Nothing
                    Return If(n.Text = "NAME", m.Name, If(n.Text = "UNIQUENAME", m.UniqueName, m.Caption))
                Case "ORDINAL" : Return CDbl(CType(t, OlapLevel).Number)
                Case "COUNT"
                    If TypeOf t Is OlapLevel Then Return CDbl(CType(t, OlapLevel).Members().Count)
                    Return CDbl(ToSet(t).Count)
                Case "ITEM"
                    If TypeOf t Is OlapMember() Then Return CType(t, OlapMember())(CInt(ToNumber(arg(1))))
                    Dim s As MemberSet = ToSet(t), i As Integer = CInt(ToNumber(arg(1)))
                    If i < 0 OrElse i >= s.Count Then Return Nothing
                    Return If(s(i).Length = 1, CObj(s(i)(0)), s(i))
                Case "VALUE" : Return ToValue(t, c)
            End Select
            If m Is Nothing Then
                If TypeOf t Is OlapMember OrElse t Is Nothing Then Return Nothing
                Throw OlapError("The function " & n.Text & " needs a member.")
            End If
            Dim sibs As List(Of OlapMember) = If(m.Parent Is Nothing, m.Dimension.Roots, m.Parent.Children)
            Dim lm As List(Of OlapMember) = m.LevelInfo.Members()
            Dim shift As Func(Of Integer, OlapMember) = Function(k) If(lm.IndexOf(m) + k >= 0 AndAlso lm.IndexOf(m) >= 0, lm.ElementAtOrDefault(lm.IndexOf(m) + k), Nothing)
            Select Case n.Text
                Case "PARENT" : Return m.Parent
                Case "LEVEL" : Return m.LevelInfo
                Case "PROPERTIES"
                    Dim p As String = ToText(arg(1)), v As Object = Nothing
                    If m.Props.TryGetValue(p, v) Then Return v
                    Select Case p.ToUpperInvariant()
                        Case "KEY" : Return m.Key
                        Case "NAME" : Return m.Name
                        Case "CAPTION" : Return m.Caption
                        Case "UNIQUE_NAME" : Return m.UniqueName
                    End Select
                    If m.Dimension.Levels.Any(Function(l) l.Props.Any(Function(x) Same(x(0), p))) Then Return Nothing
                    Throw OlapError("The property '" & p & "' does not exist in dimension " & m.Dimension.UniqueName & ".")
                Case "FIRSTCHILD" : Return m.Children.FirstOrDefault()
                Case "LASTCHILD" : Return m.Children.LastOrDefault()
                Case "SIBLINGS" : Return New MemberSet(sibs.Select(Function(x) New OlapMember() {x}))
                Case "FIRSTSIBLING" : Return sibs.First()
                Case "LASTSIBLING" : Return sibs.Last()
                Case "PREVMEMBER" : Return shift(-1)
                Case "NEXTMEMBER" : Return shift(1)
                Case "LAG" : Return shift(-CInt(ToNumber(arg(1))))
                Case "LEAD" : Return shift(CInt(ToNumber(arg(1))))
            End Select
            Throw OlapError("The function " & n.Text & " is not supported.")
        End Function
#End Region

#Region "Set functions"
        ''' <summary>Hierarchy order: a member before its descendants (after them with POST), siblings in cube order.</summary>
        Private Shared Function TupleOrder(ByVal x As OlapMember(), ByVal y As OlapMember(), ByVal post As Boolean) As Integer
            For k As Integer = 0 To Math.Min(x.Length, y.Length) - 1
                Dim p As Integer() = x(k).Path, q As Integer() = y(k).Path
                For i As Integer = 0 To Math.Min(p.Length, q.Length) - 1
                    If p(i) <> q(i) Then Return p(i).CompareTo(q(i))
                Next
                If p.Length <> q.Length Then Return If(post, -1, 1) * p.Length.CompareTo(q.Length)
            Next
            Return 0
        End Function

        ''' <summary>ORDER ASC/DESC: members keep their hierarchy, siblings sorted by value (of the ancestors where paths part).</summary>
        Private Function HierOrder(ByVal x As OlapMember(), ByVal y As OlapMember(), ByVal e As MdxNode, ByVal c As OlapMember(), ByVal desc As Boolean, ByVal cache As Dictionary(Of String, Object)) As Integer
            For k As Integer = 0 To x.Length - 1
                If x(k).Base() Is y(k).Base() Then Continue For
                Dim p As List(Of OlapMember) = x(k).Chain(), q As List(Of OlapMember) = y(k).Chain()
                Dim l As Integer = 0
                While l < p.Count AndAlso l < q.Count AndAlso p(l) Is q(l) : l += 1 : End While
                If l = p.Count Then Return -1
                If l = q.Count Then Return 1
                Dim pre As OlapMember() = x.Take(k).ToArray()
                Dim value As Func(Of OlapMember, Object) =
                    Function(m)
                        Dim t As OlapMember() = pre.Concat({m}).ToArray(), v As Object = Nothing
                        If Not cache.TryGetValue(TupleKey(t), v) Then
                            v = ValueOf(e, WithTuple(c, t))
                            cache(TupleKey(t)) = v
                        End If
                        Return v
                    End Function
                Dim r As Integer = Compare(value(p(l)), value(q(l))) * If(desc, -1, 1)
                Return If(r <> 0, r, TupleOrder({p(l)}, {q(l)}, False))
            Next
            Return 0
        End Function

        ''' <summary>A stable sort of the tuples by the value of e.</summary>
        Private Function Sorted(ByVal s As MemberSet, ByVal e As MdxNode, ByVal c As OlapMember(), ByVal desc As Boolean) As MemberSet
            Dim vals As List(Of Object) = s.Select(Function(t) ValueOf(e, WithTuple(c, t))).ToList()
            Return New MemberSet(Enumerable.Range(0, s.Count).OrderBy(Function(i) i, Comparer(Of Integer).Create(Function(i, j) Compare(vals(i), vals(j)) * If(desc, -1, 1))).Select(Function(i) s(i)))
        End Function

        ''' <summary>Aggregate folds with the current measure's aggregator (sum for calculated measures); the others by name.</summary>
        Private Function Fold(ByVal s As MemberSet, ByVal c As OlapMember(), ByVal e As MdxNode, ByVal fn As String) As Object
            If fn Is Nothing Then fn = If(c(0).Agg = "min" OrElse c(0).Agg = "max", c(0).Agg.ToUpperInvariant(), "SUM")
            Dim n As Integer = 0, acc As Double = 0
            For Each t As OlapMember() In s
                Dim v As Object = If(e Is Nothing, Cell(WithTuple(c, t)), ValueOf(e, WithTuple(c, t)))
                If v Is Nothing Then Continue For
                Dim x As Double = ToNumber(v)
                n += 1
                Select Case fn
                    Case "MIN" : acc = If(n = 1, x, Math.Min(acc, x))
                    Case "MAX" : acc = If(n = 1, x, Math.Max(acc, x))
                    Case Else : acc += x
                End Select
            Next
            If n = 0 Then Return Nothing
            Return If(fn = "AVG", acc / n, acc)
        End Function

        Private Function Descendants(ByVal n As MdxNode, ByVal c As OlapMember()) As MemberSet
            Dim r As New MemberSet
            Dim depthArg As MdxNode = ArgumentAt(n, 1)
            Dim f As String = If(ArgumentAt(n, 2) Is Nothing, If(depthArg Is Nothing, "SELF_BEFORE_AFTER", "SELF"), Flag(n.Args(2)))
            Dim x As Object = If(depthArg Is Nothing, Nothing, Evaluate(depthArg, c))
            For Each t As OlapMember() In ToSet(Evaluate(n.Args(0), c))
                Dim m As OlapMember = t(0).Base()
                Dim target As Integer = If(x Is Nothing, If(f = "LEAVES", Integer.MaxValue, m.Level), If(TypeOf x Is OlapLevel, CType(x, OlapLevel).Number, m.Level + CInt(ToNumber(ToValue(x, c)))))
                For Each d As OlapMember In m.Dimension.All.Where(Function(y) y Is m OrElse m.IsAncestorOf(y))
                    Dim ok As Boolean
                    Select Case f
                        Case "SELF" : ok = d.Level = target
                        Case "AFTER" : ok = d.Level > target
                        Case "BEFORE" : ok = d.Level < target
                        Case "SELF_AND_AFTER" : ok = d.Level >= target
                        Case "SELF_AND_BEFORE" : ok = d.Level <= target
                        Case "SELF_BEFORE_AFTER" : ok = True
                        Case "LEAVES" : ok = d.Level = target OrElse (d.Level < target AndAlso d.Children.Count = 0)
                        Case Else : Throw OlapError("DESCENDANTS does not know the flag " & f & ".")
                    End Select
                    If ok Then r.Add({d})
                Next
            Next
            Return r
        End Function

        ''' <summary>
        ''' Each member with descendants in the set (at the same tuple position) becomes a visual total: its value is
        ''' the aggregate of its nearest visible descendants, and its caption the pattern with * replaced by the caption.
        ''' </summary>
        Private Function VisualTotals(ByVal s As MemberSet, ByVal pattern As String) As MemberSet
            Dim r As New MemberSet(s.Select(Function(t) CType(t.Clone(), OlapMember())))
            If r.Count = 0 Then Return r
            For k As Integer = 0 To r(0).Length - 1
                Dim kk As Integer = k
                Dim vis As List(Of OlapMember) = r.Select(Function(t) t(kk).Base()).Distinct().ToList()
                Dim kids As New Dictionary(Of OlapMember, List(Of OlapMember))
                For Each d As OlapMember In vis
                    Dim p As OlapMember = d.Parent
                    While p IsNot Nothing AndAlso Not vis.Contains(p) : p = p.Parent : End While
                    If p Is Nothing Then Continue For
                    If Not kids.ContainsKey(p) Then kids(p) = New List(Of OlapMember)
                    kids(p).Add(d)
                Next
                Dim proxies As New Dictionary(Of OlapMember, OlapMember)
                For Each m As OlapMember In kids.Keys.OrderByDescending(Function(x) x.Level)
                    Dim v As OlapMember = m.Copy()
                    v.Id = OlapMember.NewId() : v.VTOf = m : v.Solve = -1
                    v.Caption = pattern.Replace("*", m.Caption)
                    v.VTItems = kids(m).Select(Function(d) If(proxies.ContainsKey(d), proxies(d), d)).ToList()
                    proxies(m) = v
                Next
                For Each t As OlapMember() In r
                    If proxies.ContainsKey(t(k).Base()) Then t(k) = proxies(t(k).Base())
                Next
            Next
            Return r
        End Function
#End Region
    End Class

End Namespace
