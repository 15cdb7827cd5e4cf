' Stand-in for the OLAP server and its client libraries (ADODB and ADOMD), written from how this program calls
' them. This file holds the MDX lexer and parser: SELECT (WITH MEMBER/SET, NON EMPTY axes, WHERE, CELL
' PROPERTIES), DRILLTHROUGH and UPDATE CUBE. Anything outside the subset is a syntax error naming its position.

Namespace ADODB

    ''' <summary>
    ''' An expression node. Kind is NUM, STR, NULL, EMPTY (an omitted argument), PATH (Args = SEG nodes, Flag =
    ''' bracketed, Value = "&amp;" for a key), SET, TUPLE, CALL (Text = function), DOT (Text = method, Args(0) = object,
    ''' then its arguments), BIN (Text = operator), UN (Text = operator), RANGE. Source is the source of a parsed expression.
    ''' </summary>
    Friend Class MdxNode
        Public Kind, Text, Source As String, Value As Object, Flag As Boolean, Pos As Integer
        Public Args As New List(Of MdxNode)
    End Class

    Friend Class MdxStatement
        Public Kind, Cube As String, Where As MdxNode, MaxRows As Integer = Integer.MaxValue
        Public Defs As New List(Of MdxNode)      ' Kind MEMBER or SET: Args(0) name, Args(1) expression, Value solve order, Text format string
        Public Axes As New List(Of MdxNode)      ' Args(0) set, Value axis number, Flag non empty
        Public Updates As New List(Of MdxNode)   ' Args(0) tuple, Args(1) value, Text allocation
    End Class

    Friend Class MdxParser
        Private Structure Token
            Public Kind As Char, Text As String, Pos As Integer   ' Kind: w word, b [name], k &[key], n number, s "string", q 'string', o operator, e end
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

        Private ReadOnly _src As String, _t As New List(Of Token)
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
            If p.Peek().Kind <> "e"c Then Throw p.Err("unexpected text")
            n.Source = src
            Return n
        End Function

        Private Function CharAt(ByVal i As Integer) As Char
            Return If(i < _src.Length, _src(i), ControlChars.NullChar)
        End Function

        Private Sub Lex()
            Dim s As String = _src, i As Integer = 0
            While i < s.Length
                Dim c As Char = s(i), st As Integer = i
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf (c = "-"c AndAlso CharAt(i + 1) = "-"c) OrElse (c = "/"c AndAlso CharAt(i + 1) = "/"c) Then
                    While i < s.Length AndAlso s(i) <> ControlChars.Lf : i += 1 : End While
                ElseIf c = "/"c AndAlso CharAt(i + 1) = "*"c Then
                    Dim j As Integer = s.IndexOf("*/", i + 2, StringComparison.Ordinal)
                    i = If(j < 0, s.Length, j + 2)
                ElseIf c = "["c OrElse (c = "&"c AndAlso CharAt(i + 1) = "["c) OrElse c = """"c OrElse c = "'"c Then
                    Dim close As Char = If(c = """"c OrElse c = "'"c, c, "]"c), sb As New Text.StringBuilder
                    i += If(c = "&"c, 2, 1)
                    Do
                        If i >= s.Length Then _i = _t.Count : Throw OlapError("Syntax error: unterminated " & If(close = "]"c, "name", "string") & " starting at position " & (st + 1) & ".")
                        If s(i) = close AndAlso CharAt(i + 1) = close Then
                            sb.Append(close) : i += 2
                        ElseIf s(i) = close Then
                            i += 1 : Exit Do
                        Else
                            sb.Append(s(i)) : i += 1
                        End If
                    Loop
                    Add(If(c = "["c, "b"c, If(c = "&"c, "k"c, If(c = """"c, "s"c, "q"c))), sb.ToString(), st)
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso Char.IsDigit(CharAt(i + 1))) Then
                    While Char.IsDigit(CharAt(i)) : i += 1 : End While
                    If CharAt(i) = "."c AndAlso Char.IsDigit(CharAt(i + 1)) Then
                        i += 1
                        While Char.IsDigit(CharAt(i)) : i += 1 : End While
                    End If
                    If (CharAt(i) = "e"c OrElse CharAt(i) = "E"c) AndAlso (Char.IsDigit(CharAt(i + 1)) OrElse ((CharAt(i + 1) = "-"c OrElse CharAt(i + 1) = "+"c) AndAlso Char.IsDigit(CharAt(i + 2)))) Then
                        i += 2
                        While Char.IsDigit(CharAt(i)) : i += 1 : End While
                    End If
                    Add("n"c, s.Substring(st, i - st), st)
                ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "$"c Then
                    While Char.IsLetterOrDigit(CharAt(i)) OrElse CharAt(i) = "_"c OrElse CharAt(i) = "$"c : i += 1 : End While
                    Add("w"c, s.Substring(st, i - st), st)
                ElseIf {"<>", "<=", ">=", "||"}.Contains(c & CharAt(i + 1)) Then
                    Add("o"c, c & CharAt(i + 1), st) : i += 2
                ElseIf "+-*/^=<>,.(){}:&".IndexOf(c) >= 0 Then
                    Add("o"c, c, st) : i += 1
                Else
                    Throw OlapError("Syntax error: unexpected character '" & c & "' at position " & (i + 1) & ".")
                End If
            End While
            Add("e"c, "", s.Length)
        End Sub

        Private Sub Add(ByVal t As Char, ByVal s As String, ByVal p As Integer)
            _t.Add(New Token With {.Kind = t, .Text = s, .Pos = p})
        End Sub

        Private Function Peek(Optional ByVal k As Integer = 0) As Token
            Return _t(Math.Min(_i + k, _t.Count - 1))
        End Function
        Private Function IsWord(ByVal w As String, Optional ByVal k As Integer = 0) As Boolean
            Return Peek(k).Kind = "w"c AndAlso Same(Peek(k).Text, w)
        End Function
        Private Function IsOp(ByVal o As String, Optional ByVal k As Integer = 0) As Boolean
            Return Peek(k).Kind = "o"c AndAlso Peek(k).Text = o
        End Function
        Private Function Take() As Token
            Dim t As Token = Peek()
            _i = Math.Min(_i + 1, _t.Count - 1)
            Return t
        End Function
        Private Function TakeOp(ByVal o As String) As Boolean
            If Not IsOp(o) Then Return False
            _i += 1
            Return True
        End Function
        Private Sub Need(ByVal o As String)
            If Not TakeOp(o) Then Throw Err("'" & o & "' expected")
        End Sub
        Private Sub NeedWord(ByVal w As String)
            If Not IsWord(w) Then Throw Err(w & " expected")
            _i += 1
        End Sub
        Private Function Err(ByVal msg As String) As Exception
            Dim t As Token = Peek()
            Dim near As String = If(t.Kind = "e"c, "the end of the statement", "'" & _src.Substring(t.Pos, Math.Min(30, _src.Length - t.Pos)) & "'")
            Return OlapError("Syntax error: " & msg & " at position " & (t.Pos + 1) & ", near " & near & ".")
        End Function

        Private Function Statement() As MdxStatement
            Dim st As New MdxStatement
            If IsWord("DRILLTHROUGH") Then
                _i += 1
                st.Kind = "DRILLTHROUGH"
                While IsWord("MAXROWS") OrElse IsWord("FIRSTROWSET")
                    Dim w As String = Take().Text
                    If Peek().Kind <> "n"c Then Throw Err("a number expected")
                    If Same(w, "MAXROWS") Then st.MaxRows = CInt(Take().Text) Else Take()
                End While
                SelectBody(st)
            ElseIf IsWord("UPDATE") Then
                _i += 1
                If IsWord("CUBE") Then _i += 1
                st.Kind = "UPDATE"
                st.Cube = Name()
                NeedWord("SET")
                Do
                    Dim u As New MdxNode With {.Kind = "SET", .Pos = Peek().Pos, .Text = "USE_EQUAL_ALLOCATION"}
                    Dim target As MdxNode = Bin(4)
                    If target.Kind = "DOT" AndAlso target.Text = "VALUE" Then target = target.Args(0)
                    u.Args.Add(target)
                    Need("=")
                    u.Args.Add(Bin(4))
                    If Peek().Kind = "w"c AndAlso Peek().Text.StartsWith("USE_", StringComparison.OrdinalIgnoreCase) Then u.Text = Take().Text.ToUpperInvariant()
                    If IsWord("BY") Then Throw Err("weighted allocation is not supported")
                    st.Updates.Add(u)
                Loop While TakeOp(",")
            Else
                st.Kind = "SELECT"
                SelectBody(st)
            End If
            If Peek().Kind <> "e"c Then Throw Err("unexpected text")
            Return st
        End Function

        Private Sub SelectBody(ByVal st As MdxStatement)
            If IsWord("WITH") Then
                _i += 1
                While IsWord("MEMBER") OrElse IsWord("SET")
                    Dim d As New MdxNode With {.Kind = Take().Text.ToUpperInvariant(), .Value = 0}
                    d.Args.Add(Postfix())
                    If d.Args(0).Kind <> "PATH" Then Throw Err("a name expected before AS")
                    NeedWord("AS")
                    d.Args.Add(If(Peek().Kind = "q"c, ParseExpression(Take().Text), Expr()))
                    While TakeOp(",")
                        Dim p As Token = Take()
                        If p.Kind <> "w"c Then Throw Err("a property name expected")
                        Need("=")
                        Dim neg As Boolean = TakeOp("-")
                        Dim v As Token = Take()
                        If Same(p.Text, "SOLVE_ORDER") Then
                            If v.Kind <> "n"c Then Throw Err("a number expected")
                            d.Value = CInt(Double.Parse(v.Text, Inv)) * If(neg, -1, 1)
                        ElseIf Same(p.Text, "FORMAT_STRING") Then
                            d.Text = v.Text
                        End If
                    End While
                    st.Defs.Add(d)
                End While
            End If
            NeedWord("SELECT")
            If Not IsWord("FROM") Then
                Do
                    Dim ax As New MdxNode With {.Kind = "AXIS", .Pos = Peek().Pos}
                    If IsWord("NON") AndAlso IsWord("EMPTY", 1) Then
                        _i += 2
                        ax.Flag = True
                    End If
                    ax.Args.Add(Expr())
                    If IsWord("DIMENSION") AndAlso IsWord("PROPERTIES", 1) Then
                        _i += 2
                        Do : Postfix() : Loop While TakeOp(",")
                    End If
                    NeedWord("ON")
                    If IsWord("AXIS") Then
                        _i += 1
                        Need("(")
                        If Peek().Kind <> "n"c Then Throw Err("an axis number expected")
                        ax.Value = CInt(Take().Text)
                        Need(")")
                    ElseIf Peek().Kind = "n"c Then
                        ax.Value = CInt(Take().Text)
                    Else
                        ax.Value = Array.FindIndex({"COLUMNS", "ROWS", "PAGES", "SECTIONS", "CHAPTERS"}, Function(w) IsWord(w))
                        If CInt(ax.Value) < 0 Then Throw Err("an axis name expected")
                        _i += 1
                    End If
                    st.Axes.Add(ax)
                Loop While TakeOp(",")
            End If
            NeedWord("FROM")
            st.Cube = Name()
            If IsWord("WHERE") Then
                _i += 1
                st.Where = Expr()
            End If
            If IsWord("CELL") AndAlso IsWord("PROPERTIES", 1) Then
                _i += 2
                Do : Take() : Loop While TakeOp(",")
            End If
        End Sub

        Private Function Name() As String
            If Peek().Kind <> "b"c AndAlso Peek().Kind <> "w"c Then Throw Err("a cube name expected")
            Return Take().Text
        End Function

        Friend Function Expr() As MdxNode
            Return Bin(0)
        End Function

        ''' <summary>Levels: 0 OR XOR, 1 AND, 2 NOT, 3 comparisons and IS, 4 + - &amp;, 5 * /, 6 ^, 7 unary sign, 8 range.</summary>
        Private Function Bin(ByVal lv As Integer) As MdxNode
            Dim p As Integer = Peek().Pos
            Select Case lv
                Case 2
                    If Not IsWord("NOT") Then Return Bin(3)
                    _i += 1
                    Return New MdxNode With {.Kind = "UN", .Text = "NOT", .Pos = p, .Args = New List(Of MdxNode) From {Bin(2)}}
                Case 7
                    If TakeOp("+") Then Return Bin(7)
                    If Not TakeOp("-") Then Return Bin(8)
                    Return New MdxNode With {.Kind = "UN", .Text = "-", .Pos = p, .Args = New List(Of MdxNode) From {Bin(7)}}
                Case 8
                    Dim r As MdxNode = Postfix()
                    If Not TakeOp(":") Then Return r
                    Return New MdxNode With {.Kind = "RANGE", .Pos = p, .Args = New List(Of MdxNode) From {r, Postfix()}}
            End Select
            Dim l As MdxNode = Bin(lv + 1)
            Do
                Dim t As Token = Peek(), op As String = Nothing
                Select Case lv
                    Case 0 : If IsWord("OR") OrElse IsWord("XOR") Then op = t.Text.ToUpperInvariant()
                    Case 1 : If IsWord("AND") Then op = "AND"
                    Case 3
                        If t.Kind = "o"c AndAlso {"=", "<>", "<", ">", "<=", ">="}.Contains(t.Text) Then op = t.Text
                        If IsWord("IS") Then op = "IS"
                    Case 4 : If t.Kind = "o"c AndAlso {"+", "-", "&", "||"}.Contains(t.Text) Then op = If(t.Text = "+" OrElse t.Text = "-", t.Text, "&")
                    Case 5 : If t.Kind = "o"c AndAlso (t.Text = "*" OrElse t.Text = "/") Then op = t.Text
                    Case 6 : If IsOp("^") Then op = "^"
                End Select
                If op Is Nothing Then Return l
                _i += 1
                l = New MdxNode With {.Kind = "BIN", .Text = op, .Pos = t.Pos, .Args = New List(Of MdxNode) From {l, Bin(lv + 1)}}
            Loop
        End Function

        Private Function Postfix() As MdxNode
            Dim n As MdxNode = Primary()
            While IsOp(".")
                _i += 1
                Dim t As Token = Peek()
                If t.Kind = "w"c AndAlso Methods.Contains(t.Text) Then
                    _i += 1
                    Dim d As New MdxNode With {.Kind = "DOT", .Text = t.Text.ToUpperInvariant(), .Pos = t.Pos}
                    d.Args.Add(n)
                    If IsOp("(") Then d.Args.AddRange(Args())
                    n = d
                ElseIf n.Kind = "PATH" AndAlso (t.Kind = "b"c OrElse t.Kind = "k"c OrElse t.Kind = "w"c OrElse t.Kind = "n"c) Then
                    _i += 1
                    n.Args.Add(Seg(t))
                Else
                    Throw Err("a name or a supported property/function expected after '.'")
                End If
            End While
            Return n
        End Function

        Private Function Seg(ByVal t As Token) As MdxNode
            Return New MdxNode With {.Kind = "SEG", .Text = t.Text, .Flag = t.Kind <> "w"c, .Value = If(t.Kind = "k"c, "&", Nothing), .Pos = t.Pos}
        End Function

        Private Function Primary() As MdxNode
            Dim t As Token = Peek()
            Select Case t.Kind
                Case "n"c
                    _i += 1
                    Return New MdxNode With {.Kind = "NUM", .Value = Double.Parse(t.Text, Inv), .Pos = t.Pos}
                Case "s"c, "q"c
                    _i += 1
                    Return New MdxNode With {.Kind = "STR", .Text = t.Text, .Pos = t.Pos}
                Case "b"c, "k"c
                    _i += 1
                    Return New MdxNode With {.Kind = "PATH", .Pos = t.Pos, .Args = New List(Of MdxNode) From {Seg(t)}}
                Case "w"c
                    If IsOp("(", 1) Then
                        If Not Funcs.Contains(t.Text) Then Throw Err("the function " & t.Text & " is not supported")
                        _i += 1
                        Dim n As New MdxNode With {.Kind = "CALL", .Text = t.Text.ToUpperInvariant(), .Pos = t.Pos}
                        n.Args.AddRange(Args())
                        Return n
                    End If
                    If Keywords.Contains(t.Text) Then Throw Err("an expression expected")
                    _i += 1
                    If Same(t.Text, "NULL") Then Return New MdxNode With {.Kind = "NULL", .Pos = t.Pos}
                    Return New MdxNode With {.Kind = "PATH", .Pos = t.Pos, .Args = New List(Of MdxNode) From {Seg(t)}}
                Case "o"c
                    If TakeOp("{") Then
                        Dim n As New MdxNode With {.Kind = "SET", .Pos = t.Pos}
                        If Not IsOp("}") Then
                            Do : n.Args.Add(Expr()) : Loop While TakeOp(",")
                        End If
                        Need("}")
                        Return n
                    End If
                    If TakeOp("(") Then
                        Dim n As New MdxNode With {.Kind = "TUPLE", .Pos = t.Pos}
                        Do : n.Args.Add(Expr()) : Loop While TakeOp(",")
                        Need(")")
                        Return If(n.Args.Count = 1, n.Args(0), n)
                    End If
            End Select
            Throw Err("an expression expected")
        End Function

        Private Function Args() As List(Of MdxNode)
            Dim r As New List(Of MdxNode)
            Need("(")
            If TakeOp(")") Then Return r
            Do
                r.Add(If(IsOp(",") OrElse IsOp(")"), New MdxNode With {.Kind = "EMPTY", .Pos = Peek().Pos}, Expr()))
            Loop While TakeOp(",")
            Need(")")
            Return r
        End Function
    End Class

End Namespace
