' Stand-in for the OLAP server and its client libraries (ADODB and ADOMD), written from how this program calls
' them. This file holds the MDX lexer and parser: SELECT (WITH MEMBER/SET, NON EMPTY axes, WHERE, CELL
' PROPERTIES), DRILLTHROUGH and UPDATE CUBE. Anything outside the subset is a syntax error naming its position.

Namespace ADODB

    ''' <summary>
    ''' An expression node. K is the kind: NUM, STR, NULL, EMPTY (an omitted argument), PATH (A = SEG nodes, Q =
    ''' bracketed, V = "&amp;" for a key), SET, TUPLE, CALL (S = function), DOT (S = method, A(0) = object, then its
    ''' arguments), BIN (S = operator), UN (S = operator), RANGE. Text is the source of a parsed expression.
    ''' </summary>
    Friend Class MdxNode
        Public K, S, Text As String, V As Object, Q As Boolean, P As Integer
        Public A As New List(Of MdxNode)
    End Class

    Friend Class MdxStatement
        Public Kind, Cube As String, Where As MdxNode, MaxRows As Integer = Integer.MaxValue
        Public Defs As New List(Of MdxNode)      ' K MEMBER or SET: A(0) name, A(1) expression, V solve order, S format string
        Public Axes As New List(Of MdxNode)      ' A(0) set, V axis number, Q non empty
        Public Updates As New List(Of MdxNode)   ' A(0) tuple, A(1) value, S allocation
    End Class

    Friend Class MdxParser
        Private Structure Tok
            Public T As Char, S As String, P As Integer   ' T: w word, b [name], k &[key], n number, s "string", q 'string', o operator, e end
        End Structure

        Private Shared ReadOnly Funcs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "CROSSJOIN", "HIERARCHIZE", "ADDCALCULATEDMEMBERS", "EXCEPT", "INTERSECT", "UNION", "FILTER", "ORDER", "TOPCOUNT",
            "BOTTOMCOUNT", "TOPPERCENT", "BOTTOMPERCENT", "TOPSUM", "BOTTOMSUM", "VISUALTOTALS", "DESCENDANTS", "HEAD", "TAIL",
            "SUBSET", "DISTINCT", "GENERATE", "STRTOSET", "STRTOMEMBER", "ANCESTOR", "AGGREGATE", "SUM", "AVG", "MIN", "MAX",
            "COUNT", "IIF", "ISEMPTY", "COALESCEEMPTY", "LEFT", "RIGHT", "LEN", "INSTR", "MID", "UCASE", "LCASE"}
        Private Shared ReadOnly Methods As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "CHILDREN", "MEMBERS", "ALLMEMBERS", "CURRENTMEMBER", "DEFAULTMEMBER", "PARENT", "LEVEL", "LEVELS", "NAME",
            "UNIQUENAME", "CAPTION", "PROPERTIES", "FIRSTCHILD", "LASTCHILD", "PREVMEMBER", "NEXTMEMBER", "LAG", "LEAD",
            "SIBLINGS", "FIRSTSIBLING", "LASTSIBLING", "ITEM", "COUNT", "VALUE", "DIMENSION", "HIERARCHY", "ORDINAL"}
        Private Shared ReadOnly Keywords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "SELECT", "FROM", "WHERE", "ON", "WITH", "MEMBER", "AS", "AND", "OR", "XOR", "NOT", "IS", "NON", "CELL"}

        Private ReadOnly _src As String, _t As New List(Of Tok)
        Private _i As Integer

        Private Sub New(ByVal src As String)
            _src = If(src, "")
            Lex()
        End Sub

        Friend Shared Function Parse(ByVal src As String) As MdxStatement
            Return New MdxParser(src).Statement()
        End Function

        Friend Shared Function ParseExpression(ByVal src As String) As MdxNode
            Dim p As New MdxParser(src)
            Dim n As MdxNode = p.Expr()
            If p.Pk().T <> "e"c Then Throw p.Err("unexpected text")
            n.Text = src
            Return n
        End Function

        Private Function Ch(ByVal i As Integer) As Char
            Return If(i < _src.Length, _src(i), ControlChars.NullChar)
        End Function

        Private Sub Lex()
            Dim s As String = _src, i As Integer = 0
            While i < s.Length
                Dim c As Char = s(i), st As Integer = i
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf (c = "-"c AndAlso Ch(i + 1) = "-"c) OrElse (c = "/"c AndAlso Ch(i + 1) = "/"c) Then
                    While i < s.Length AndAlso s(i) <> ControlChars.Lf : i += 1 : End While
                ElseIf c = "/"c AndAlso Ch(i + 1) = "*"c Then
                    Dim j As Integer = s.IndexOf("*/", i + 2, StringComparison.Ordinal)
                    i = If(j < 0, s.Length, j + 2)
                ElseIf c = "["c OrElse (c = "&"c AndAlso Ch(i + 1) = "["c) OrElse c = """"c OrElse c = "'"c Then
                    Dim close As Char = If(c = """"c OrElse c = "'"c, c, "]"c), sb As New Text.StringBuilder
                    i += If(c = "&"c, 2, 1)
                    Do
                        If i >= s.Length Then _i = _t.Count : Throw OlapError("Syntax error: unterminated " & If(close = "]"c, "name", "string") & " starting at position " & (st + 1) & ".")
                        If s(i) = close AndAlso Ch(i + 1) = close Then
                            sb.Append(close) : i += 2
                        ElseIf s(i) = close Then
                            i += 1 : Exit Do
                        Else
                            sb.Append(s(i)) : i += 1
                        End If
                    Loop
                    Add(If(c = "["c, "b"c, If(c = "&"c, "k"c, If(c = """"c, "s"c, "q"c))), sb.ToString(), st)
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso Char.IsDigit(Ch(i + 1))) Then
                    While Char.IsDigit(Ch(i)) : i += 1 : End While
                    If Ch(i) = "."c AndAlso Char.IsDigit(Ch(i + 1)) Then
                        i += 1
                        While Char.IsDigit(Ch(i)) : i += 1 : End While
                    End If
                    If (Ch(i) = "e"c OrElse Ch(i) = "E"c) AndAlso (Char.IsDigit(Ch(i + 1)) OrElse ((Ch(i + 1) = "-"c OrElse Ch(i + 1) = "+"c) AndAlso Char.IsDigit(Ch(i + 2)))) Then
                        i += 2
                        While Char.IsDigit(Ch(i)) : i += 1 : End While
                    End If
                    Add("n"c, s.Substring(st, i - st), st)
                ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "$"c Then
                    While Char.IsLetterOrDigit(Ch(i)) OrElse Ch(i) = "_"c OrElse Ch(i) = "$"c : i += 1 : End While
                    Add("w"c, s.Substring(st, i - st), st)
                ElseIf {"<>", "<=", ">=", "||"}.Contains(c & Ch(i + 1)) Then
                    Add("o"c, c & Ch(i + 1), st) : i += 2
                ElseIf "+-*/^=<>,.(){}:&".IndexOf(c) >= 0 Then
                    Add("o"c, c, st) : i += 1
                Else
                    Throw OlapError("Syntax error: unexpected character '" & c & "' at position " & (i + 1) & ".")
                End If
            End While
            Add("e"c, "", s.Length)
        End Sub

        Private Sub Add(ByVal t As Char, ByVal s As String, ByVal p As Integer)
            _t.Add(New Tok With {.T = t, .S = s, .P = p})
        End Sub

        Private Function Pk(Optional ByVal k As Integer = 0) As Tok
            Return _t(Math.Min(_i + k, _t.Count - 1))
        End Function
        Private Function IsW(ByVal w As String, Optional ByVal k As Integer = 0) As Boolean
            Return Pk(k).T = "w"c AndAlso Same(Pk(k).S, w)
        End Function
        Private Function IsO(ByVal o As String, Optional ByVal k As Integer = 0) As Boolean
            Return Pk(k).T = "o"c AndAlso Pk(k).S = o
        End Function
        Private Function Take() As Tok
            Dim t As Tok = Pk()
            _i = Math.Min(_i + 1, _t.Count - 1)
            Return t
        End Function
        Private Function TakeO(ByVal o As String) As Boolean
            If Not IsO(o) Then Return False
            _i += 1
            Return True
        End Function
        Private Sub Need(ByVal o As String)
            If Not TakeO(o) Then Throw Err("'" & o & "' expected")
        End Sub
        Private Sub NeedW(ByVal w As String)
            If Not IsW(w) Then Throw Err(w & " expected")
            _i += 1
        End Sub
        Private Function Err(ByVal msg As String) As Exception
            Dim t As Tok = Pk()
            Dim near As String = If(t.T = "e"c, "the end of the statement", "'" & _src.Substring(t.P, Math.Min(30, _src.Length - t.P)) & "'")
            Return OlapError("Syntax error: " & msg & " at position " & (t.P + 1) & ", near " & near & ".")
        End Function

        Private Function Statement() As MdxStatement
            Dim st As New MdxStatement
            If IsW("DRILLTHROUGH") Then
                _i += 1
                st.Kind = "DRILLTHROUGH"
                While IsW("MAXROWS") OrElse IsW("FIRSTROWSET")
                    Dim w As String = Take().S
                    If Pk().T <> "n"c Then Throw Err("a number expected")
                    If Same(w, "MAXROWS") Then st.MaxRows = CInt(Take().S) Else Take()
                End While
                SelectBody(st)
            ElseIf IsW("UPDATE") Then
                _i += 1
                If IsW("CUBE") Then _i += 1
                st.Kind = "UPDATE"
                st.Cube = Name()
                NeedW("SET")
                Do
                    Dim u As New MdxNode With {.K = "SET", .P = Pk().P, .S = "USE_EQUAL_ALLOCATION"}
                    Dim target As MdxNode = Bin(4)
                    If target.K = "DOT" AndAlso target.S = "VALUE" Then target = target.A(0)
                    u.A.Add(target)
                    Need("=")
                    u.A.Add(Bin(4))
                    If Pk().T = "w"c AndAlso Pk().S.StartsWith("USE_", StringComparison.OrdinalIgnoreCase) Then u.S = Take().S.ToUpperInvariant()
                    If IsW("BY") Then Throw Err("weighted allocation is not supported")
                    st.Updates.Add(u)
                Loop While TakeO(",")
            Else
                st.Kind = "SELECT"
                SelectBody(st)
            End If
            If Pk().T <> "e"c Then Throw Err("unexpected text")
            Return st
        End Function

        Private Sub SelectBody(ByVal st As MdxStatement)
            If IsW("WITH") Then
                _i += 1
                While IsW("MEMBER") OrElse IsW("SET")
                    Dim d As New MdxNode With {.K = Take().S.ToUpperInvariant(), .V = 0}
                    d.A.Add(Postfix())
                    If d.A(0).K <> "PATH" Then Throw Err("a name expected before AS")
                    NeedW("AS")
                    d.A.Add(If(Pk().T = "q"c, ParseExpression(Take().S), Expr()))
                    While TakeO(",")
                        Dim p As Tok = Take()
                        If p.T <> "w"c Then Throw Err("a property name expected")
                        Need("=")
                        Dim neg As Boolean = TakeO("-")
                        Dim v As Tok = Take()
                        If Same(p.S, "SOLVE_ORDER") Then
                            If v.T <> "n"c Then Throw Err("a number expected")
                            d.V = CInt(Double.Parse(v.S, Inv)) * If(neg, -1, 1)
                        ElseIf Same(p.S, "FORMAT_STRING") Then
                            d.S = v.S
                        End If
                    End While
                    st.Defs.Add(d)
                End While
            End If
            NeedW("SELECT")
            If Not IsW("FROM") Then
                Do
                    Dim ax As New MdxNode With {.K = "AXIS", .P = Pk().P}
                    If IsW("NON") AndAlso IsW("EMPTY", 1) Then
                        _i += 2
                        ax.Q = True
                    End If
                    ax.A.Add(Expr())
                    If IsW("DIMENSION") AndAlso IsW("PROPERTIES", 1) Then
                        _i += 2
                        Do : Postfix() : Loop While TakeO(",")
                    End If
                    NeedW("ON")
                    If IsW("AXIS") Then
                        _i += 1
                        Need("(")
                        If Pk().T <> "n"c Then Throw Err("an axis number expected")
                        ax.V = CInt(Take().S)
                        Need(")")
                    ElseIf Pk().T = "n"c Then
                        ax.V = CInt(Take().S)
                    Else
                        ax.V = Array.FindIndex({"COLUMNS", "ROWS", "PAGES", "SECTIONS", "CHAPTERS"}, Function(w) IsW(w))
                        If CInt(ax.V) < 0 Then Throw Err("an axis name expected")
                        _i += 1
                    End If
                    st.Axes.Add(ax)
                Loop While TakeO(",")
            End If
            NeedW("FROM")
            st.Cube = Name()
            If IsW("WHERE") Then
                _i += 1
                st.Where = Expr()
            End If
            If IsW("CELL") AndAlso IsW("PROPERTIES", 1) Then
                _i += 2
                Do : Take() : Loop While TakeO(",")
            End If
        End Sub

        Private Function Name() As String
            If Pk().T <> "b"c AndAlso Pk().T <> "w"c Then Throw Err("a cube name expected")
            Return Take().S
        End Function

        Friend Function Expr() As MdxNode
            Return Bin(0)
        End Function

        ''' <summary>Levels: 0 OR XOR, 1 AND, 2 NOT, 3 comparisons and IS, 4 + - &amp;, 5 * /, 6 ^, 7 unary sign, 8 range.</summary>
        Private Function Bin(ByVal lv As Integer) As MdxNode
            Dim p As Integer = Pk().P
            Select Case lv
                Case 2
                    If Not IsW("NOT") Then Return Bin(3)
                    _i += 1
                    Return New MdxNode With {.K = "UN", .S = "NOT", .P = p, .A = New List(Of MdxNode) From {Bin(2)}}
                Case 7
                    If TakeO("+") Then Return Bin(7)
                    If Not TakeO("-") Then Return Bin(8)
                    Return New MdxNode With {.K = "UN", .S = "-", .P = p, .A = New List(Of MdxNode) From {Bin(7)}}
                Case 8
                    Dim r As MdxNode = Postfix()
                    If Not TakeO(":") Then Return r
                    Return New MdxNode With {.K = "RANGE", .P = p, .A = New List(Of MdxNode) From {r, Postfix()}}
            End Select
            Dim l As MdxNode = Bin(lv + 1)
            Do
                Dim t As Tok = Pk(), op As String = Nothing
                Select Case lv
                    Case 0 : If IsW("OR") OrElse IsW("XOR") Then op = t.S.ToUpperInvariant()
                    Case 1 : If IsW("AND") Then op = "AND"
                    Case 3
                        If t.T = "o"c AndAlso {"=", "<>", "<", ">", "<=", ">="}.Contains(t.S) Then op = t.S
                        If IsW("IS") Then op = "IS"
                    Case 4 : If t.T = "o"c AndAlso {"+", "-", "&", "||"}.Contains(t.S) Then op = If(t.S = "+" OrElse t.S = "-", t.S, "&")
                    Case 5 : If t.T = "o"c AndAlso (t.S = "*" OrElse t.S = "/") Then op = t.S
                    Case 6 : If IsO("^") Then op = "^"
                End Select
                If op Is Nothing Then Return l
                _i += 1
                l = New MdxNode With {.K = "BIN", .S = op, .P = t.P, .A = New List(Of MdxNode) From {l, Bin(lv + 1)}}
            Loop
        End Function

        Private Function Postfix() As MdxNode
            Dim n As MdxNode = Primary()
            While IsO(".")
                _i += 1
                Dim t As Tok = Pk()
                If t.T = "w"c AndAlso Methods.Contains(t.S) Then
                    _i += 1
                    Dim d As New MdxNode With {.K = "DOT", .S = t.S.ToUpperInvariant(), .P = t.P}
                    d.A.Add(n)
                    If IsO("(") Then d.A.AddRange(Args())
                    n = d
                ElseIf n.K = "PATH" AndAlso (t.T = "b"c OrElse t.T = "k"c OrElse t.T = "w"c OrElse t.T = "n"c) Then
                    _i += 1
                    n.A.Add(Seg(t))
                Else
                    Throw Err("a name or a supported property/function expected after '.'")
                End If
            End While
            Return n
        End Function

        Private Function Seg(ByVal t As Tok) As MdxNode
            Return New MdxNode With {.K = "SEG", .S = t.S, .Q = t.T <> "w"c, .V = If(t.T = "k"c, "&", Nothing), .P = t.P}
        End Function

        Private Function Primary() As MdxNode
            Dim t As Tok = Pk()
            Select Case t.T
                Case "n"c
                    _i += 1
                    Return New MdxNode With {.K = "NUM", .V = Double.Parse(t.S, Inv), .P = t.P}
                Case "s"c, "q"c
                    _i += 1
                    Return New MdxNode With {.K = "STR", .S = t.S, .P = t.P}
                Case "b"c, "k"c
                    _i += 1
                    Return New MdxNode With {.K = "PATH", .P = t.P, .A = New List(Of MdxNode) From {Seg(t)}}
                Case "w"c
                    If IsO("(", 1) Then
                        If Not Funcs.Contains(t.S) Then Throw Err("the function " & t.S & " is not supported")
                        _i += 1
                        Dim n As New MdxNode With {.K = "CALL", .S = t.S.ToUpperInvariant(), .P = t.P}
                        n.A.AddRange(Args())
                        Return n
                    End If
                    If Keywords.Contains(t.S) Then Throw Err("an expression expected")
                    _i += 1
                    If Same(t.S, "NULL") Then Return New MdxNode With {.K = "NULL", .P = t.P}
                    Return New MdxNode With {.K = "PATH", .P = t.P, .A = New List(Of MdxNode) From {Seg(t)}}
                Case "o"c
                    If TakeO("{") Then
                        Dim n As New MdxNode With {.K = "SET", .P = t.P}
                        If Not IsO("}") Then
                            Do : n.A.Add(Expr()) : Loop While TakeO(",")
                        End If
                        Need("}")
                        Return n
                    End If
                    If TakeO("(") Then
                        Dim n As New MdxNode With {.K = "TUPLE", .P = t.P}
                        Do : n.A.Add(Expr()) : Loop While TakeO(",")
                        Need(")")
                        Return If(n.A.Count = 1, n.A(0), n)
                    End If
            End Select
            Throw Err("an expression expected")
        End Function

        Private Function Args() As List(Of MdxNode)
            Dim r As New List(Of MdxNode)
            Need("(")
            If TakeO(")") Then Return r
            Do
                r.Add(If(IsO(",") OrElse IsO(")"), New MdxNode With {.K = "EMPTY", .P = Pk().P}, Expr()))
            Loop While TakeO(",")
            Need(")")
            Return r
        End Function
    End Class

End Namespace
