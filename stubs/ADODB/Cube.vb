' Stand-in for the OLAP server and its client libraries (ADODB and ADOMD), written from how this program calls
' them. This file holds the cube model: the XML cube file loader, the mapping of server names to cube files,
' and the schema rowsets that Connection.OpenSchema serves.
Imports System.Globalization
Imports System.IO

Namespace ADODB

    Friend Module OlapUtil
        Friend ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Friend Function Same(ByVal a As String, ByVal b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>The error a failed server call raises: a COM exception carrying the server's message.</summary>
        Friend Function OlapError(ByVal message As String) As Exception
            Return New System.Runtime.InteropServices.COMException(message, &H80004005)
        End Function

        Friend Function Bracket(ByVal name As String) As String
            Return "[" & name.Replace("]", "]]") & "]"
        End Function

        ''' <summary>The dot-separated parts of a name with one pair of brackets stripped from each, lower case.</summary>
        Friend Function NameParts(ByVal s As String) As List(Of String)
            Dim parts As New List(Of String), cur As New Text.StringBuilder, i As Integer = 0
            While i < s.Length
                If s(i) = "["c Then
                    i += 1
                    While i < s.Length
                        If s(i) = "]"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "]"c Then
                            cur.Append("]"c) : i += 2
                        ElseIf s(i) = "]"c Then
                            Exit While
                        Else
                            cur.Append(s(i)) : i += 1
                        End If
                    End While
                ElseIf s(i) = "."c Then
                    parts.Add(cur.ToString().Trim().ToLowerInvariant()) : cur.Clear()
                Else
                    cur.Append(s(i))
                End If
                i += 1
            End While
            parts.Add(cur.ToString().Trim().ToLowerInvariant())
            parts.RemoveAll(Function(p) p = "")
            If parts.Count = 2 AndAlso parts(0) = parts(1) Then parts.RemoveAt(1)
            Return parts
        End Function
    End Module

    ''' <summary>A writeback cell: one leaf ordinal per dimension (index 0, Measures, unused) and a value added to a measure column.</summary>
    Friend Class Delta
        Public Cube As OlapCube, Leaf As Integer(), Col As Integer, Value As Double
    End Class

    Friend Class OlapCatalog
        Public Name, Description As String
        Public Cubes As New List(Of OlapCube)
    End Class

    Friend Class OlapLevel
        Public Dimension As OlapDim, Name As String, Number As Integer
        Public Props As New List(Of String())   ' name, type
        Public ReadOnly Property UniqueName As String
            Get
                Return Dimension.UniqueName & "." & Bracket(Name)
            End Get
        End Property
        Public Function Members() As List(Of OlapMember)
            Return Dimension.All.FindAll(Function(m) m.Level = Number)
        End Function
    End Class

    Friend Class OlapDim
        Public Name, UniqueName, Kind As String, Index As Integer, HasAll As Boolean
        Public Levels As New List(Of OlapLevel)
        Public Roots As New List(Of OlapMember), All As New List(Of OlapMember)     ' All: every stored member in hierarchy order
        Public ByKey As New Dictionary(Of String, OlapMember)(StringComparer.OrdinalIgnoreCase)
        Public DefaultMember As OlapMember, NLeaves As Integer
        Public ReadOnly Property IsMeasures As Boolean
            Get
                Return Index = 0
            End Get
        End Property
        Public Function Level(ByVal name As String) As OlapLevel
            Return Levels.Find(Function(l) Same(l.Name, name))
        End Function
        ''' <summary>Members by name, upper levels first.</summary>
        Public Function Named(ByVal name As String) As IEnumerable(Of OlapMember)
            Return All.Where(Function(m) Same(m.Name, name)).OrderBy(Function(m) m.Level)
        End Function
    End Class

    Friend Class OlapMember
        Private Shared _ids As Integer
        Public Id As Integer = NewId()
        Public Dimension As OlapDim, Parent As OlapMember, Children As New List(Of OlapMember)
        Public Name, Caption, Key, UniqueName As String
        Public Level, Lo, Hi As Integer, Col As Integer = -1
        Public Path As Integer()                              ' sibling positions from the top: the hierarchy order
        Public Props As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Agg, Fmt As String                             ' measures, and the format of calculated members
        Public IsCalc As Boolean, Expr As MdxNode, Solve As Integer
        Public VTItems As List(Of OlapMember), VTOf As OlapMember           ' a VisualTotals member and the member it shows

        Public Shared Function NewId() As Integer
            Return Threading.Interlocked.Increment(_ids)
        End Function
        Public Function Base() As OlapMember
            Return If(VTOf, Me)
        End Function
        Public Function Copy() As OlapMember
            Return CType(MemberwiseClone(), OlapMember)
        End Function
        Public ReadOnly Property MemberType As Integer
            Get
                If IsCalc Then Return 4
                If Dimension.IsMeasures Then Return 3
                Return If(Dimension.HasAll AndAlso Level = 0, 2, 1)
            End Get
        End Property
        Public ReadOnly Property LevelInfo As OlapLevel
            Get
                Return Dimension.Levels(Math.Min(Level, Dimension.Levels.Count - 1))
            End Get
        End Property
        Public Function IsAncestorOf(ByVal m As OlapMember) As Boolean
            Dim p As OlapMember = m.Base().Parent
            While p IsNot Nothing
                If p Is Base() Then Return True
                p = p.Parent
            End While
            Return False
        End Function
        ''' <summary>The member and its ancestors, top first.</summary>
        Public Function Chain() As List(Of OlapMember)
            Dim r As New List(Of OlapMember), p As OlapMember = Base()
            While p IsNot Nothing
                r.Insert(0, p) : p = p.Parent
            End While
            Return r
        End Function

        Public Shared Function NewCalc(ByVal d As OlapDim, ByVal parent As OlapMember, ByVal name As String, ByVal expr As MdxNode, ByVal solve As Integer, ByVal fmt As String, ByVal n As Integer) As OlapMember
            Dim m As New OlapMember With {.Dimension = d, .Parent = parent, .Name = name, .Caption = name, .Key = name, .IsCalc = True, .Expr = expr, .Solve = solve, .Fmt = fmt}
            m.Level = If(parent Is Nothing, 0, parent.Level + 1)
            m.UniqueName = If(parent Is Nothing, d.UniqueName, parent.UniqueName) & "." & Bracket(name)
            m.Path = If(parent Is Nothing, New Integer() {}, parent.Path).Concat({100000 + n}).ToArray()
            Return m
        End Function
    End Class

    Friend Class OlapCube
        Public Name, Catalog As String, Drill, Write As Boolean
        Public Dims As New List(Of OlapDim)                   ' Dims(0) is Measures
        Public Calcs As New List(Of OlapMember)
        Public Sets As New List(Of String())                  ' name, dimension, expression
        Public Actions As New List(Of String())               ' name, type, coordinate, coordinate type, caption, content
        Public Leaf As Integer()(), Vals As Double()(), NFacts As Integer
        Public Deltas As New List(Of Delta)

        Public Function FindDim(ByVal name As String) As OlapDim
            Return Dims.Find(Function(d) Same(d.Name, name))
        End Function

        Public Sub New(ByVal x As XmlElement, ByVal catalog As String)
            Name = x.GetAttribute("name")
            Me.Catalog = catalog
            Drill = x.GetAttribute("drillthrough") <> "false"
            Write = x.GetAttribute("writeback") = "true"
            Dim ms As New OlapDim With {.Name = "Measures", .UniqueName = "[Measures]", .Kind = "measure"}
            ms.Levels.Add(New OlapLevel With {.Dimension = ms, .Name = "MeasuresLevel"})
            Dims.Add(ms)
            For Each dx As XmlElement In x.SelectNodes("Dimension")
                Dims.Add(LoadDim(dx))
            Next
            Dim fx As XmlElement = CType(x.SelectSingleNode("Facts"), XmlElement)
            Dim cols As String() = If(fx Is Nothing, New String() {}, fx.GetAttribute("measures").Split(","c).Select(Function(s) s.Trim()).ToArray())
            For Each mx As XmlElement In x.SelectNodes("Measures/Measure")
                Dim m As New OlapMember With {.Dimension = ms, .Name = mx.GetAttribute("name"), .Agg = If(mx.GetAttribute("aggregator"), "sum").ToLowerInvariant(), .Fmt = mx.GetAttribute("formatString")}
                If m.Agg = "" Then m.Agg = "sum"
                m.Caption = m.Name : m.Key = m.Name : m.UniqueName = "[Measures]." & Bracket(m.Name)
                m.Col = Array.IndexOf(cols, mx.GetAttribute("column"))
                If m.Col < 0 AndAlso m.Agg <> "count" Then Throw OlapError("The measure '" & m.Name & "' names no fact column.")
                m.Path = {ms.Roots.Count}
                ms.Roots.Add(m) : ms.All.Add(m)
            Next
            If ms.Roots.Count = 0 Then Throw OlapError("The cube '" & Name & "' has no measures.")
            ms.DefaultMember = If(ms.Roots.Find(Function(m) Same(m.Name, x.GetAttribute("defaultMeasure"))), ms.Roots(0))
            For Each cx As XmlElement In x.SelectNodes("CalculatedMember")
                Dim d As OlapDim = FindDim(cx.GetAttribute("dimension"))
                Dim parent As OlapMember = If(cx.GetAttribute("parent") = "", Nothing, d.All.Find(Function(m) Same(m.UniqueName, cx.GetAttribute("parent"))))
                Dim so As Integer = 0
                Integer.TryParse(cx.GetAttribute("solveOrder"), so)
                Calcs.Add(OlapMember.NewCalc(d, parent, cx.GetAttribute("name"), MdxParser.ParseExpression(cx.GetAttribute("expression")), so, cx.GetAttribute("formatString"), Calcs.Count))
            Next
            For Each sx As XmlElement In x.SelectNodes("NamedSet")
                Sets.Add({sx.GetAttribute("name"), sx.GetAttribute("dimension"), sx.GetAttribute("expression")})
            Next
            For Each ax As XmlElement In x.SelectNodes("Action")
                Actions.Add({ax.GetAttribute("name"), ax.GetAttribute("type"), ax.GetAttribute("coordinate"), ax.GetAttribute("coordinateType"), ax.GetAttribute("caption"), ax.GetAttribute("content")})
            Next
            LoadFacts(fx, cols)
        End Sub

        Private Function LoadDim(ByVal x As XmlElement) As OlapDim
            Dim d As New OlapDim With {.Name = x.GetAttribute("name"), .Kind = x.GetAttribute("type"), .Index = Dims.Count}
            d.UniqueName = Bracket(d.Name)
            Dim allName As String = x.GetAttribute("allMember")
            d.HasAll = allName <> ""
            If d.HasAll Then d.Levels.Add(New OlapLevel With {.Dimension = d, .Name = "(All)"})
            For Each lx As XmlElement In x.SelectNodes("Level")
                Dim l As New OlapLevel With {.Dimension = d, .Name = lx.GetAttribute("name"), .Number = d.Levels.Count}
                For Each px As XmlElement In lx.SelectNodes("Property")
                    l.Props.Add({px.GetAttribute("name"), px.GetAttribute("type")})
                Next
                d.Levels.Add(l)
            Next
            Dim top As OlapMember = Nothing
            If d.HasAll Then
                top = New OlapMember With {.Dimension = d, .Name = allName, .Caption = allName, .Key = allName, .UniqueName = d.UniqueName & "." & Bracket(allName)}
                d.Roots.Add(top)
            End If
            For Each mx As XmlElement In x.SelectNodes("M")
                Dim m As OlapMember = LoadMember(d, mx, top)
                If top Is Nothing Then d.Roots.Add(m) Else top.Children.Add(m)
            Next
            Dim leaf As Integer = 0
            For i As Integer = 0 To d.Roots.Count - 1
                Number(d, d.Roots(i), {i}, leaf)
            Next
            d.NLeaves = leaf
            If d.Roots.Count = 0 Then Throw OlapError("The dimension '" & d.Name & "' has no members.")
            d.DefaultMember = d.Roots(0)
            Return d
        End Function

        Private Function LoadMember(ByVal d As OlapDim, ByVal x As XmlElement, ByVal parent As OlapMember) As OlapMember
            Dim m As New OlapMember With {.Dimension = d, .Parent = parent, .Name = x.GetAttribute("name"), .Level = If(parent Is Nothing, 0, parent.Level + 1)}
            m.Caption = If(x.HasAttribute("caption"), x.GetAttribute("caption"), m.Name)
            m.Key = If(x.HasAttribute("key"), x.GetAttribute("key"), m.Name)
            m.UniqueName = If(parent Is Nothing, d.UniqueName, parent.UniqueName) & "." & Bracket(m.Name)
            If m.Level >= d.Levels.Count Then Throw OlapError("The member '" & m.UniqueName & "' is deeper than the levels of its dimension.")
            For Each p As String() In d.Levels(m.Level).Props
                Dim v As String = x.GetAttribute(p(0).Replace(" ", "_"))
                Dim px As XmlElement = CType(x.SelectSingleNode("P[@name=""" & p(0) & """]"), XmlElement)
                If px IsNot Nothing Then v = px.GetAttribute("value")
                If v = "" Then Continue For
                Select Case p(1)
                    Case "int", "double", "number" : m.Props(p(0)) = Double.Parse(v, Inv)
                    Case Else : m.Props(p(0)) = v
                End Select
            Next
            For Each cx As XmlElement In x.SelectNodes("M")
                m.Children.Add(LoadMember(d, cx, m))
            Next
            Return m
        End Function

        ''' <summary>Hierarchy order, paths and leaf ranges: every member covers the leaf ordinals Lo..Hi.</summary>
        Private Sub Number(ByVal d As OlapDim, ByVal m As OlapMember, ByVal path As Integer(), ByRef leaf As Integer)
            m.Path = path
            d.All.Add(m)
            If Not d.ByKey.ContainsKey(m.Key) Then d.ByKey(m.Key) = m
            m.Lo = leaf
            If m.Children.Count = 0 Then leaf += 1
            For i As Integer = 0 To m.Children.Count - 1
                Number(d, m.Children(i), path.Concat({i}).ToArray(), leaf)
            Next
            m.Hi = leaf - 1
        End Sub

        ''' <summary>Fact rows: one leaf key per dimension named in the dimensions attribute, then the measure columns.</summary>
        Private Sub LoadFacts(ByVal fx As XmlElement, ByVal cols As String())
            Dim rows As New List(Of String())
            Dim dimOrder As New List(Of OlapDim)
            If fx IsNot Nothing Then
                Dim sep As String = If(fx.GetAttribute("separator") = "", ";", fx.GetAttribute("separator"))
                For Each n As String In fx.GetAttribute("dimensions").Split(","c)
                    Dim d As OlapDim = FindDim(n.Trim())
                    If d Is Nothing OrElse d.IsMeasures Then Throw OlapError("The fact table names an unknown dimension '" & n & "'.")
                    dimOrder.Add(d)
                Next
                For Each line As String In fx.InnerText.Split({ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
                    If line.Trim() <> "" Then rows.Add(line.Trim().Split({sep}, StringSplitOptions.None))
                Next
            End If
            If dimOrder.Count <> Dims.Count - 1 Then Throw OlapError("The fact table of cube '" & Name & "' must name every dimension.")
            NFacts = rows.Count
            Leaf = New Integer(Dims.Count - 1)() {}
            Vals = New Double(cols.Length - 1)() {}
            For Each d As OlapDim In dimOrder
                Leaf(d.Index) = New Integer(NFacts - 1) {}
            Next
            For c As Integer = 0 To cols.Length - 1
                Vals(c) = New Double(NFacts - 1) {}
            Next
            For r As Integer = 0 To NFacts - 1
                If rows(r).Length <> dimOrder.Count + cols.Length Then Throw OlapError("Fact row " & (r + 1) & " has " & rows(r).Length & " fields.")
                For i As Integer = 0 To dimOrder.Count - 1
                    Dim m As OlapMember = Nothing
                    If Not dimOrder(i).ByKey.TryGetValue(rows(r)(i).Trim(), m) OrElse m.Children.Count > 0 Then Throw OlapError("Fact row " & (r + 1) & ": '" & rows(r)(i) & "' is no leaf of " & dimOrder(i).Name & ".")
                    Leaf(dimOrder(i).Index)(r) = m.Lo
                Next
                For c As Integer = 0 To cols.Length - 1
                    Vals(c)(r) = Double.Parse(rows(r)(dimOrder.Count + c), Inv)
                Next
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Finds the cube files a connection's Data Source or Location names: an existing file path (a local cube),
    ''' else a server name (or the host of an http URL) looked up in the environment variable BRINOLIN_OLAP_SERVERS
    ''' ("name=path;name2=path2") and then in OlapServers.config next to this assembly (lines "name=path"). A path
    ''' is a cube file or a folder of *.cub / *.xml files. Without a mapping, localhost, 127.0.0.1 and this machine's
    ''' name serve SampleCube/Sample.cub shipped beside the assembly.
    ''' </summary>
    Friend Module CubeFiles
        Private ReadOnly Cache As New Dictionary(Of String, KeyValuePair(Of Date, List(Of OlapCatalog)))

        Friend Function Connect(ByVal server As String) As List(Of OlapCatalog)
            If server = "" Then Throw OlapError("No server or cube file is named in the connection string.")
            Dim files As List(Of String) = Resolve(server)
            Dim cats As New List(Of OlapCatalog)
            For Each f As String In files
                cats.AddRange(Load(f))
            Next
            Return cats
        End Function

        Private Function Here() As String
            Return Path.GetDirectoryName(New Uri(GetType(CubeFiles).Assembly.CodeBase).LocalPath)
        End Function

        Private Function Resolve(ByVal server As String) As List(Of String)
            Dim p As String = server.Replace("\"c, Path.DirectorySeparatorChar).Replace("/"c, Path.DirectorySeparatorChar)
            Dim looksLikeFile As Boolean = p.EndsWith(".cub", StringComparison.OrdinalIgnoreCase) OrElse p.EndsWith(".xml", StringComparison.OrdinalIgnoreCase)
            For Each b As String In {"", AppDomain.CurrentDomain.BaseDirectory, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..")}
                If looksLikeFile AndAlso File.Exists(Path.Combine(b, p)) Then Return New List(Of String) From {Path.GetFullPath(Path.Combine(b, p))}
            Next
            If looksLikeFile Then Throw OlapError("The local cube file '" & server & "' cannot be found.")
            Dim name As String = server
            If server.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then name = New Uri(server).Host
            Dim target As String = Nothing
            Dim entries As New List(Of String)(If(Environment.GetEnvironmentVariable("BRINOLIN_OLAP_SERVERS"), "").Split(";"c))
            Dim cfg As String = Path.Combine(Here(), "OlapServers.config")
            If File.Exists(cfg) Then entries.AddRange(File.ReadAllLines(cfg))
            For Each e As String In entries
                Dim i As Integer = e.IndexOf("="c)
                If i > 0 AndAlso (Same(e.Substring(0, i).Trim(), name) OrElse Same(e.Substring(0, i).Trim(), server)) Then target = e.Substring(i + 1).Trim() : Exit For
            Next
            If target Is Nothing AndAlso (Same(name, "localhost") OrElse name = "127.0.0.1" OrElse name = "." OrElse Same(name, Environment.MachineName)) Then
                target = Path.Combine(Here(), "SampleCube", "Sample.cub")
            End If
            If target Is Nothing Then Throw OlapError("Cannot connect to the server '" & server & "'. The server does not exist or is not mapped to cube files (BRINOLIN_OLAP_SERVERS).")
            If Directory.Exists(target) Then
                Dim r As List(Of String) = Directory.GetFiles(target).Where(Function(f) f.EndsWith(".cub", StringComparison.OrdinalIgnoreCase) OrElse f.EndsWith(".xml", StringComparison.OrdinalIgnoreCase)).OrderBy(Function(f) f).ToList()
                If r.Count > 0 Then Return r
            ElseIf File.Exists(target) Then
                Return New List(Of String) From {target}
            End If
            Throw OlapError("Cannot connect to the server '" & server & "': no cube file at '" & target & "'.")
        End Function

        ''' <summary>Each file is read once and shared by all connections (with its writeback) until it changes.</summary>
        Private Function Load(ByVal file As String) As List(Of OlapCatalog)
            SyncLock Cache
                Dim t As Date = IO.File.GetLastWriteTimeUtc(file)
                Dim e As KeyValuePair(Of Date, List(Of OlapCatalog)) = Nothing
                If Cache.TryGetValue(file, e) AndAlso e.Key = t Then Return e.Value
                Dim doc As New XmlDocument
                Try
                    doc.Load(file)
                Catch ex As XmlException
                    Throw OlapError("The cube file '" & file & "' cannot be read: " & ex.Message)
                End Try
                Dim cats As New List(Of OlapCatalog)
                For Each cx As XmlElement In doc.DocumentElement.SelectNodes("Catalog")
                    Dim c As New OlapCatalog With {.Name = cx.GetAttribute("name"), .Description = cx.GetAttribute("description")}
                    For Each x As XmlElement In cx.SelectNodes("Cube")
                        c.Cubes.Add(New OlapCube(x, c.Name))
                    Next
                    cats.Add(c)
                Next
                Cache(file) = New KeyValuePair(Of Date, List(Of OlapCatalog))(t, cats)
                Return cats
            End SyncLock
        End Function
    End Module

    ''' <summary>The schema rowsets, with their restrictions matched leniently (any case, brackets optional).</summary>
    Friend Module SchemaRowsets
        Friend Function Open(ByVal cats As List(Of OlapCatalog), ByVal schema As SchemaEnum, ByVal r As Object()) As Recordset
            Dim cols As String(), restr As String(), rows As New List(Of Object())
            Dim cubes As New List(Of OlapCube)
            For Each c As OlapCatalog In cats
                cubes.AddRange(c.Cubes)
            Next
            Select Case schema
                Case SchemaEnum.adSchemaCatalogs
                    cols = {"CATALOG_NAME", "DESCRIPTION", "ROLES", "DATE_MODIFIED"}
                    restr = {"CATALOG_NAME"}
                    For Each c As OlapCatalog In cats
                        rows.Add({c.Name, c.Description, Nothing, Nothing})
                    Next
                Case SchemaEnum.adSchemaCubes
                    cols = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "CUBE_TYPE", "CUBE_GUID", "CREATED_ON", "LAST_SCHEMA_UPDATE", "SCHEMA_UPDATED_BY", "LAST_DATA_UPDATE", "DATA_UPDATED_BY", "DESCRIPTION", "IS_DRILLTHROUGH_ENABLED", "IS_LINKABLE", "IS_WRITE_ENABLED", "IS_SQL_ENABLED"}
                    restr = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME"}
                    For Each c As OlapCube In cubes
                        rows.Add({c.Catalog, Nothing, c.Name, "CUBE", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, c.Drill, False, c.Write, False})
                    Next
                Case SchemaEnum.adSchemaDimensions
                    cols = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "DIMENSION_NAME", "DIMENSION_UNIQUE_NAME", "DIMENSION_GUID", "DIMENSION_CAPTION", "DIMENSION_ORDINAL", "DIMENSION_TYPE", "DIMENSION_CARDINALITY", "DEFAULT_HIERARCHY", "DESCRIPTION", "IS_VIRTUAL", "IS_READWRITE", "DIMENSION_UNIQUE_SETTINGS", "DIMENSION_MASTER_UNIQUE_NAME", "DIMENSION_IS_VISIBLE"}
                    restr = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "DIMENSION_NAME", "DIMENSION_UNIQUE_NAME"}
                    For Each c As OlapCube In cubes
                        For Each d As OlapDim In c.Dims
                            rows.Add({c.Catalog, Nothing, c.Name, d.Name, d.UniqueName, Nothing, d.Name, d.Index + 1, DimType(d), d.All.Count, d.UniqueName, Nothing, False, c.Write AndAlso Not d.IsMeasures, 1, Nothing, True})
                        Next
                    Next
                Case SchemaEnum.adSchemaHierarchies
                    cols = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "DIMENSION_UNIQUE_NAME", "HIERARCHY_NAME", "HIERARCHY_UNIQUE_NAME", "HIERARCHY_GUID", "HIERARCHY_CAPTION", "DIMENSION_TYPE", "HIERARCHY_CARDINALITY", "DEFAULT_MEMBER", "ALL_MEMBER", "DESCRIPTION", "STRUCTURE", "IS_VIRTUAL", "IS_READWRITE", "DIMENSION_UNIQUE_SETTINGS", "DIMENSION_IS_VISIBLE", "HIERARCHY_ORDINAL", "DIMENSION_IS_SHARED"}
                    restr = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "DIMENSION_UNIQUE_NAME", "HIERARCHY_NAME", "HIERARCHY_UNIQUE_NAME"}
                    For Each c As OlapCube In cubes
                        For Each d As OlapDim In c.Dims
                            rows.Add({c.Catalog, Nothing, c.Name, d.UniqueName, Nothing, d.UniqueName, Nothing, d.Name, DimType(d), d.All.Count, d.DefaultMember.UniqueName, If(d.HasAll, d.Roots(0).UniqueName, Nothing), Nothing, 0, False, c.Write AndAlso Not d.IsMeasures, 1, True, 1, True})
                        Next
                    Next
                Case SchemaEnum.adSchemaLevels
                    cols = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "DIMENSION_UNIQUE_NAME", "HIERARCHY_UNIQUE_NAME", "LEVEL_NAME", "LEVEL_UNIQUE_NAME", "LEVEL_GUID", "LEVEL_CAPTION", "LEVEL_NUMBER", "LEVEL_CARDINALITY", "LEVEL_TYPE", "DESCRIPTION", "CUSTOM_ROLLUP_SETTINGS", "LEVEL_UNIQUE_SETTINGS", "LEVEL_IS_VISIBLE"}
                    restr = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "DIMENSION_UNIQUE_NAME", "HIERARCHY_UNIQUE_NAME", "LEVEL_NAME", "LEVEL_UNIQUE_NAME"}
                    For Each c As OlapCube In cubes
                        For Each d As OlapDim In c.Dims
                            For Each l As OlapLevel In d.Levels
                                rows.Add({c.Catalog, Nothing, c.Name, d.UniqueName, d.UniqueName, l.Name, l.UniqueName, Nothing, l.Name, l.Number, l.Members().Count, If(d.HasAll AndAlso l.Number = 0, 1, 0), Nothing, 0, 0, True})
                            Next
                        Next
                    Next
                Case SchemaEnum.adSchemaMembers
                    cols = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "DIMENSION_UNIQUE_NAME", "HIERARCHY_UNIQUE_NAME", "LEVEL_UNIQUE_NAME", "LEVEL_NUMBER", "MEMBER_ORDINAL", "MEMBER_NAME", "MEMBER_UNIQUE_NAME", "MEMBER_TYPE", "MEMBER_GUID", "MEMBER_CAPTION", "CHILDREN_CARDINALITY", "PARENT_LEVEL", "PARENT_UNIQUE_NAME", "PARENT_COUNT", "DESCRIPTION", "EXPRESSION"}
                    restr = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "DIMENSION_UNIQUE_NAME", "HIERARCHY_UNIQUE_NAME", "LEVEL_UNIQUE_NAME", "LEVEL_NUMBER", "MEMBER_NAME", "MEMBER_UNIQUE_NAME", "MEMBER_CAPTION", "MEMBER_TYPE"}
                    Dim uname As String = If(r.Length > 8 AndAlso TypeOf r(8) Is String AndAlso CStr(r(8)) <> "", CStr(r(8)), Nothing)
                    Dim op As Integer = If(r.Length > 11 AndAlso r(11) IsNot Nothing AndAlso Not IsDBNull(r(11)), CInt(r(11)), 8)
                    For Each c As OlapCube In cubes
                        If Not Passes(r, 0, c.Catalog) OrElse Not Passes(r, 2, c.Name) Then Continue For
                        For Each d As OlapDim In c.Dims
                            If Not Passes(r, 3, d.UniqueName) Then Continue For
                            Dim list As IEnumerable(Of OlapMember) = d.All.Concat(c.Calcs.Where(Function(m) m.Dimension Is d))
                            If uname IsNot Nothing Then
                                Dim m As OlapMember = TryCast(New MdxQuery(c, Nothing).Resolve(uname), OlapMember)
                                If m Is Nothing OrElse m.Dimension IsNot d Then Continue For
                                list = TreeOp(m, op)
                            End If
                            For Each m As OlapMember In list
                                rows.Add({c.Catalog, Nothing, c.Name, d.UniqueName, d.UniqueName, m.LevelInfo.UniqueName, m.Level, m.Path.Last(), m.Name, m.UniqueName, m.MemberType, Nothing, m.Caption, m.Children.Count, If(m.Parent Is Nothing, Nothing, CType(m.Parent.Level, Object)), If(m.Parent Is Nothing, Nothing, m.Parent.UniqueName), If(m.Parent Is Nothing, 0, 1), Nothing, If(m.IsCalc, m.Expr.Source, Nothing)})
                            Next
                        Next
                    Next
                    If uname IsNot Nothing Then r = r.Take(8).ToArray()
                Case SchemaEnum.adSchemaProperties
                    cols = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "DIMENSION_UNIQUE_NAME", "HIERARCHY_UNIQUE_NAME", "LEVEL_UNIQUE_NAME", "MEMBER_UNIQUE_NAME", "PROPERTY_TYPE", "PROPERTY_NAME", "PROPERTY_CAPTION", "DATA_TYPE", "CHARACTER_MAXIMUM_LENGTH", "CHARACTER_OCTET_LENGTH", "NUMERIC_PRECISION", "NUMERIC_SCALE", "DESCRIPTION"}
                    restr = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "DIMENSION_UNIQUE_NAME", "HIERARCHY_UNIQUE_NAME", "LEVEL_UNIQUE_NAME", "MEMBER_UNIQUE_NAME", "PROPERTY_TYPE", "PROPERTY_NAME"}
                    For Each c As OlapCube In cubes
                        For Each d As OlapDim In c.Dims
                            For Each l As OlapLevel In d.Levels
                                For Each p As String() In l.Props
                                    Dim num As Boolean = p(1) = "int" OrElse p(1) = "double" OrElse p(1) = "number"
                                    rows.Add({c.Catalog, Nothing, c.Name, d.UniqueName, d.UniqueName, l.UniqueName, Nothing, 1, p(0), p(0), If(num, 5, 130), If(num, Nothing, CType(255, Object)), Nothing, Nothing, Nothing, Nothing})
                                Next
                            Next
                        Next
                    Next
                Case SchemaEnum.adSchemaSets
                    cols = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "SET_NAME", "SCOPE", "DESCRIPTION", "EXPRESSION", "DIMENSIONS"}
                    restr = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "SET_NAME", "SCOPE"}
                    For Each c As OlapCube In cubes
                        For Each s As String() In c.Sets
                            rows.Add({c.Catalog, Nothing, c.Name, s(0), 1, Nothing, s(2), s(1)})
                        Next
                    Next
                Case SchemaEnum.adSchemaActions
                    cols = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "ACTION_NAME", "ACTION_TYPE", "COORDINATE", "COORDINATE_TYPE", "ACTION_CAPTION", "DESCRIPTION", "CONTENT", "APPLICATION", "INVOCATION"}
                    restr = {"CATALOG_NAME", "SCHEMA_NAME", "CUBE_NAME", "ACTION_NAME"}
                    For Each c As OlapCube In cubes
                        For Each a As String() In c.Actions
                            rows.Add({c.Catalog, Nothing, c.Name, a(0), a(1), a(2), a(3), a(4), Nothing, a(5), Nothing, 1})
                        Next
                    Next
                Case Else
                    Throw OlapError("The schema rowset " & schema.ToString() & " is not supported.")
            End Select
            Dim keep As List(Of Object()) = rows.FindAll(Function(row) Enumerable.Range(0, Math.Min(r.Length, restr.Length)).All(Function(i) Passes(r, i, row(Array.IndexOf(cols, restr(i))), restr(i) = "LEVEL_UNIQUE_NAME")))
            Return New Recordset(cols, keep)
        End Function

        Private Function DimType(ByVal d As OlapDim) As Integer
            Return If(d.IsMeasures, 2, If(d.Kind = "time", 1, 3))
        End Function

        ''' <summary>Nothing, DBNull and "" restrict nothing. A level restriction may name only the level, e.g. [Store Name].</summary>
        Private Function Passes(ByVal r As Object(), ByVal i As Integer, ByVal value As Object, Optional ByVal suffix As Boolean = False) As Boolean
            If i >= r.Length OrElse r(i) Is Nothing OrElse IsDBNull(r(i)) OrElse CStr(r(i)) = "" Then Return True
            If value Is Nothing Then Return False
            Dim a As List(Of String) = NameParts(CStr(r(i))), b As List(Of String) = NameParts(Convert.ToString(value, Inv))
            If suffix AndAlso a.Count < b.Count Then b = b.Skip(b.Count - a.Count).ToList()
            Return a.SequenceEqual(b)
        End Function

        ''' <summary>MDTREEOP bits: 1 children, 2 siblings, 4 parent, 8 self, 16 descendants, 32 ancestors.</summary>
        Private Function TreeOp(ByVal m As OlapMember, ByVal op As Integer) As List(Of OlapMember)
            Dim r As New List(Of OlapMember)
            If (op And 32) <> 0 Then r.AddRange(m.Chain().Take(m.Chain().Count - 1))
            If (op And 4) <> 0 AndAlso m.Parent IsNot Nothing Then r.Add(m.Parent)
            If (op And 2) <> 0 Then r.AddRange(If(m.Parent Is Nothing, m.Dimension.Roots, m.Parent.Children).Where(Function(s) s IsNot m))
            If (op And 8) <> 0 Then r.Add(m)
            If (op And 1) <> 0 Then r.AddRange(m.Children)
            If (op And 16) <> 0 Then r.AddRange(m.Dimension.All.Where(Function(x) m.IsAncestorOf(x)))
            Return r.Distinct().ToList()
        End Function
    End Module

End Namespace
