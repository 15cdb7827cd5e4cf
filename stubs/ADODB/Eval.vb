' Stand-in for the OLAP server and its client libraries (ADODB and ADOMD), written from how this program calls
' them. This file holds the MDX evaluator: sets, members and values over the cube's fact rows, calculated
' members by solve order, NON EMPTY, VisualTotals, formatting, DRILLTHROUGH and UPDATE CUBE.
Imports System.Globalization

Namespace ADODB

    ''' <summary>A set: a list of tuples, each one member per dimension it spans.</summary>
    Friend Class MSet
        Inherits List(Of Mbr())
        Public Sub New()
        End Sub
        Public Sub New(ByVal items As IEnumerable(Of Mbr()))
            MyBase.New(items)
        End Sub
    End Class

    ''' <summary>What a SELECT returns: the tuples of each axis, the slicer and every cell, ordinal = i0 + i1 * |axis 0| + ...</summary>
    Friend Class CellResult
        Public Axes As New List(Of MSet), Slicer As Mbr() = New Mbr() {}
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
        Private ReadOnly _calcs As New List(Of Mbr)
        Private ReadOnly _calcKeys As New Dictionary(Of String, Mbr)
        Private ReadOnly _setDefs As New Dictionary(Of String, MdxNode)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _sets As New Dictionary(Of String, MSet)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _stored As New Dictionary(Of String, Object)
        Private ReadOnly _active As New HashSet(Of String)

        Public Sub New(ByVal cube As OlapCube, ByVal staged As List(Of Delta))
            Me.Cube = cube
            _extra = If(staged, New List(Of Delta))
            For Each m As Mbr In cube.Calcs
                AddCalc(m, Nothing)
            Next
            For Each s As String() In cube.Sets
                _setDefs(s(0)) = MdxParser.ParseExpression(s(2))
            Next
        End Sub

        Private Shared Function Key(ByVal segs As IEnumerable(Of String)) As String
            Return String.Join(ChrW(1), segs.Select(Function(s) s.ToLowerInvariant()))
        End Function

        Private Sub AddCalc(ByVal m As Mbr, ByVal written As MdxNode)
            _calcs.RemoveAll(Function(x) x.UName = m.UName)
            _calcs.Add(m)
            _calcKeys(Key(NameParts(m.UName))) = m
            If written IsNot Nothing Then _calcKeys(Key(written.Args.Select(Function(s) s.Text))) = m
        End Sub

        Private Function Defaults() As Mbr()
            Return Cube.Dims.Select(Function(d) d.DefaultMember).ToArray()
        End Function

        ''' <summary>Resolves a name such as a member unique name; Nothing when it names nothing.</summary>
        Friend Function Resolve(ByVal text As String) As Object
            Try
                Return Ev(MdxParser.ParseExpression(text), Defaults())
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
                Dim parent As Mbr = Nothing
                If segs.Count > 2 Then
                    Dim pn As New MdxNode With {.Kind = "PATH", .Args = segs.Take(segs.Count - 1).ToList()}
                    parent = ToMbr(Ev(pn, Defaults()))
                End If
                AddCalc(Mbr.NewCalc(dm, parent, segs.Last().Text, d.Args(1), CInt(d.Value), d.Text, _calcs.Count), d.Args(0))
            Next
        End Sub

        Private Function Slicer(ByVal st As MdxStatement, ByRef tuple As Mbr()) As Mbr()
            Dim c As Mbr() = Defaults()
            tuple = New Mbr() {}
            If st.Where Is Nothing Then Return c
            Dim s As MSet = ToSet(Ev(st.Where, c))
            If s.Count <> 1 Then Throw OlapError("The WHERE clause must name exactly one tuple.")
            tuple = s(0)
            Return WithT(c, tuple)
        End Function

        Public Function Run(ByVal st As MdxStatement) As CellResult
            Define(st)
            Dim res As New CellResult
            Dim c As Mbr() = Slicer(st, res.Slicer)
            Dim axes As List(Of MdxNode) = st.Axes.OrderBy(Function(a) CInt(a.Value)).ToList()
            For i As Integer = 0 To axes.Count - 1
                If CInt(axes(i).Value) <> i Then Throw OlapError("Axis numbers must run from 0 without gaps.")
            Next
            Dim sets As List(Of MSet) = axes.Select(Function(a) ToSet(Ev(a.Args(0), c))).ToList()
            Dim used As New List(Of OlapDim)(res.Slicer.Select(Function(m) m.Dm))
            For Each m As Mbr In sets.Where(Function(s) s.Count > 0).SelectMany(Function(s) s(0))
                If used.Contains(m.Dm) Then Throw OlapError("The " & m.Dm.Name & " dimension is used by more than one axis or by an axis and the WHERE clause.")
                used.Add(m.Dm)
            Next
            Dim full As List(Of MSet) = sets.ToList()
            For k As Integer = 0 To axes.Count - 1
                If Not axes(k).Flag Then Continue For
                Dim kk As Integer = k
                sets(k) = New MSet(full(k).Where(Function(t) Combos(full, kk).Any(Function(o) Not IsNothing(SafeCell(WithT(WithT(c, t), o))))))
            Next
            res.Axes = sets
            Dim n As Integer = sets.Aggregate(1, Function(acc, s) acc * s.Count)
            res.Values = New Object(n - 1) {} : res.Formatted = New String(n - 1) {} : res.Formats = New String(n - 1) {}
            For o As Integer = 0 To n - 1
                Dim ctx As Mbr() = c, rest As Integer = o
                For Each s As MSet In sets
                    ctx = WithT(ctx, s(rest Mod s.Count))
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
        Private Shared Function Combos(ByVal sets As List(Of MSet), ByVal k As Integer) As IEnumerable(Of Mbr())
            Dim r As IEnumerable(Of Mbr()) = {New Mbr() {}}
            For i As Integer = 0 To sets.Count - 1
                If i = k Then Continue For
                Dim s As MSet = sets(i)
                r = r.SelectMany(Function(a) s.Select(Function(b) a.Concat(b).ToArray()))
            Next
            Return r
        End Function

        Public Function DrillThrough(ByVal st As MdxStatement) As Recordset
            If Not Cube.Drill Then Throw OlapError("Drillthrough is not enabled on cube [" & Cube.Name & "].")
            If st.Axes.Count > 0 Then Throw OlapError("DRILLTHROUGH takes SELECT FROM [cube] WHERE (tuple) only.")
            Define(st)
            Dim c As Mbr() = Slicer(st, Nothing)
            If c.Any(Function(m) m.IsCalc) Then Throw OlapError("Drillthrough is not allowed on a calculated cell.")
            Dim dims As List(Of OlapDim) = Cube.Dims.Skip(1).ToList()
            Dim measures As List(Of Mbr) = Cube.Dims(0).Roots.FindAll(Function(m) m.Col >= 0)
            Dim cols As String() = dims.Select(Function(d) d.UName & "." & Bracket(d.Levels.Last().Name)).Concat(measures.Select(Function(m) m.UName)).ToArray()
            Dim leaves As List(Of Dictionary(Of Integer, Mbr)) = dims.Select(Function(d) d.All.Where(Function(m) m.Children.Count = 0).ToDictionary(Function(m) m.Lo)).ToList()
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
                Dim s As MSet = ToSet(Ev(u.Args(0), Defaults()))
                If s.Count <> 1 Then Throw OlapError("UPDATE CUBE needs a single tuple.")
                Dim c As Mbr() = WithT(Defaults(), s(0))
                If c.Any(Function(m) m.IsCalc OrElse m.VTItems IsNot Nothing) Then Throw OlapError("Cannot write to a calculated member.")
                Dim ms As Mbr = c(0)
                If ms.Col < 0 OrElse ms.Agg <> "sum" Then Throw OlapError("The measure " & ms.UName & " cannot be written to.")
                Dim v As Double = Num(Val(u.Args(1), c))
                Dim sizes As Integer() = c.Select(Function(m) If(m.Dm.IsMeasures, 1, m.Hi - m.Lo + 1)).ToArray()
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

        Private Shared Function Matches(ByVal c As Mbr(), ByVal leaf As Integer()(), ByVal r As Integer) As Boolean
            For d As Integer = 1 To c.Length - 1
                Dim l As Integer = leaf(d)(r)
                If l < c(d).Lo OrElse l > c(d).Hi Then Return False
            Next
            Return True
        End Function

        Private Shared Function Matches(ByVal c As Mbr(), ByVal leaf As Integer()) As Boolean
            For d As Integer = 1 To c.Length - 1
                If leaf(d) < c(d).Lo OrElse leaf(d) > c(d).Hi Then Return False
            Next
            Return True
        End Function

        Private Shared Function CtxKey(ByVal c As Mbr()) As String
            Return String.Join(",", c.Select(Function(m) m.Id))
        End Function

        Private Function SafeCell(ByVal c As Mbr()) As Object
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
        Private Function Cell(ByVal c As Mbr()) As Object
            If c Is Nothing Then Return Nothing
            Dim best As Mbr = Nothing
            For Each m As Mbr In c
                If (m.IsCalc OrElse m.VTItems IsNot Nothing) AndAlso (best Is Nothing OrElse m.Solve > best.Solve) Then best = m
            Next
            If best Is Nothing Then Return Stored(c)
            Dim k As String = best.Id & ":" & CtxKey(c)
            If Not _active.Add(k) Then Throw New CellError()
            Try
                If best.VTItems IsNot Nothing Then Return Fold(New MSet(best.VTItems.Select(Function(m) New Mbr() {m})), c, Nothing, Nothing)
                Return ToVal(Ev(best.Expr, c), c)
            Finally
                _active.Remove(k)
            End Try
        End Function

        Private Function Stored(ByVal c As Mbr()) As Object
            Dim k As String = CtxKey(c), v As Object = Nothing
            If _stored.TryGetValue(k, v) Then Return v
            Dim ms As Mbr = c(0), n As Integer = 0, acc As Double = 0, sum As Decimal = 0     ' sums in Decimal: 0.1 + 0.2 gives 0.3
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
        Private Function FormatOf(ByVal c As Mbr()) As String
            For Each m As Mbr In c.Where(Function(x) x.IsCalc AndAlso x.Fmt <> "").OrderByDescending(Function(x) x.Solve)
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
        Private Shared Function WithT(ByVal c As Mbr(), ByVal t As Mbr()) As Mbr()
            If c Is Nothing Then Return Nothing
            Dim r As Mbr() = CType(c.Clone(), Mbr())
            For Each m As Mbr In t
                If m Is Nothing Then Return Nothing
                r(m.Dm.Index) = m
            Next
            Return r
        End Function

        Private Function ToSet(ByVal x As Object) As MSet
            Dim r As New MSet
            AddTo(r, x)
            Return r
        End Function

        Private Sub AddTo(ByVal r As MSet, ByVal x As Object)
            If x Is Nothing Then Return
            If TypeOf x Is MSet Then
                r.AddRange(CType(x, MSet))
            ElseIf TypeOf x Is Mbr Then
                r.Add({CType(x, Mbr)})
            ElseIf TypeOf x Is Mbr() Then
                If Not CType(x, Mbr()).Contains(Nothing) Then r.Add(CType(x, Mbr()))
            ElseIf TypeOf x Is OlapLevel Then
                r.AddRange(CType(x, OlapLevel).Members().Select(Function(m) New Mbr() {m}))
            ElseIf TypeOf x Is OlapDim Then
                r.Add({CType(x, OlapDim).DefaultMember})
            Else
                Throw OlapError("A set was expected, but the expression gives the value '" & Convert.ToString(x, Inv) & "'.")
            End If
        End Sub

        Private Function ToMbr(ByVal x As Object) As Mbr
            If x Is Nothing OrElse TypeOf x Is Mbr Then Return CType(x, Mbr)
            If TypeOf x Is OlapDim Then Return CType(x, OlapDim).DefaultMember
            If TypeOf x Is Mbr() AndAlso CType(x, Mbr()).Length = 1 Then Return CType(x, Mbr())(0)
            If TypeOf x Is MSet AndAlso CType(x, MSet).Count = 1 AndAlso CType(x, MSet)(0).Length = 1 Then Return CType(x, MSet)(0)(0)
            Throw OlapError("A member was expected.")
        End Function

        Private Shared Function DimOf(ByVal x As Object) As OlapDim
            If TypeOf x Is OlapDim Then Return CType(x, OlapDim)
            If TypeOf x Is Mbr Then Return CType(x, Mbr).Dm
            If TypeOf x Is OlapLevel Then Return CType(x, OlapLevel).Dm
            Throw OlapError("A dimension was expected.")
        End Function

        Private Function ToVal(ByVal x As Object, ByVal c As Mbr()) As Object
            If x Is Nothing OrElse TypeOf x Is Double OrElse TypeOf x Is String OrElse TypeOf x Is Boolean Then Return x
            If TypeOf x Is Mbr Then Return Cell(WithT(c, {CType(x, Mbr)}))
            If TypeOf x Is Mbr() Then Return Cell(WithT(c, CType(x, Mbr())))
            If TypeOf x Is OlapDim Then Return Cell(c)
            If TypeOf x Is MSet AndAlso CType(x, MSet).Count = 1 Then Return Cell(WithT(c, CType(x, MSet)(0)))
            Throw OlapError("A value was expected, but the expression gives a set or a level.")
        End Function

        Private Function Val(ByVal n As MdxNode, ByVal c As Mbr()) As Object
            Return ToVal(Ev(n, c), c)
        End Function

        Private Shared Function Num(ByVal v As Object) As Double
            If v Is Nothing Then Return 0
            If TypeOf v Is Double Then Return CDbl(v)
            If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
            Dim d As Double
            If Double.TryParse(CStr(v), NumberStyles.Float, Inv, d) Then Return d
            Throw OlapError("The string '" & CStr(v) & "' is not a number.")
        End Function

        Private Shared Function Str(ByVal v As Object) As String
            Return If(v Is Nothing, "", Convert.ToString(v, Inv))
        End Function

        Private Shared Function Bool(ByVal v As Object) As Boolean
            If TypeOf v Is Boolean Then Return CBool(v)
            Return Num(v) <> 0
        End Function

        ''' <summary>Numbers (empty = 0) by value; strings without regard to case.</summary>
        Private Shared Function Compare(ByVal a As Object, ByVal b As Object) As Integer
            Dim x As Double, y As Double
            If (TypeOf a Is String OrElse TypeOf b Is String) AndAlso Not (Double.TryParse(Str(a), NumberStyles.Float, Inv, x) AndAlso Double.TryParse(Str(b), NumberStyles.Float, Inv, y) AndAlso Not (TypeOf a Is String AndAlso TypeOf b Is String)) Then
                Return Math.Sign(String.Compare(Str(a), Str(b), StringComparison.OrdinalIgnoreCase))
            End If
            Return Num(a).CompareTo(Num(b))
        End Function

        Private Shared Function TKey(ByVal t As Mbr()) As String
            Return String.Join(",", t.Select(Function(m) m.Base().Id))
        End Function

        Private Shared Function Text(ByVal path As MdxNode) As String
            Return String.Join(".", path.Args.Select(Function(s) If(s.Flag, If(CStr(s.Value) = "&", "&", "") & Bracket(s.Text), s.Text)))
        End Function
#End Region

#Region "Expressions"
        Private Function Ev(ByVal n As MdxNode, ByVal c As Mbr()) As Object
            Select Case n.Kind
                Case "NUM" : Return n.Value
                Case "STR" : Return n.Text
                Case "NULL", "EMPTY" : Return Nothing
                Case "PATH" : Return Path(n, c)
                Case "SET"
                    Dim r As New MSet
                    For Each a As MdxNode In n.Args
                        AddTo(r, Ev(a, c))
                    Next
                    Return r
                Case "TUPLE"
                    Dim t As New List(Of Mbr)
                    For Each a As MdxNode In n.Args
                        Dim x As Object = Ev(a, c)
                        If TypeOf x Is Mbr() Then t.AddRange(CType(x, Mbr())) Else t.Add(ToMbr(x))
                    Next
                    Return t.ToArray()
                Case "RANGE"
                    Dim a As Mbr = ToMbr(Ev(n.Args(0), c)), b As Mbr = ToMbr(Ev(n.Args(1), c))
                    If a Is Nothing OrElse b Is Nothing Then Return New MSet
                    Dim lm As List(Of Mbr) = a.Lvl.Members()
                    Dim i As Integer = lm.IndexOf(a), j As Integer = lm.IndexOf(b)
                    If i < 0 OrElse j < 0 OrElse a.Level <> b.Level Then Throw OlapError("A range needs two stored members of one level.")
                    Return New MSet(lm.Skip(Math.Min(i, j)).Take(Math.Abs(j - i) + 1).Select(Function(m) New Mbr() {m}))
                Case "UN"
                    If n.Text = "NOT" Then Return Not Bool(Val(n.Args(0), c))
                    Dim v As Object = Val(n.Args(0), c)
                    Return If(v Is Nothing, Nothing, CObj(-Num(v)))
                Case "BIN" : Return Binary(n, c)
                Case "CALL" : Return [Call](n, c)
                Case "DOT" : Return Method(n, c)
            End Select
            Throw OlapError("Unsupported expression.")
        End Function

        Private Function Binary(ByVal n As MdxNode, ByVal c As Mbr()) As Object
            If n.Text = "IS" Then
                Dim a As Object = Ev(n.Args(0), c), b As Object = Ev(n.Args(1), c)
                If TypeOf a Is Mbr AndAlso TypeOf b Is Mbr Then Return CType(a, Mbr).Base() Is CType(b, Mbr).Base()
                Return a Is b
            End If
            Dim l As Object = Val(n.Args(0), c)
            Select Case n.Text
                Case "AND" : Return Bool(l) AndAlso Bool(Val(n.Args(1), c))
                Case "OR" : Return Bool(l) OrElse Bool(Val(n.Args(1), c))
            End Select
            Dim r As Object = Val(n.Args(1), c)
            Select Case n.Text
                Case "XOR" : Return Bool(l) Xor Bool(r)
                Case "=" : Return Compare(l, r) = 0
                Case "<>" : Return Compare(l, r) <> 0
                Case "<" : Return Compare(l, r) < 0
                Case ">" : Return Compare(l, r) > 0
                Case "<=" : Return Compare(l, r) <= 0
                Case ">=" : Return Compare(l, r) >= 0
                Case "&" : Return Str(l) & Str(r)
            End Select
            If l Is Nothing AndAlso r Is Nothing Then Return Nothing
            If n.Text = "+" AndAlso (TypeOf l Is String OrElse TypeOf r Is String) Then Return Str(l) & Str(r)
            Dim x As Double = Num(l), y As Double = Num(r)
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
        Private Function Path(ByVal n As MdxNode, ByVal c As Mbr()) As Object
            Dim segs As List(Of MdxNode) = n.Args
            Dim m As Mbr = Nothing
            If _calcKeys.TryGetValue(Key(segs.Select(Function(s) s.Text)), m) Then Return m
            If segs.Count = 1 AndAlso _setDefs.ContainsKey(segs(0).Text) Then Return NamedSet(segs(0).Text, c)
            Dim d As OlapDim = Cube.FindDim(segs(0).Text)
            If d Is Nothing Then Throw OlapError("Formula error - cannot find the name " & Text(n) & " in cube [" & Cube.Name & "].")
            If segs.Count = 1 Then Return d
            If segs.Count = 2 AndAlso CStr(segs(1).Value) <> "&" AndAlso d.Level(segs(1).Text) IsNot Nothing Then Return d.Level(segs(1).Text)
            Dim lv As OlapLevel = Nothing, first As Integer = 1     ' [Dim].[Level].[Member] names a member of that level
            If CStr(segs(1).Value) <> "&" AndAlso d.Level(segs(1).Text) IsNot Nothing Then lv = d.Level(segs(1).Text) : first = 2
            For i As Integer = first To segs.Count - 1
                Dim s As MdxNode = segs(i), p As Mbr = m
                If CStr(s.Value) = "&" Then
                    m = Nothing
                    If d.ByKey.TryGetValue(s.Text, m) AndAlso ((i > first AndAlso m.Parent IsNot p) OrElse (lv IsNot Nothing AndAlso m.Level <> lv.Number)) Then m = Nothing
                ElseIf i = first Then
                    m = d.Named(s.Text).FirstOrDefault(Function(x) lv Is Nothing OrElse x.Level = lv.Number)
                    If m Is Nothing Then m = _calcs.Find(Function(x) x.Dm Is d AndAlso x.Parent Is Nothing AndAlso Same(x.Name, s.Text))
                Else
                    m = If(p.Children.Find(Function(x) Same(x.Name, s.Text)), _calcs.Find(Function(x) x.Parent Is p AndAlso Same(x.Name, s.Text)))
                End If
                If m Is Nothing Then Throw OlapError("Formula error - cannot find the dimension member " & Text(n) & " in cube [" & Cube.Name & "].")
            Next
            Return m
        End Function

        Private Function NamedSet(ByVal name As String, ByVal c As Mbr()) As MSet
            Dim s As MSet = Nothing
            If _sets.TryGetValue(name, s) Then
                If s Is Nothing Then Throw OlapError("The named set [" & name & "] refers to itself.")
                Return s
            End If
            _sets(name) = Nothing
            s = ToSet(Ev(_setDefs(name), c))
            _sets(name) = s
            Return s
        End Function

        Private Shared Function Flag(ByVal n As MdxNode) As String
            If n.Kind = "PATH" AndAlso n.Args.Count = 1 AndAlso Not n.Args(0).Flag Then Return n.Args(0).Text.ToUpperInvariant()
            If n.Kind = "STR" Then Return n.Text.ToUpperInvariant()
            Return ""
        End Function

        Private Function Arg(ByVal n As MdxNode, ByVal i As Integer) As MdxNode
            If i >= n.Args.Count OrElse n.Args(i).Kind = "EMPTY" Then Return Nothing
            Return n.Args(i)
        End Function

        Private Sub Need(ByVal n As MdxNode, ByVal min As Integer, ByVal max As Integer)
            If n.Args.Count < min OrElse n.Args.Count > max Then Throw OlapError("The function " & n.Text & " takes " & If(min = max, CStr(min), min & " to " & max) & " arguments.")
        End Sub

        Private Function [Call](ByVal n As MdxNode, ByVal c As Mbr()) As Object
            Dim a As List(Of MdxNode) = n.Args
            Select Case n.Text
                Case "CROSSJOIN"
                    Need(n, 2, 10)
                    Dim r As MSet = ToSet(Ev(a(0), c))
                    For i As Integer = 1 To a.Count - 1
                        Dim b As MSet = ToSet(Ev(a(i), c)), left As MSet = r
                        If left.Count > 0 AndAlso b.Count > 0 AndAlso left(0).Any(Function(x) b(0).Any(Function(y) y.Dm Is x.Dm)) Then Throw OlapError("The CrossJoin function cannot join a dimension with itself.")
                        r = New MSet(left.SelectMany(Function(x) b.Select(Function(y) x.Concat(y).ToArray())))
                    Next
                    Return r
                Case "HIERARCHIZE"
                    Need(n, 1, 2)
                    Dim post As Boolean = a.Count > 1 AndAlso Flag(a(1)) = "POST"
                    Return New MSet(ToSet(Ev(a(0), c)).OrderBy(Function(t) t, Comparer(Of Mbr()).Create(Function(x, y) TupleOrder(x, y, post))))
                Case "ADDCALCULATEDMEMBERS"
                    Need(n, 1, 1)
                    Dim s As MSet = ToSet(Ev(a(0), c))
                    Dim r As New MSet(s)
                    Dim levels As New HashSet(Of OlapLevel)(s.SelectMany(Function(t) t).Where(Function(m) Not m.IsCalc).Select(Function(m) m.Lvl))
                    For Each m As Mbr In _calcs
                        If levels.Contains(m.Lvl) AndAlso Not s.Any(Function(t) t.Contains(m)) Then r.Add({m})
                    Next
                    Return r
                Case "EXCEPT", "INTERSECT", "UNION"
                    Need(n, 2, 3)
                    Dim x As MSet = ToSet(Ev(a(0), c)), y As MSet = ToSet(Ev(a(1), c))
                    If x.Count > 0 AndAlso y.Count > 0 AndAlso x(0).Length <> y(0).Length Then Throw OlapError("The sets of " & n.Text & " must have the same dimensionality.")
                    Dim keepAll As Boolean = a.Count > 2 AndAlso Flag(a(2)) = "ALL"
                    If n.Text = "UNION" Then x = New MSet(x.Concat(y))
                    Dim ys As New HashSet(Of String)(y.Select(Function(t) TKey(t)))
                    Dim seen As New HashSet(Of String)
                    Return New MSet(x.Where(Function(t) (n.Text = "UNION" OrElse ys.Contains(TKey(t)) = (n.Text = "INTERSECT")) AndAlso (seen.Add(TKey(t)) OrElse keepAll)))
                Case "FILTER"
                    Need(n, 2, 2)
                    Return New MSet(ToSet(Ev(a(0), c)).Where(Function(t) Bool(Val(a(1), WithT(c, t)))))
                Case "ORDER"
                    Need(n, 2, 3)
                    Dim s As MSet = ToSet(Ev(a(0), c))
                    Dim f As String = If(a.Count > 2, Flag(a(2)), "ASC")
                    If f = "BASC" OrElse f = "BDESC" Then Return Sorted(s, a(1), c, f = "BDESC")
                    If f <> "ASC" AndAlso f <> "DESC" Then Throw OlapError("ORDER takes ASC, DESC, BASC or BDESC.")
                    Dim cache As New Dictionary(Of String, Object)
                    Return New MSet(s.OrderBy(Function(t) t, Comparer(Of Mbr()).Create(Function(x, y) HierOrder(x, y, a(1), c, f = "DESC", cache))))
                Case "TOPCOUNT", "BOTTOMCOUNT", "TOPPERCENT", "BOTTOMPERCENT", "TOPSUM", "BOTTOMSUM"
                    Need(n, 2, 3)
                    Dim s As MSet = ToSet(Ev(a(0), c))
                    Dim lim As Double = Num(Val(a(1), c))
                    Dim top As Boolean = n.Text.StartsWith("TOP")
                    If n.Text.EndsWith("COUNT") Then Return New MSet(If(a.Count > 2, Sorted(s, a(2), c, top), s).Take(CInt(Math.Max(0, lim))))
                    If a.Count < 3 Then Throw OlapError("The function " & n.Text & " needs a numeric expression.")
                    Dim vals As List(Of Double) = s.Select(Function(t) Num(Val(a(2), WithT(c, t)))).ToList()
                    Dim order As List(Of Integer) = Enumerable.Range(0, s.Count).OrderBy(Function(i) If(top, -vals(i), vals(i))).ToList()
                    Dim target As Double = If(n.Text.EndsWith("PERCENT"), vals.Sum() * lim / 100, lim)
                    Dim r As New MSet, cum As Double = 0
                    For Each i As Integer In order
                        If r.Count > 0 AndAlso cum >= target Then Exit For
                        r.Add(s(i))
                        cum += vals(i)
                    Next
                    Return r
                Case "VISUALTOTALS"
                    Need(n, 1, 2)
                    Return VisualTotals(ToSet(Ev(a(0), c)), If(a.Count > 1, Str(Val(a(1), c)), "*"))
                Case "DESCENDANTS"
                    Need(n, 1, 3)
                    Return Descendants(n, c)
                Case "HEAD", "TAIL"
                    Need(n, 1, 2)
                    Dim s As MSet = ToSet(Ev(a(0), c))
                    Dim k As Integer = If(a.Count > 1, CInt(Num(Val(a(1), c))), 1)
                    Return New MSet(If(n.Text = "HEAD", s.Take(k), s.Skip(Math.Max(0, s.Count - k))))
                Case "SUBSET"
                    Need(n, 2, 3)
                    Dim s As MSet = ToSet(Ev(a(0), c))
                    Dim st As Integer = CInt(Num(Val(a(1), c)))
                    Return New MSet(s.Skip(st).Take(If(a.Count > 2, CInt(Num(Val(a(2), c))), s.Count)))
                Case "DISTINCT"
                    Need(n, 1, 1)
                    Dim seen As New HashSet(Of String)
                    Return New MSet(ToSet(Ev(a(0), c)).Where(Function(t) seen.Add(TKey(t))))
                Case "GENERATE"
                    Need(n, 2, 3)
                    Dim r As New MSet, seen As New HashSet(Of String)
                    For Each t As Mbr() In ToSet(Ev(a(0), c))
                        For Each u As Mbr() In ToSet(Ev(a(1), WithT(c, t)))
                            If seen.Add(TKey(u)) OrElse (a.Count > 2 AndAlso Flag(a(2)) = "ALL") Then r.Add(u)
                        Next
                    Next
                    Return r
                Case "STRTOSET"
                    Need(n, 1, 1)
                    Return ToSet(Ev(MdxParser.ParseExpression(Str(Val(a(0), c))), c))
                Case "STRTOMEMBER"
                    Need(n, 1, 1)
                    Return ToMbr(Ev(MdxParser.ParseExpression(Str(Val(a(0), c))), c))
                Case "ANCESTOR"
                    Need(n, 2, 2)
                    Dim m As Mbr = ToMbr(Ev(a(0), c)), x As Object = Ev(a(1), c)
                    If m Is Nothing Then Return Nothing
                    m = m.Base()
                    If TypeOf x Is OlapLevel Then
                        Dim lv As OlapLevel = CType(x, OlapLevel)
                        If lv.Dm IsNot m.Dm Then Throw OlapError("ANCESTOR needs a level of the member's dimension.")
                        While m IsNot Nothing AndAlso m.Level > lv.Number : m = m.Parent : End While
                        Return If(m IsNot Nothing AndAlso m.Level = lv.Number, m, Nothing)
                    End If
                    For i As Integer = 1 To CInt(Num(ToVal(x, c)))
                        If m Is Nothing Then Exit For
                        m = m.Parent
                    Next
                    Return m
                Case "AGGREGATE", "SUM", "AVG", "MIN", "MAX"
                    Need(n, 1, 2)
                    Return Fold(ToSet(Ev(a(0), c)), c, Arg(n, 1), If(n.Text = "AGGREGATE", Nothing, n.Text))
                Case "COUNT"
                    Need(n, 1, 2)
                    Dim s As MSet = ToSet(Ev(a(0), c))
                    If a.Count > 1 AndAlso Flag(a(1)) = "EXCLUDEEMPTY" Then Return CDbl(s.Where(Function(t) SafeCell(WithT(c, t)) IsNot Nothing).Count())
                    Return CDbl(s.Count)
                Case "IIF"
                    Need(n, 3, 3)
                    Return Ev(If(Bool(Val(a(0), c)), a(1), a(2)), c)
                Case "ISEMPTY"
                    Need(n, 1, 1)
                    Return Val(a(0), c) Is Nothing
                Case "COALESCEEMPTY"
                    For Each x As MdxNode In a
                        Dim v As Object = Val(x, c)
                        If v IsNot Nothing Then Return v
                    Next
                    Return Nothing
                Case "LEFT", "RIGHT"
                    Need(n, 2, 2)
                    Dim s As String = Str(Val(a(0), c))
                    Dim k As Integer = Math.Max(0, Math.Min(s.Length, CInt(Num(Val(a(1), c)))))
                    Return If(n.Text = "LEFT", s.Substring(0, k), s.Substring(s.Length - k))
                Case "LEN"
                    Need(n, 1, 1)
                    Return CDbl(Str(Val(a(0), c)).Length)
                Case "INSTR"
                    Need(n, 2, 3)
                    Dim st As Integer = If(a.Count = 3, CInt(Num(Val(a(0), c))), 1)
                    Dim s As String = Str(Val(a(a.Count - 2), c)), t As String = Str(Val(a(a.Count - 1), c))
                    If st < 1 OrElse st > s.Length + 1 Then Return 0.0
                    Return CDbl(s.IndexOf(t, st - 1, StringComparison.OrdinalIgnoreCase) + 1)
                Case "MID"
                    Need(n, 2, 3)
                    Dim s As String = Str(Val(a(0), c))
                    Dim st As Integer = Math.Min(s.Length, Math.Max(0, CInt(Num(Val(a(1), c))) - 1))
                    Return s.Substring(st, If(a.Count > 2, Math.Min(s.Length - st, CInt(Num(Val(a(2), c)))), s.Length - st))
                Case "UCASE" : Return Str(Val(a(0), c)).ToUpperInvariant()
                Case "LCASE" : Return Str(Val(a(0), c)).ToLowerInvariant()
            End Select
            Throw OlapError("The function " & n.Text & " is not supported.")
        End Function

        Private Function Method(ByVal n As MdxNode, ByVal c As Mbr()) As Object
            Dim t As Object = Ev(n.Args(0), c)
            Dim m As Mbr = If(TypeOf t Is Mbr OrElse TypeOf t Is Mbr(), ToMbr(t), Nothing)
            If m IsNot Nothing Then m = m.Base()
            Dim arg As Func(Of Integer, Object) = Function(i) If(n.Args.Count > i, Val(n.Args(i), c), Nothing)
            Select Case n.Text
                Case "CHILDREN"
                    Return New MSet(If(m Is Nothing, New List(Of Mbr), m.Children).Select(Function(x) New Mbr() {x}))
                Case "MEMBERS", "ALLMEMBERS"
                    Dim calcs As Boolean = n.Text = "ALLMEMBERS"
                    If TypeOf t Is OlapLevel Then
                        Dim lv As OlapLevel = CType(t, OlapLevel)
                        Return New MSet(lv.Members().Concat(If(calcs, _calcs.Where(Function(x) x.Lvl Is lv), {})).Select(Function(x) New Mbr() {x}))
                    End If
                    Dim d As OlapDim = DimOf(t)
                    Dim all As New MSet(d.All.Concat(If(calcs, _calcs.Where(Function(x) x.Dm Is d), {})).Select(Function(x) New Mbr() {x}))
                    Return New MSet(all.OrderBy(Function(x) x, Comparer(Of Mbr()).Create(Function(x, y) TupleOrder(x, y, False))))
                Case "CURRENTMEMBER" : Return c(DimOf(t).Index)
                Case "DEFAULTMEMBER" : Return DimOf(t).DefaultMember
                Case "DIMENSION", "HIERARCHY" : Return DimOf(t)
                Case "LEVELS"
                    Dim d As OlapDim = DimOf(t), x As Object = arg(1)
                    Dim lv As OlapLevel = If(TypeOf x Is String, d.Level(CStr(x)), d.Levels.ElementAtOrDefault(CInt(Num(x))))
                    If lv Is Nothing Then Throw OlapError("The dimension " & d.UName & " has no level " & Str(x) & ".")
                    Return lv
                Case "NAME", "UNIQUENAME", "CAPTION"
                    If TypeOf t Is OlapLevel Then Return If(n.Text = "UNIQUENAME", CType(t, OlapLevel).UName, CType(t, OlapLevel).Name)
                    If TypeOf t Is OlapDim Then Return If(n.Text = "UNIQUENAME", CType(t, OlapDim).UName, CType(t, OlapDim).Name)
                    If m Is Nothing Then Return Nothing
                    Return If(n.Text = "NAME", m.Name, If(n.Text = "UNIQUENAME", m.UName, m.Caption))
                Case "ORDINAL" : Return CDbl(CType(t, OlapLevel).Number)
                Case "COUNT"
                    If TypeOf t Is OlapLevel Then Return CDbl(CType(t, OlapLevel).Members().Count)
                    Return CDbl(ToSet(t).Count)
                Case "ITEM"
                    If TypeOf t Is Mbr() Then Return CType(t, Mbr())(CInt(Num(arg(1))))
                    Dim s As MSet = ToSet(t), i As Integer = CInt(Num(arg(1)))
                    If i < 0 OrElse i >= s.Count Then Return Nothing
                    Return If(s(i).Length = 1, CObj(s(i)(0)), s(i))
                Case "VALUE" : Return ToVal(t, c)
            End Select
            If m Is Nothing Then
                If TypeOf t Is Mbr OrElse t Is Nothing Then Return Nothing
                Throw OlapError("The function " & n.Text & " needs a member.")
            End If
            Dim sibs As List(Of Mbr) = If(m.Parent Is Nothing, m.Dm.Roots, m.Parent.Children)
            Dim lm As List(Of Mbr) = m.Lvl.Members()
            Dim shift As Func(Of Integer, Mbr) = Function(k) If(lm.IndexOf(m) + k >= 0 AndAlso lm.IndexOf(m) >= 0, lm.ElementAtOrDefault(lm.IndexOf(m) + k), Nothing)
            Select Case n.Text
                Case "PARENT" : Return m.Parent
                Case "LEVEL" : Return m.Lvl
                Case "PROPERTIES"
                    Dim p As String = Str(arg(1)), v As Object = Nothing
                    If m.Props.TryGetValue(p, v) Then Return v
                    Select Case p.ToUpperInvariant()
                        Case "KEY" : Return m.Key
                        Case "NAME" : Return m.Name
                        Case "CAPTION" : Return m.Caption
                        Case "UNIQUE_NAME" : Return m.UName
                    End Select
                    If m.Dm.Levels.Any(Function(l) l.Props.Any(Function(x) Same(x(0), p))) Then Return Nothing
                    Throw OlapError("The property '" & p & "' does not exist in dimension " & m.Dm.UName & ".")
                Case "FIRSTCHILD" : Return m.Children.FirstOrDefault()
                Case "LASTCHILD" : Return m.Children.LastOrDefault()
                Case "SIBLINGS" : Return New MSet(sibs.Select(Function(x) New Mbr() {x}))
                Case "FIRSTSIBLING" : Return sibs.First()
                Case "LASTSIBLING" : Return sibs.Last()
                Case "PREVMEMBER" : Return shift(-1)
                Case "NEXTMEMBER" : Return shift(1)
                Case "LAG" : Return shift(-CInt(Num(arg(1))))
                Case "LEAD" : Return shift(CInt(Num(arg(1))))
            End Select
            Throw OlapError("The function " & n.Text & " is not supported.")
        End Function
#End Region

#Region "Set functions"
        ''' <summary>Hierarchy order: a member before its descendants (after them with POST), siblings in cube order.</summary>
        Private Shared Function TupleOrder(ByVal x As Mbr(), ByVal y As Mbr(), ByVal post As Boolean) As Integer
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
        Private Function HierOrder(ByVal x As Mbr(), ByVal y As Mbr(), ByVal e As MdxNode, ByVal c As Mbr(), ByVal desc As Boolean, ByVal cache As Dictionary(Of String, Object)) As Integer
            For k As Integer = 0 To x.Length - 1
                If x(k).Base() Is y(k).Base() Then Continue For
                Dim p As List(Of Mbr) = x(k).Chain(), q As List(Of Mbr) = y(k).Chain()
                Dim l As Integer = 0
                While l < p.Count AndAlso l < q.Count AndAlso p(l) Is q(l) : l += 1 : End While
                If l = p.Count Then Return -1
                If l = q.Count Then Return 1
                Dim pre As Mbr() = x.Take(k).ToArray()
                Dim value As Func(Of Mbr, Object) =
                    Function(m)
                        Dim t As Mbr() = pre.Concat({m}).ToArray(), v As Object = Nothing
                        If Not cache.TryGetValue(TKey(t), v) Then
                            v = Val(e, WithT(c, t))
                            cache(TKey(t)) = v
                        End If
                        Return v
                    End Function
                Dim r As Integer = Compare(value(p(l)), value(q(l))) * If(desc, -1, 1)
                Return If(r <> 0, r, TupleOrder({p(l)}, {q(l)}, False))
            Next
            Return 0
        End Function

        ''' <summary>A stable sort of the tuples by the value of e.</summary>
        Private Function Sorted(ByVal s As MSet, ByVal e As MdxNode, ByVal c As Mbr(), ByVal desc As Boolean) As MSet
            Dim vals As List(Of Object) = s.Select(Function(t) Val(e, WithT(c, t))).ToList()
            Return New MSet(Enumerable.Range(0, s.Count).OrderBy(Function(i) i, Comparer(Of Integer).Create(Function(i, j) Compare(vals(i), vals(j)) * If(desc, -1, 1))).Select(Function(i) s(i)))
        End Function

        ''' <summary>Aggregate folds with the current measure's aggregator (sum for calculated measures); the others by name.</summary>
        Private Function Fold(ByVal s As MSet, ByVal c As Mbr(), ByVal e As MdxNode, ByVal fn As String) As Object
            If fn Is Nothing Then fn = If(c(0).Agg = "min" OrElse c(0).Agg = "max", c(0).Agg.ToUpperInvariant(), "SUM")
            Dim n As Integer = 0, acc As Double = 0
            For Each t As Mbr() In s
                Dim v As Object = If(e Is Nothing, Cell(WithT(c, t)), Val(e, WithT(c, t)))
                If v Is Nothing Then Continue For
                Dim x As Double = Num(v)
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

        Private Function Descendants(ByVal n As MdxNode, ByVal c As Mbr()) As MSet
            Dim r As New MSet
            Dim depthArg As MdxNode = Arg(n, 1)
            Dim f As String = If(Arg(n, 2) Is Nothing, If(depthArg Is Nothing, "SELF_BEFORE_AFTER", "SELF"), Flag(n.Args(2)))
            Dim x As Object = If(depthArg Is Nothing, Nothing, Ev(depthArg, c))
            For Each t As Mbr() In ToSet(Ev(n.Args(0), c))
                Dim m As Mbr = t(0).Base()
                Dim target As Integer = If(x Is Nothing, If(f = "LEAVES", Integer.MaxValue, m.Level), If(TypeOf x Is OlapLevel, CType(x, OlapLevel).Number, m.Level + CInt(Num(ToVal(x, c)))))
                For Each d As Mbr In m.Dm.All.Where(Function(y) y Is m OrElse m.IsAncestorOf(y))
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
        Private Function VisualTotals(ByVal s As MSet, ByVal pattern As String) As MSet
            Dim r As New MSet(s.Select(Function(t) CType(t.Clone(), Mbr())))
            If r.Count = 0 Then Return r
            For k As Integer = 0 To r(0).Length - 1
                Dim kk As Integer = k
                Dim vis As List(Of Mbr) = r.Select(Function(t) t(kk).Base()).Distinct().ToList()
                Dim kids As New Dictionary(Of Mbr, List(Of Mbr))
                For Each d As Mbr In vis
                    Dim p As Mbr = d.Parent
                    While p IsNot Nothing AndAlso Not vis.Contains(p) : p = p.Parent : End While
                    If p Is Nothing Then Continue For
                    If Not kids.ContainsKey(p) Then kids(p) = New List(Of Mbr)
                    kids(p).Add(d)
                Next
                Dim proxies As New Dictionary(Of Mbr, Mbr)
                For Each m As Mbr In kids.Keys.OrderByDescending(Function(x) x.Level)
                    Dim v As Mbr = m.Copy()
                    v.Id = Mbr.NewId() : v.VTOf = m : v.Solve = -1
                    v.Caption = pattern.Replace("*", m.Caption)
                    v.VTItems = kids(m).Select(Function(d) If(proxies.ContainsKey(d), proxies(d), d)).ToList()
                    proxies(m) = v
                Next
                For Each t As Mbr() In r
                    If proxies.ContainsKey(t(k).Base()) Then t(k) = proxies(t(k).Base())
                Next
            Next
            Return r
        End Function
#End Region
    End Class

End Namespace
