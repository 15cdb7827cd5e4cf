' Turns the cube layout held in an OLAPData object into MDX query text and runs it through ADO and
' ADOMD, returning cellsets or strings. GETOLAPData and GetMDX assemble a full query in a fixed
' order: a WITH part holding slicer aggregation members, formulas, client named sets, the
' percentage measure and property measures, then the column and row axes from GetAxisMDX, then
' FROM, the WHERE tuple and optional cell properties. GetCalculatedMemberSlicerMDX must run before
' GetSlicerMDX, because the WHERE tuple names the [Aggregation] members that only the WITH part
' defines, and it can also add or remove DefaultMember entries in the shared dimension lists.
' Smaller helpers send one-off queries for children, parents, levels, searches, counts and named
' sets, and each opens its own connection through GetConnection. Any text placed inside a
' single-quoted WITH body first passes through AdjustSingleQuot. Every method rethrows a failure
' as a new Exception that wraps the original as InnerException.
Imports ADODB
Imports System.Data
Imports System.Data.OleDb
Imports ADOMD
Imports System.Collections
Imports Brinolin.GUI.Helper
Imports Brinolin.OLAP.Constants.OLAPConstants
Imports Brinolin.OLAP.Constants.Constant
Imports Brinolin.OLAP.Data.OLAPData.PercentageCalculation
Partial Public Class MDXBuilder

    ''' <summary>
    ''' Runs a one-axis query on the given expression and returns the unique name of its member only
    ''' when exactly one position comes back; zero or several positions give an empty string. The
    ''' argument is pasted inside braces unchanged, so it must already be valid MDX, e.g.
    ''' "[Time].[2004]" gives SELECT {[Time].[2004]} on axis(0) from [Cube].
    ''' </summary>
    Public Shared Function GetUniqueName(ByVal od As Data.OLAPData, ByVal uniqueName As String) As String
        Try
            Dim sb As New System.Text.StringBuilder
            Dim cs As ADOMD.Cellset

            Dim u As String = String.Empty

            sb.Append("SELECT {")
            sb.Append(uniqueName)
            sb.Append("} on axis(0) from ")
            sb.Append("[" + od.Cube + "]")
            cs = GetCellSet(od, sb.ToString)
            If cs.Axes(0).Positions.Count = 1 Then
                u = cs.Axes(0).Positions(0).Members(0).UniqueName
            End If

            Return u
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Runs the full layout query with calculated members requested and collects the distinct level
    ''' names of every member found on the column axis and then the row axis. The query is expected
    ''' to return a row axis as well, since Axes(1) is read directly.
    ''' </summary>
    Public Shared Function GetLevels(ByVal od As Data.OLAPData) As ArrayList
        Try
            Dim levels As New ArrayList
            Dim cs As ADOMD.Cellset
            cs = GETOLAPData(od, True)
            Dim pos As ADOMD.Position
            Dim mem As ADOMD.Member

            For Each pos In cs.Axes(0).Positions
                For Each mem In pos.Members
                    Dim l As String
                    l = mem.LevelName
                    ' The Contains check keeps the first occurrence only, so positions whose
                    ' members lie on levels Year, Quarter, Year give the list Year, Quarter, in
                    ' first-seen order with columns ahead of rows.
                    If levels.Contains(l) = False Then
                        levels.Add(l)
                    End If
                Next
            Next

            For Each pos In cs.Axes(1).Positions
                For Each mem In pos.Members
                    Dim l As String
                    l = mem.LevelName
                    If levels.Contains(l) = False Then
                        levels.Add(l)
                    End If
                Next
            Next

            Return levels
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function


    ''' <summary>
    ''' Wraps the caller's set expression in a query-scoped WITH SET called name and selects that
    ''' set on axis 0, so the caller can list the members an arbitrary set expression resolves to.
    ''' </summary>
    Public Shared Function GetNamedSet(ByVal od As OLAPData, ByVal name As String, ByVal mdx As String) As ADOMD.Cellset
        Try

            Dim sb As New System.Text.StringBuilder

            sb.Append("WITH SET ")
            sb.Append("[" + name + "]")
            sb.Append(" AS '")
            ' The set body sits between single quotes, so any quote inside it has to be doubled or
            ' the WITH clause would end early.
            sb.Append(AdjustSingleQuot(mdx))
            sb.Append("' ")
            sb.Append("SELECT ")
            sb.Append("[" + name + "] on axis(0) from ")
            sb.Append("[" + od.Cube + "]")
            Dim cs As ADOMD.Cellset
            cs = GetCellSet(od, sb.ToString)
            Return cs

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' Same as the other overload, but the set body is the combined selection of the first
    ''' dimension container in the list; the parameter order (name first) is what lets the two
    ''' overloads coexist. Here the set name is also wrapped in braces on the axis.
    ''' </summary>
    Public Shared Function GetNamedSet(ByVal name As String, ByVal od As OLAPData) As ADOMD.Cellset
        Try

            Dim sb As New System.Text.StringBuilder

            sb.Append("WITH SET ")
            sb.Append("[" + name + "]")
            sb.Append(" AS '")
            sb.Append(AdjustSingleQuot(CType(od.DimensionList(0), DimensionContainer).MDXList.GetSet))
            sb.Append("' ")
            sb.Append("SELECT ")
            sb.Append("{[" + name + "]} on axis(0) from ")
            sb.Append("[" + od.Cube + "]")
            Dim cs As ADOMD.Cellset
            cs = GetCellSet(od, sb.ToString)
            Return cs

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' Selects the MDX Intersect of two set expressions on axis 0; both are inserted as raw text.
    ''' With nonEmpty set, NON EMPTY drops positions whose cells are all empty.
    ''' </summary>
    Public Shared Function GetInterSect(ByVal od As Data.OLAPData, ByVal set1 As String, ByVal set2 As String, ByVal nonEmpty As Boolean) As ADOMD.Cellset
        Dim cs As New CellsetClass
        Dim sb As New System.Text.StringBuilder
        Try
            Dim conn As ADODB.Connection
            conn = GetConnection(od)
            sb.Append(" SELECT ")
            If nonEmpty Then
                sb.Append(" NON EMPTY ")
            End If
            sb.Append(" {InterSect(")
            sb.Append(set1)
            sb.Append(",")
            sb.Append(set2)
            sb.Append(")} ")
            sb.Append("on axis(0) FROM ")
            sb.Append("[" + od.Cube + "]")
            cs.Open(sb.ToString, conn)
            Return cs
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Finds members of one level whose named member property matches text, by building FILTER over
    ''' the level's AllMembers. The search mode's enum name is written straight in as the MDX
    ''' function, so Left, Right and InStr must match those function names. With mode Left, property
    ''' "Color" and text "Ab" the filter becomes
    ''' Left([Product].CurrentMember.Properties("Color"),LEN("Ab"))="Ab"; Right compares the
    ''' rightmost characters the same way, and InStr keeps members where the position is above zero.
    ''' </summary>
    Public Shared Function SearchForPropertyValues(ByVal od As OLAPData, _
    ByVal dimension As String, ByVal hierarchy As String, ByVal level As String, _
    ByVal [property] As String, ByVal text As String, ByVal searchMode As Brinolin.OLAP.Constants.Constant.SearchMode)
        Dim cs As New CellsetClass
        Dim sb As New System.Text.StringBuilder
        Try
            Dim conn As ADODB.Connection
            conn = GetConnection(od)
            ' Quotes are stripped before the text goes inside "..." literals, so the search text
            ' cannot close the literal; a Nothing text is not cleaned.
            If Not text Is Nothing Then
                ClearDisallowedCharacters(text)
            End If
            sb.Append("SELECT FILTER({[")
            sb.Append(dimension)
            sb.Append("].")
            If hierarchy.Length <> 0 Then
                sb.Append("[" + hierarchy + "].")
            End If
            ' The hierarchy part is optional, but the level name always follows, giving
            ' [Dim].[Hier].[Level].AllMembers or [Dim].[Level].AllMembers.
            sb.Append("[" + level + "].AllMembers},")
            sb.Append(searchMode.ToString)
            sb.Append("([")
            sb.Append(dimension)
            sb.Append("].CurrentMember.Properties(""" + [property] + """),")
            Select Case searchMode
                Case SearchMode.Left, SearchMode.Right
                    sb.Append("LEN(")
                    sb.Append("""" + text + """")
                    sb.Append("))=")
                    sb.Append("""" + text + """")
                    sb.Append(") ")
                Case SearchMode.InStr
                    sb.Append("""" + text + """")
                    sb.Append(")>0) ")
            End Select
            sb.Append("on axis(0) FROM ")
            sb.Append("[" + od.Cube + "]")
            cs.Open(sb.ToString, conn)
            conn.Close()
            Return cs
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Removes every single and double quote from text in place (ByRef), so the value can be
    ''' embedded in a "..." MDX literal. For example, O'Neil "x" becomes ONeil x. A Nothing argument
    ''' ends in a wrapped exception.
    ''' </summary>
    Public Shared Sub ClearDisallowedCharacters(ByRef text As String)
        Try
            text = text.Replace("'", "")
            text = text.Replace("""", "")
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Searches the member names of a whole dimension or hierarchy with the same FILTER pattern as
    ''' the property search, but it tests CurrentMember.Name and works across all levels. The
    ''' function has no declared return type, so it returns Object.
    ''' </summary>
    Public Shared Function SearchForMembers(ByVal od As OLAPData, ByVal dimension As String, ByVal hierarchy As String, _
    ByVal text As String, ByVal searchMode As Brinolin.OLAP.Constants.Constant.SearchMode)
        Dim cs As New CellsetClass
        Dim sb As New System.Text.StringBuilder
        Try
            Dim conn As ADODB.Connection
            conn = GetConnection(od)
            ClearDisallowedCharacters(text)

            ' After quote stripping, empty text makes the function return Nothing, e.g. for input
            ' '' ; callers must handle Nothing rather than an empty cellset.
            If text.Length = 0 Then
                Exit Function
            End If

            sb.Append("SELECT FILTER({[")
            sb.Append(dimension)
            sb.Append("].")
            If hierarchy.Length <> 0 Then
                sb.Append("[" + hierarchy + "].")
            End If

            sb.Append("AllMembers},")
            sb.Append(searchMode.ToString)
            sb.Append("([")
            sb.Append(dimension + "].")
            ' Here CurrentMember is also qualified by the hierarchy, so the name test refers to
            ' the same hierarchy that the FILTER set is built from.
            If hierarchy.Length <> 0 Then
                sb.Append("[" + hierarchy + "].")
            End If
            sb.Append("CurrentMember.Name,")
            Select Case searchMode
                Case SearchMode.Left, SearchMode.Right
                    sb.Append("LEN(")
                    sb.Append("""" + text + """")
                    sb.Append("))=")
                    sb.Append("""" + text + """")
                    sb.Append(") ")
                Case SearchMode.InStr
                    sb.Append("""" + text + """")
                    sb.Append(")>0) ")
            End Select
            sb.Append("on axis(0) FROM ")

            sb.Append("[" + od.Cube + "]")
            cs.Open(sb.ToString, conn)
            Return cs
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Lists every member of one level, given by zero-based number, with calculated members added
    ''' through AddCalculatedMembers. For dimension Time, no hierarchy and level 2 the axis becomes
    ''' {AddCalculatedMembers({[Time].Levels(2).AllMembers})}.
    ''' </summary>
    Public Shared Function GetMembersInLevel(ByVal od As Data.OLAPData, _
    ByVal dimension As String, ByVal hierarchy As String, ByVal level As Integer) As ADOMD.Cellset
        Dim cs As New CellsetClass
        Dim sb As New System.Text.StringBuilder
        Try
            Dim conn As ADODB.Connection
            conn = GetConnection(od)
            sb.Append("SELECT {AddCalculatedMembers({[")
            sb.Append(dimension)
            sb.Append("]")
            If hierarchy.Length <> 0 Then
                sb.Append(".[" + hierarchy + "]")
            End If
            sb.Append(".Levels(")
            sb.Append(level.ToString)
            sb.Append(").AllMembers})} ")
            sb.Append("on axis(0) from ")
            sb.Append("[" + od.Cube + "]")
            cs.Open(sb.ToString, conn)
            Return cs
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds the connection string from the connection settings and database held by the OLAPData
    ''' object.
    ''' </summary>
    Public Shared Function GetConnectionString(ByVal od As Data.OLAPData) As String
        Try
            Return GetConnectionString(od.Conn, od.Database)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Picks the string format by connection type. Server uses the stored provider with Windows
    ''' integrated security, a Location and an Initial Catalog. Local cube and HTTP both use MSOLAP
    ''' with fixed timeout and cache options, with the file or the URL as Data Source. HTTP adds a
    ''' User ID only when integrated security is off. The ConnectionString type passes the stored
    ''' string through unchanged. initialCatalog is used only for the Server type, and any other
    ''' type gives an empty string.
    ''' </summary>
    Public Shared Function GetConnectionString(ByVal conn As Connection, ByVal initialCatalog As String) As String
        Dim sb As New System.Text.StringBuilder
        Try
            If conn.ConnType = Brinolin.OLAP.Data.Connection.ConnectionType.Server Then
                sb.Append("Provider=" + conn.Provider + ";Integrated Security=SSPI;")
                sb.Append("Persist Security Info=False;Location=")
                sb.Append(conn.Server + ";Initial Catalog=" + initialCatalog)
            ElseIf conn.ConnType = Brinolin.OLAP.Data.Connection.ConnectionType.LocalCube Then
                sb.Append("Provider=MSOLAP;Connect Timeout=30;Client Cache Size=25;Auto ")
                sb.Append("Synch Period=1000;Safety Options=2;Data Source=")
                sb.Append(conn.LocalCube + ";")
            ElseIf conn.ConnType = Brinolin.OLAP.Data.Connection.ConnectionType.HTTP Then
                sb.Append("Provider=MSOLAP;Connect Timeout=30;Client Cache Size=25;Auto ")
                sb.Append("Synch Period=1000;Safety Options=2;Data Source=")
                sb.Append(conn.Url + ";")
                If conn.IntegratedSecurity = False Then
                    sb.Append("User ID=" + conn.UserName + ";")
                End If
            ElseIf conn.ConnType = Brinolin.OLAP.Data.Connection.ConnectionType.ConnectionString Then
                sb.Append(conn.ConnectionString)
            End If
            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Opens a fresh ADODB connection for every query; -1 is ADO's adConnectUnspecified, the
    ''' default synchronous open. The caller owns the connection and can reach it later through the
    ''' cellset's ActiveConnection, which GetNamedSetMemberCount uses to close it.
    ''' </summary>
    Private Shared Function GetConnection(ByVal od As OLAPData) As ADODB.Connection
        Try
            Dim conn As New ADODB.Connection
            Dim connString As String
            connString = GetConnectionString(od)
            conn.Open(connString.ToString, , , -1)
            Return conn
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Unions the members of each level from levelFrom to levelTo inclusive. For Time, levels 1 to
    ''' 2, the axis becomes {[Time].Levels(1).Members,[Time].Levels(2).Members}. Unlike the
    ''' single-level overload it uses Members without AddCalculatedMembers, so calculated members
    ''' are not listed.
    ''' </summary>
    Public Shared Function GetMembersInLevel(ByVal od As Data.OLAPData, _
 ByVal dimension As String, ByVal hierarchy As String, ByVal levelFrom As Integer, ByVal levelTo As Integer)
        Dim cs As New CellsetClass
        Dim sb As New System.Text.StringBuilder
        Try
            Dim conn As ADODB.Connection
            conn = GetConnection(od)
            sb.Append("SELECT {")
            Dim x As Int32
            For x = levelFrom To levelTo
                sb.Append("[")
                sb.Append(dimension)
                sb.Append("]")
                If hierarchy.Length <> 0 Then
                    sb.Append(".[" + hierarchy + "]")
                End If
                sb.Append(".Levels(")
                sb.Append(x.ToString)
                sb.Append(").Members,")
            Next
            ' Drops the comma written after the last level before the set is closed.
            sb = sb.Remove(sb.Length - 1, 1)
            sb.Append("} ")
            sb.Append("on axis(0) from ")
            sb.Append("[" + od.Cube + "]")
            cs.Open(sb.ToString, conn)
            Return cs

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Lists the children of the given member, plus any calculated members at that position,
    ''' through AddCalculatedMembers; UniqueName is inserted as raw MDX.
    ''' </summary>
    Public Shared Function GetChildren(ByVal od As Data.OLAPData, ByVal UniqueName As String) As ADOMD.Cellset
        Dim cs As New CellsetClass
        Dim sb As New System.Text.StringBuilder
        Try
            Dim conn As ADODB.Connection
            conn = GetConnection(od)
            sb.Append("SELECT {AddCalculatedMembers({")
            sb.Append(UniqueName)
            sb.Append(".Children})} ")
            sb.Append("on axis(0) FROM ")
            sb.Append("[" + od.Cube + "]")
            cs.Open(sb.ToString, conn)
            Return cs
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Builds the WHERE tuple from the slicer dimensions. A non-Measures slicer needing aggregation
    ''' (several selections, one selection that is not the default member, more than one named-set
    ''' member, or any number formatting or divide option) is represented by its [Aggregation]
    ''' member from the WITH part. Otherwise its single selection is written inline. Measures and
    ''' the percentage measure are added afterwards. For example, Time with one selection of
    ''' {[Time].[2004]} and Store holding only [Store].DefaultMember give " WHERE
    ''' ([Time].[Aggregation],[Store].DefaultMember)".
    ''' </summary>
    Private Shared Function GetSlicerMDX(ByVal olapData As OLAPData) As String
        Dim namedSetCount As Int32
        ' Kept from the first loop for the measure taken into the slicer after it.
        Dim measuresNamedSetCount As Int32
        Try

            Dim sb As New System.Text.StringBuilder
            Dim [dim] As Brinolin.OLAP.Data.DimensionContainer
            Dim mdxSet As Brinolin.OLAP.Data.MDXSet
            Dim exists As Boolean = False
            Dim addDefaultMember As Boolean = False
            Dim dl As ArrayList = olapData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Slicer)
            ' The clause is opened when there are slicer dimensions, or when a percentage measure
            ' exists that no axis shows, because that measure then has to sit in the slicer.
            If dl.Count <> 0 Or (olapData.PercentageCalc <> OLAPData.PercentageCalculation.None And Not olapData.ExistsMeasureAsAxis) Then
                sb.Append(" WHERE (")
            End If
            For Each [dim] In dl
                namedSetCount = GetNamedSetMemberCount(olapData, [dim].Dimension, [dim].Hierarchy, NamedSet.NamedSetLocation.Client)
                If [dim].Dimension = "Measures" Then measuresNamedSetCount = namedSetCount
                addDefaultMember = False
                ' Dimensions with neither selections nor client named-set members add nothing to
                ' the tuple and are left at the cube's default.
                If [dim].MDXList.Count <> 0 Or namedSetCount <> 0 Then
                    exists = True
                    If [dim].MDXList.Count = 1 Then
                        mdxSet = [dim].MDXList.Item(0)
                        If mdxSet.DrillAction <> DrillAction.DefaultMember Then
                            addDefaultMember = True
                        End If
                    Else
                        addDefaultMember = True
                    End If
                    If addDefaultMember = False Then
                        If namedSetCount > 1 Then
                            addDefaultMember = True
                        End If
                    End If

                    ' Decimals, divide-by and custom formats are attached to the [Aggregation]
                    ' member's definition, so any of them forces that member even for a single
                    ' plain selection.
                    If olapData.NoOfDecimals <> -1 Or olapData.DivideByEnabled Or olapData.CustomFormattingEnabled Then
                        addDefaultMember = True
                    End If

                    ' Measures never receive an [Aggregation] member here; they are handled in the
                    ' loop below.
                    If [dim].Dimension <> "Measures" And addDefaultMember = True Then
                        sb.Append("[" & [dim].Dimension + "].")
                        If [dim].Hierarchy.Length <> 0 Then
                            sb.Append("[" + [dim].Hierarchy + "].")
                        End If
                        sb.Append("[Aggregation],")
                    ElseIf [dim].Dimension <> "Measures" And addDefaultMember = False Then
                        If [dim].MDXList.Count <> 0 Then
                            ' The single selection is used as a tuple element, so its set braces
                            ' must go.
                            sb.Append(CType([dim].MDXList.Item(0), MDXSet).MDX)
                            ' Replace works on the whole builder, not only the selection just
                            ' appended; every brace written so far is removed, e.g.
                            ' {[Store].[USA]} becomes [Store].[USA].
                            sb = sb.Replace("{", String.Empty)
                            sb = sb.Replace("}", String.Empty)
                            sb.Append(",")
                        ElseIf namedSetCount = 1 Then
                            Dim ns As String = GetNamedSetSet(olapData, [dim].Dimension, [dim].Hierarchy)
                            If ns.Length <> 0 Then
                                sb.Append(ns)
                                sb.Append(",")
                            End If
                        End If
                    End If
                End If
            Next
            ' A tuple can hold only one member of the Measures dimension, so a selected measure is
            ' written only when no percentage measure will take that place. Only the first
            ' selection, or the first member of a matching named set, is used.
            If olapData.PercentageCalc = Brinolin.OLAP.Data.OLAPData.PercentageCalculation.None Then
                For Each [dim] In dl
                    If [dim].Dimension = "Measures" Then
                        If [dim].MDXList.Count <> 0 Then
                            exists = True
                            mdxSet = [dim].MDXList.Item(0)
                            sb.Append(mdxSet.MDX & ",")
                            Exit For
                        ElseIf measuresNamedSetCount <> 0 Then
                            Dim ns As String = GetNamedSetSetFirstMember(olapData, [dim].Dimension, [dim].Hierarchy)
                            sb.Append(ns & ",")
                        End If
                    End If
                Next
            End If


            ' The percentage measure from GetPercentageCalc goes into the slicer when no Measures
            ' dimension is on an axis to carry it.
            If olapData.PercentageCalc <> OLAPData.PercentageCalculation.None And Not olapData.ExistsMeasureAsAxis Then
                Dim percUniqueName As String
                percUniqueName = olapData.GetPercentageUniqeName(olapData)
                sb.Append("[Measures].[" + percUniqueName + "]")
                sb.Append(",")
            End If

            ' Replaces the trailing comma of the last element with the closing parenthesis.
            If exists Or (olapData.PercentageCalc <> OLAPData.PercentageCalculation.None And Not olapData.ExistsMeasureAsAxis) Then
                sb.Remove(sb.Length - 1, 1)
                sb.Append(")")
            End If
            ' When the clause was opened but nothing was added, for example slicer dimensions all
            ' without selections, the bare " WHERE (" is dropped and no WHERE is returned.
            If sb.ToString = " WHERE (" Then
                sb = New System.Text.StringBuilder
            End If
            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Removes the DefaultMember placeholder set from one dimension's selection list, matching it
    ''' by the exact text GetCalculatedMemberSlicerMDX writes for it. The hierarchy decides which of
    ''' the two texts is looked for; a dimension not in the list is ignored.
    ''' </summary>
    Private Shared Sub RemoveDefaultMembers(ByVal od As OLAPData, ByVal dimension As String, ByVal hierarchy As String)
        Try
            Dim [dim] As DimensionContainer
            [dim] = od.DimensionList.GetDimension(dimension, hierarchy)
            If Not [dim] Is Nothing Then
                If hierarchy.Length <> 0 Then
                    If [dim].MDXList.ExistsSet("[" + [dim].Dimension + "].[" + [dim].Hierarchy + "].DefaultMember") = True Then
                        [dim].MDXList.RemoveSet("[" + [dim].Dimension + "].[" + [dim].Hierarchy + "].DefaultMember")
                    End If

                Else
                    If [dim].MDXList.ExistsSet("[" + [dim].Dimension + "].DefaultMember") = True Then
                        [dim].MDXList.RemoveSet("[" + [dim].Dimension + "].DefaultMember")
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the cellset of one named set looked up by name. A client-located set exists only in
    ''' this program, so it is defined in a WITH SET before being selected; any other location is
    ''' selected by name alone and must already exist in the cube.
    ''' </summary>
    Public Shared Function GetNamedSetCellSet(ByVal namedSet As String, ByVal od As OLAPData) As Cellset
        Dim cs As Cellset
        Dim sb As New System.Text.StringBuilder
        Try
            Dim ns As NamedSet
            ns = od.NamedSetList.Find(namedSet)
            If ns.Location = Brinolin.OLAP.Data.NamedSet.NamedSetLocation.Client Then
                sb.Append("WITH ")
                sb.Append(" SET [" + ns.Name + "] AS '")
                sb.Append(AdjustSingleQuot(ns.MDX) + "' ")
            End If
            If Not ns Is Nothing Then
                sb.Append("SELECT {[" + ns.Name)
                sb.Append("]} on axis(0) from [" + od.Cube + "]")
                cs = GetCellSet(od, sb.ToString)
            End If
            Return cs
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Sums the number of positions in every named set that matches the dimension, hierarchy and
    ''' location, sending one query per set. Client sets on [Time] with 3 and 2 members give 5. The
    ''' slicer builders use the result to tell no set members (0), one member to inline (1) and
    ''' several to aggregate (more than 1).
    ''' </summary>
    Public Shared Function GetNamedSetMemberCount(ByVal od As OLAPData, ByVal dimension As String, ByVal hierarchy As String, ByVal location As NamedSet.NamedSetLocation) As Int32
        Dim ns As NamedSet
        Dim count As Int32 = 0
        Dim cs As Cellset
        Try
            For Each ns In od.NamedSetList
                If ns.Dimension = dimension And ns.Hierarchy = hierarchy And ns.Location = location Then
                    cs = GetNamedSetCellSet(ns.Name, od)
                    count += cs.Axes(0).Positions.Count
                    ' The connection is taken from the cellset before it is closed so that the
                    ' connection GetConnection opened for this one query can be closed as well.
                    Dim nsConn As ADODB.Connection = CType(cs.ActiveConnection, ADODB.Connection)
                    cs.Close()
                    nsConn.Close()
                End If
            Next
            Return count
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Joins the unique names of the first member of every position of every named set on the
    ''' dimension and hierarchy, in any location, into one comma-separated list. Sets yielding
    ''' [Time].[2003] and [Time].[2004] give "[Time].[2003],[Time].[2004]"; no match gives an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetNamedSetSet(ByVal od As OLAPData, ByVal dimension As String, ByVal hierarchy As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim cell As Cellset
        Dim ns As NamedSet
        Dim pos As Position
        Try
            For Each ns In od.NamedSetList
                If ns.Dimension = dimension And ns.Hierarchy = hierarchy Then
                    cell = GetNamedSetCellSet(ns.Name, od)
                    For Each pos In cell.Axes(0).Positions
                        sb.Append(pos.Members(0).UniqueName)
                        sb.Append(",")
                    Next
                    cell.Close()
                    cell = Nothing
                End If
            Next
            ' Strips the trailing comma only when something was written, so an empty result stays
            ' empty.
            If sb.ToString.Length <> 0 Then
                sb = sb.Remove(sb.ToString.Length - 1, 1)
            End If
            Return sb.ToString
        Catch ex As Exception
            If Not cell Is Nothing Then
                cell.Close()
                cell = Nothing
            End If
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the unique name of the first member of the first named set on the dimension and
    ''' hierarchy, or an empty string when none matches. The first matching set is expected to
    ''' contain at least one position. The Finally block closes the cellset on both success and
    ''' failure.
    ''' </summary>
    Public Shared Function GetNamedSetSetFirstMember(ByVal od As OLAPData, ByVal dimension As String, ByVal hierarchy As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim cell As Cellset
        Dim ns As NamedSet
        Dim pos As Position
        Try
            For Each ns In od.NamedSetList
                If ns.Dimension = dimension And ns.Hierarchy = hierarchy Then
                    cell = GetNamedSetCellSet(ns.Name, od)
                    sb.Append(cell.Axes(0).Positions(0).Members(0).UniqueName)
                    Exit For
                End If
            Next

            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            If Not cell Is Nothing Then
                cell.Close()
                cell = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Writes one WITH MEMBER [Dim].[Hier].[Aggregation] per slicer dimension that needs it,
    ''' defined as AGGREGATE over its selections and named-set members, optionally divided and
    ''' formatted. Before that it changes the shared selection lists: with a formatting or divide
    ''' option on, an empty list receives a DefaultMember placeholder, and a list with more than one
    ''' entry loses its placeholder. These changes stay in olapData and are seen by GetSlicerMDX
    ''' afterwards. The result is empty or starts with "WITH " and ends with a space.
    ''' </summary>
    Private Shared Function GetCalculatedMemberSlicerMDX(ByVal olapData As OLAPData) As String
        Dim sb As New System.Text.StringBuilder
        Dim [dim] As Brinolin.OLAP.Data.DimensionContainer
        Dim mdxSet As Brinolin.OLAP.Data.MDXSet
        Dim exists As Boolean = False
        Dim x As Int32
        Dim dl As ArrayList
        Dim name As String
        Dim mdxString As String
        Dim namedSetCount As Int32
        Try
            dl = olapData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Slicer)
            For Each [dim] In dl
                namedSetCount = GetNamedSetMemberCount(olapData, [dim].Dimension, [dim].Hierarchy, NamedSet.NamedSetLocation.Client)
                'added for custom formatting and divide by
                If olapData.NoOfDecimals <> -1 Or olapData.DivideByEnabled() Or olapData.CustomFormattingEnabled = True Then
                    'check if atleast one member is on filter as default
                    If [dim].MDXList.Count = 0 Then
                        If [dim].Hierarchy.Length = 0 Then
                            ' The placeholder gives an otherwise unfiltered slicer dimension an
                            ' [Aggregation] member that can carry the division and format string.
                            [dim].MDXList.Add(New MDXSet("[" & [dim].Dimension & "].DefaultMember", "[" & [dim].Dimension & "].DefaultMember", DrillAction.DefaultMember, 0))
                        Else
                            [dim].MDXList.Add(New MDXSet("[" & [dim].Dimension & "].[" & [dim].Hierarchy & "].DefaultMember", "[" & [dim].Dimension & "].[" & [dim].Hierarchy & "].DefaultMember", DrillAction.DefaultMember, 0))
                        End If
                    End If
                End If

                If [dim].MDXList.Count <> 0 Or namedSetCount <> 0 Then
                    If [dim].MDXList.Count > 1 Then
                        ' With real selections present, the placeholder is removed so it is not
                        ' aggregated together with them; a list of [Store].DefaultMember and
                        ' {[Store].[USA]} keeps only {[Store].[USA]}, and the count test below
                        ' then sees one entry.
                        RemoveDefaultMembers(olapData, [dim].Dimension, [dim].Hierarchy)
                    End If
                    If [dim].MDXList.Count = 1 Then
                        mdxSet = [dim].MDXList.Item(0)
                        If mdxSet.DrillAction <> DrillAction.DefaultMember Then
                            exists = True
                        End If
                    Else
                        exists = True
                    End If
                    If exists = False Then
                        If namedSetCount > 1 Then
                            exists = True
                        End If
                    End If
                    'added for custom formatting and divide by
                    If olapData.NoOfDecimals <> -1 Or olapData.DivideByEnabled Then
                        exists = True
                    End If
                    If olapData.CustomFormattingEnabled() = True Then
                        exists = True
                    End If

                    If [dim].Dimension <> "Measures" And exists = True Then
                        name = [dim].Dimension
                        sb.Append("MEMBER ")
                        sb.Append("[" + name + "]")
                        If [dim].Hierarchy.Length <> 0 Then
                            sb.Append(".[" + [dim].Hierarchy + "]")
                        End If
                        sb.Append(".[Aggregation] AS '")
                        ' Selections and named-set members share one AGGREGATE set; the comma is
                        ' written only when both parts are non-empty, and both parts pass through
                        ' AdjustSingleQuot because they sit inside the quoted definition.
                        sb.Append("AGGREGATE({")
                        If [dim].MDXList.Count <> 0 Then
                            mdxString = [dim].MDXList.GetSet()
                            mdxString = AdjustSingleQuot(mdxString)
                            sb.Append(mdxString)
                        End If
                        If namedSetCount <> 0 Then
                            mdxString = GetNamedSetSet(olapData, [dim].Dimension, [dim].Hierarchy)
                            If mdxString.Length <> 0 Then
                                If [dim].MDXList.Count <> 0 Then
                                    sb.Append(",")
                                End If
                                sb.Append(AdjustSingleQuot(mdxString))
                            End If
                        End If
                        sb.Append("})")
                        'added for divide by
                        If olapData.DivideByEnabled = True Then
                            ' Divide-by follows the aggregate, e.g. a DivideByNumber of 1000 gives
                            ' AGGREGATE({...})/1000, written with the NumberFormatInfo from Helper
                            ' rather than the current culture.
                            sb.Append("/")
                            sb.Append(olapData.DivideByNumber.ToString(Helper.GetNumberFormatInfo))
                        End If
                        sb.Append("'")
                        ' Fixed decimals apply only when custom formatting is off: 2 decimals
                        ' gives FORMAT_STRING='0.00', 0 gives '0', and -1 means no decimal setting
                        ' at all.
                        If olapData.NoOfDecimals <> -1 And olapData.CustomFormattingEnabled = False Then
                            sb.Append(",FORMAT_STRING='0")
                            If olapData.NoOfDecimals > 0 Then
                                sb.Append(".")
                            End If
                            For x = 1 To Convert.ToInt16(olapData.NoOfDecimals)
                                sb.Append("0")
                            Next
                            sb.Append("'")
                        End If
                        If olapData.CustomFormattingEnabled() = True Then
                            sb.Append(",FORMAT_STRING='")
                            sb.Append(olapData.CustomFormat)
                            sb.Append("'")
                        End If
                        sb.Append(" ")

                    End If
                End If
            Next
            If sb.Length <> 0 Then
                ' WITH is added only when at least one member was written; the callers look for
                ' "WITH" to decide whether to start the clause themselves.
                sb.Insert(0, "WITH ")
            End If

            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the property measures as a set such as {[Measures].[Color],[Measures].[Size]}, or an
    ''' empty string when there are no properties. These names refer to the calculated measures
    ''' defined in the WITH part by GETOLAPData and GetMDX.
    ''' </summary>
    Private Shared Function GetPropertySet(ByVal od As OLAPData) As String
        Try

            Dim sb As New System.Text.StringBuilder
            Dim prp As _Property
            If od.PropertyList.Count <> 0 Then
                sb.Append("{")
            End If
            For Each prp In od.PropertyList
                sb.Append("[Measures].[" + prp._property + "],")
            Next
            If od.PropertyList.Count <> 0 Then
                sb = sb.Remove(sb.Length - 1, 1)
            End If
            If od.PropertyList.Count <> 0 Then
                sb.Append("}")
            End If
            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Builds the set for one axis. Wrappers are opened in a fixed order (Intersect, VisualTotals,
    ''' then on columns ORDER and the filter function), then HIERARCHIZE over the cross join of
    ''' every dimension's set, and the wrappers are closed in reverse order. It can change olapData
    ''' by adding the top level to a dimension without selections. Intersect is applied only when
    ''' both the set and the dimension are given.
    ''' </summary>
    Private Shared Function GetAxisMDX(ByVal axis As Brinolin.OLAP.Constants.OLAPConstants.Axis, _
    ByVal olapData As OLAPData, ByVal includeCalculatedMember As Boolean, _
    ByVal interSectSet As String, ByVal intersectDimension As String) As String
        Try
            Dim [dim] As DimensionContainer
            Dim dimensionList As ArrayList
            Dim sb As New System.Text.StringBuilder
            Dim calculateMember As Boolean
            Dim includeIntersect As Boolean = False
            Dim propertyListSet As String
            Dim prp As _Property


            If interSectSet.Length <> 0 And intersectDimension.Length <> 0 Then
                includeIntersect = True
            End If


            calculateMember = includeCalculatedMember
            If axis = Constants.OLAPConstants.Axis.Column Then
                dimensionList = olapData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Col)
            ElseIf axis = Constants.OLAPConstants.Axis.Row Then
                dimensionList = olapData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Row)
            End If

            If axis = Constants.OLAPConstants.Axis.Column Then
                If olapData.RemoveEmptyCols = True Then
                    sb.Append(" NON EMPTY ")
                End If
            ElseIf axis = Constants.OLAPConstants.Axis.Row Then
                If olapData.RemoveEmptyRows = True Then
                    sb.Append(" NON EMPTY ")
                End If
            End If
            If includeIntersect Then
                sb.Append("Intersect({")
            End If
            If olapData.VisualTotals = True Then
                sb.Append("{VisualTotals({")
            End If
            If axis = Constants.OLAPConstants.Axis.Column Then
                ' Sorting and filtering are applied on the column axis only; rows get neither.
                If olapData.GetSortDirection <> olapData.SortDirection.None Then
                    sb.Append("{ORDER(")
                End If
            End If

            If axis = Constants.OLAPConstants.Axis.Column Then
                If olapData.GetFilterMode <> Brinolin.OLAP.Data.OLAPData.FilterMode.None Then
                    Select Case olapData.GetFilterMode
                        ' Above, Below and Between become FILTER with a comparison; every other
                        ' mode's enum name is written directly as the MDX function (e.g.
                        ' TopCount), inside an extra HIERARCHIZE.
                        Case Brinolin.OLAP.Data.OLAPData.FilterMode.Above, Brinolin.OLAP.Data.OLAPData.FilterMode.Below, _
                        Brinolin.OLAP.Data.OLAPData.FilterMode.Between
                            sb.Append("{FILTER(")
                        Case Else
                            sb.Append("{HIERARCHIZE(")
                            sb.Append("{" & olapData.GetFilterMode.ToString & "(")
                    End Select
                End If
            End If
            sb.Append("{HIERARCHIZE({")
            Dim dimCount, y As Int32
            ' For n dimensions, n-1 CrossJoin( prefixes are written here, and each dimension after
            ' the first closes one: A, B, C give CrossJoin(CrossJoin({A},{B}),{C}).
            If dimensionList.Count > 1 Then
                For y = 0 To dimensionList.Count - 2
                    sb.Append("CrossJoin(")
                Next
            End If
            dimCount = 0
            Dim addCalcMember As Boolean
            For y = 0 To dimensionList.Count - 1
                addCalcMember = True

                If axis = Constants.OLAPConstants.Axis.Column Then
                    [dim] = olapData.DimensionList.GetDimension(y, DimensionContainer.DimensionType.Col)
                ElseIf axis = Constants.OLAPConstants.Axis.Row Then
                    [dim] = olapData.DimensionList.GetDimension(y, DimensionContainer.DimensionType.Row)
                End If
                If [dim].Dimension = "Measures" Then
                    calculateMember = False
                Else
                    calculateMember = False
                End If
                Dim f As Formula
                ' A dimension that carries formulas, named sets or member properties is not given
                ' default members, because those already supply its contents.
                For Each f In olapData.FormulaList
                    If f.Dimension = [dim].Dimension And f.Hierarchy = [dim].Hierarchy Then
                        addCalcMember = False
                        Exit For
                    End If
                Next
                'check for namedSets
                If olapData.NamedSetList.CountNamedSets([dim].Dimension, [dim].Hierarchy) <> 0 Then
                    addCalcMember = False
                End If
                'for properties
                If olapData.PropertyList.CountProperties([dim].Dimension) <> 0 Then
                    addCalcMember = False
                End If
                If [dim].MDXList.Count = 0 And addCalcMember = True Then
                    ' With no selection and nothing else, the dimension's level 0 members are
                    ' added to olapData itself, so the change persists after this call.
                    olapData.AddMembersInLevel([dim], 0)
                End If

                Dim formulaSet As String
                Dim [set] As String
                Dim namedSetMDX As String
                Dim namedSetName As String
                Dim calculatedMemberSet As String
                'added for percentage
                If [dim].Dimension = "Measures" And olapData.PercentageCalc <> OLAPData.PercentageCalculation.None Then
                    namedSetName = olapData.GetPercentageUniqeName(olapData)
                    [set] = "{[Measures].[" + namedSetName + "]}"
                Else
                    [set] = [dim].MDXList.GetSet()
                End If

                formulaSet = [dim].MDXExceptList.GetSet
                propertyListSet = GetPropertySet(olapData)

                ' namedSetMDX is filled only when the dimension has named sets, and it is appended
                ' below under the same condition.
                If olapData.NamedSetList.CountNamedSets([dim].Dimension, [dim].Hierarchy) <> 0 Then
                    namedSetMDX = olapData.NamedSetList.GetNames([dim].Dimension, [dim].Hierarchy)
                End If
                If calculateMember = False Then
                    calculatedMemberSet = GetCalculatedMemberSet(olapData, [dim].Dimension, [dim].Hierarchy)
                    If calculatedMemberSet.Length <> 0 Then
                        ' Enabled formulas are appended to the selection set, e.g.
                        ' {[Measures].[Sales]} plus a formula Profit gives
                        ' {{[Measures].[Sales]},[Measures].[Profit]}; with an empty selection no
                        ' comma is written.
                        [set] = "{" + [set] & IIf([set].Length = 0, String.Empty, ",") & calculatedMemberSet & "}"
                    End If
                End If

                If [dim].Dimension = "Measures" Then
                    If olapData.PropertyList.Count <> 0 Then
                        ' Property measures are appended only to the Measures dimension, so they
                        ' appear next to the other measures.
                        [set] = "{" & [set] & IIf([set].Length = 0, String.Empty, ",") & propertyListSet & "}"
                    End If

                End If
                sb.Append("{")
                If calculateMember Then
                    sb.Append("{AddCalculatedMembers(")
                End If
                ' When exclusions exist, the dimension set and its named sets are wrapped as
                ' Except({set,names},exclusions).
                If [dim].MDXExceptList.Count <> 0 Then
                    sb.Append("Except({")
                End If
                sb.Append([set])
                If Not olapData.NamedSetList.CountNamedSets([dim].Dimension, [dim].Hierarchy) = 0 Then
                    If [set].Length <> 0 Then
                        sb.Append(",")
                    End If
                    sb.Append(namedSetMDX)
                End If
                If [dim].MDXExceptList.Count <> 0 Then
                    sb.Append("}," & formulaSet & ")")
                End If
                If calculateMember Then
                    sb.Append(")")
                End If
                sb.Append("}")
                If dimCount > 0 Then
                    sb.Append(")")
                End If
                sb.Append(",")
                dimCount += 1
            Next
            ' Removes the comma after the last dimension and closes the HIERARCHIZE opened above.
            sb = sb.Remove(sb.Length - 1, 1)
            sb.Append("})}")
            If axis = Constants.OLAPConstants.Axis.Column Then
                If olapData.GetFilterMode <> Brinolin.OLAP.Data.OLAPData.FilterMode.None Then

                    Dim sMeasure As String
                    ' When the filter tuple names a property measure, the value is taken through
                    ' IIf only at that property's level and is NULL elsewhere, since the property
                    ' exists on that level only.
                    If propertyListSet.Length <> 0 Then
                        prp = GetProperty(olapData, olapData.FilterTuple)
                        If Not prp Is Nothing Then
                            sMeasure += "IIf("
                            sMeasure += "[" + prp.Dimension + "].CurrentMember.Level IS "
                            sMeasure += "[" + prp.Dimension + "].[" + prp.Level + "],"
                        End If
                    End If
                    sMeasure += "("
                    sMeasure += olapData.FilterTuple
                    ' A tuple without a Measures member at a position above zero is completed with
                    ' the filter measure, e.g. [Time].[2004] and [Measures].[Sales] give
                    ' ([Time].[2004],[Measures].[Sales]).
                    If olapData.FilterTuple.IndexOf("Measures") <= 0 Then
                        sMeasure += "," + olapData.FilterMeasure
                    End If
                    sMeasure += ")"
                    If Not prp Is Nothing Then
                        sMeasure += ",NULL)"
                    End If

                    Select Case olapData.GetFilterMode
                        Case Brinolin.OLAP.Data.OLAPData.FilterMode.TopCount, Brinolin.OLAP.Data.OLAPData.FilterMode.BottomCount, _
                        Brinolin.OLAP.Data.OLAPData.FilterMode.BottomPercent, Brinolin.OLAP.Data.OLAPData.FilterMode.TopPercent, _
                         Brinolin.OLAP.Data.OLAPData.FilterMode.TopSum, Brinolin.OLAP.Data.OLAPData.FilterMode.BottomSum
                            ' Count, percent and sum functions take the threshold and then the
                            ' value expression, e.g. ,10,(...)), and this ")}" closes the function
                            ' and its brace; the later ")}" closes the outer HIERARCHIZE.
                            sb.Append("," + olapData.FilterLowerValue.ToString(Helper.GetNumberFormatInfo) + "," + sMeasure)
                            sb.Append(")}")
                        Case Brinolin.OLAP.Data.OLAPData.FilterMode.Above
                            sb.Append("," + sMeasure + ">" + olapData.FilterLowerValue.ToString(Helper.GetNumberFormatInfo))

                        Case Brinolin.OLAP.Data.OLAPData.FilterMode.Below
                            sb.Append("," + sMeasure + "<" + olapData.FilterLowerValue.ToString(Helper.GetNumberFormatInfo))

                        Case Brinolin.OLAP.Data.OLAPData.FilterMode.Between
                            ' Between is two strict comparisons joined by AND, so the upper and
                            ' lower values themselves are excluded.
                            sb.Append("," + sMeasure + ">" + olapData.FilterLowerValue.ToString(Helper.GetNumberFormatInfo))
                            sb.Append(" AND " + sMeasure + "<" + olapData.FilterUpperValue.ToString(Helper.GetNumberFormatInfo))
                    End Select
                    sb.Append(")}")
                End If
            End If
            'add order here
            If axis = Constants.OLAPConstants.Axis.Column Then
                If olapData.GetSortDirection <> olapData.SortDirection.None Then
                    Dim sMeasure As String
                    Dim order As String
                    sMeasure += ","
                    If propertyListSet.Length <> 0 Then
                        prp = GetProperty(olapData, olapData.SortTuple)
                        If Not prp Is Nothing Then
                            sMeasure += "IIf("
                            sMeasure += "[" + prp.Dimension + "].CurrentMember.Level IS "
                            sMeasure += "[" + prp.Dimension + "].[" + prp.Level + "],"
                        End If
                    End If
                    sMeasure += "("
                    sMeasure += olapData.SortTuple.ToString

                    sMeasure += ")"
                    If Not prp Is Nothing Then
                        sMeasure += ",NULL)"
                    End If
                    ' The sort direction's enum name is written verbatim as the third ORDER
                    ' argument, so a member named BDESC with tuple [Measures].[Sales] yields
                    ' ,([Measures].[Sales]),BDESC)}.
                    order = sMeasure + "," + olapData.GetSortDirection.ToString + ")"

                    sb.Append(order & "}")
                End If
            End If

            If olapData.VisualTotals = True Then
                ' Closes VisualTotals with the "Subtotal" name pattern that the function uses for
                ' its visual total members.
                sb.Append("},""Subtotal"")}")
            End If

            If includeIntersect Then
                ' Completes Intersect({axis set},{interSectSet}).
                sb.Append("},{" + interSectSet + "})")
            End If
            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns the first property whose measure text [Measures].[name] occurs anywhere in the tuple
    ''' string, or Nothing. The match is plain substring search, so the tuple text must use the same
    ''' bracket spelling.
    ''' </summary>
    Private Shared Function GetProperty(ByVal od As OLAPData, ByVal sortTuple As String) As _Property
        Try
            Dim found As Boolean = False
            Dim prp As _Property
            For Each prp In od.PropertyList
                If sortTuple.IndexOf("[Measures].[" & prp._property & "]") >= 0 Then
                    found = True
                    Exit For
                End If
            Next
            If found Then
                Return prp
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Doubles lone single quotes so text can sit inside a single-quoted MDX definition. It scans
    ''' from the end, counting each run of quotes, and inserts one extra quote after a run of odd
    ''' length; even runs count as already escaped and are left as they are. "a'b" becomes "a''b",
    ''' "a''b" stays unchanged and "'x" becomes "''x".
    ''' </summary>
    Public Shared Function AdjustSingleQuot(ByVal text As String) As String
        Try
            Dim intNumberOFSingleQuots As Integer = 0
            Dim chrArray() As Char
            Dim chrElement As Char
            Dim intCounter As Integer
            chrArray = text.ToCharArray
            For intCounter = chrArray.Length - 1 To 0 Step -1
                ' The loop reads the original character array while inserts go into text; since
                ' scanning moves downward, an insert at intCounter+1 never shifts a position still
                ' to be read.
                chrElement = chrArray.GetValue(intCounter)
                If chrElement = "'" Then
                    intNumberOFSingleQuots += 1
                Else
                    If IsEven(intNumberOFSingleQuots) = False Then
                        text = text.Insert(intCounter + 1, "'")
                        intNumberOFSingleQuots = 0
                    End If
                End If
            Next
            ' A run of odd length at the start of the text is only complete after the loop, so it
            ' is fixed here.
            If IsEven(intNumberOFSingleQuots) = False Then
                text = text.Insert(0, "'")
            End If
            Return text
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Private Shared Function IsEven(ByVal Number As Int32) As Boolean
        Try
            If Number Mod 2 = 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns a comma-separated list of enabled formulas on the dimension and hierarchy, such as
    ''' [Measures].[Profit]. For Measures every formula on that dimension is taken, whatever its
    ''' hierarchy. A formula with a parent member is qualified by it, e.g. [Store].[USA].[Other]. No
    ''' match gives an empty string.
    ''' </summary>
    Public Shared Function GetCalculatedMemberSet(ByVal olapData As OLAPData, _
    ByVal dimension As String, ByVal hierarchy As String) As String
        Dim sb As System.Text.StringBuilder
        Dim formula As Formula
        Dim y As Int32 = 0
        Try
            sb = New System.Text.StringBuilder
            If olapData.FormulaList.Count <> 0 Then
                For Each formula In olapData.FormulaList
                    If ((formula.Dimension = dimension And formula.Hierarchy = hierarchy) Or _
                    (dimension = "Measures" And formula.Dimension = dimension)) AndAlso IncludeCalculatedMember(olapData, dimension, hierarchy, formula) Then
                        y += 1
                        If formula.ParentMember.Length <> 0 Then
                            sb.Append(formula.ParentMember + ".")
                        Else
                            sb.Append("[" + formula.Dimension + "].")
                            If formula.Hierarchy.Length <> 0 Then
                                sb.Append("[" + formula.Hierarchy + "].")
                            End If
                        End If
                        sb.Append("[" + formula.FormulaName + "]")
                        sb.Append(",")
                    End If
                Next
                If y = 0 Then
                    sb = New System.Text.StringBuilder
                    sb.Append(String.Empty)
                Else
                    sb = sb.Remove(sb.Length - 1, 1)
                End If
            End If
            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' A disabled formula stays defined in the WITH part but is not listed on the axis.
    ''' </summary>
    Private Shared Function IncludeCalculatedMember(ByVal olapData As OLAPData, ByVal dimension As String, _
    ByVal hierarchy As String, ByVal formula As Formula) As Boolean
        Return formula.Enabled
    End Function
    ''' <summary>
    ''' Concatenates every formula's definition, separated by spaces, without a WITH keyword;
    ''' callers add WITH when the clause has not been started.
    ''' </summary>
    Public Shared Function GetCalculatedMemberMDX(ByVal olapData As OLAPData) As String
        Dim sb As New System.Text.StringBuilder
        Dim formula As Formula
        Dim mdx As String
        Try

            If olapData.FormulaList.Count <> 0 Then
                For Each formula In olapData.FormulaList
                    mdx = formula.GetMDXFormula
                    sb.Append(mdx)
                    sb.Append(" ")
                Next
            End If
            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    Public Shared Function GetCellPropertiesMDX(ByVal olapData As OLAPData) As String
        Try
            Dim sb As New System.Text.StringBuilder
            If olapData.IncludeCellProperties = True Then
                ' These cell properties are returned only on request; without them the cellset
                ' returns the provider's default cell properties.
                sb.Append(" CELL PROPERTIES [Formatted_Value],[Value],[Cell_Ordinal],[Format_String],[Font_Name],[Font_Size],[Font_Flags],[Fore_Color],[Back_Color]")
            End If
            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Runs MDX through OLE DB with the MSOLAP.2 provider and Windows security and fills a DataSet.
    ''' It uses the server and database passed in, not the OLAPData connection settings. The Finally
    ''' block closes the connection even when Fill fails.
    ''' </summary>
    Public Shared Function GETNETADO(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal mdx As String) As DataSet
        Try
            Dim _conn As OleDbConnection = New OleDbConnection("Provider=MSOLAP.2;Integrated Security=SSPI;Persist Security Info=False;Data Source=" & server & ";Initial Catalog=" & database & ";Client Cache Size=25;Auto Synch Period=10000")
            Dim _cmd As OleDbCommand = New OleDbCommand(mdx, _conn)
            Dim _oledb As OleDbDataAdapter = New OleDbDataAdapter(_cmd)
            Dim _dataset As DataSet = New DataSet
            _cmd.Connection = _conn
            _cmd.CommandText = mdx
            _conn.Open()
            Try
                _oledb.Fill(_dataset)
            Finally
                _conn.Close()
            End Try
            Return _dataset
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Opens a new connection and a cellset on it for the given MDX. The connection stays with the
    ''' returned cellset. Because of the two nested handlers, the provider's original error is two
    ''' InnerException levels deep.
    ''' </summary>
    Public Shared Function GetCellSet(ByVal od As OLAPData, ByVal mdx As String) As ADOMD.Cellset
        Try
            Dim cs As New CellsetClass
            Try
                Dim conn As ADODB.Connection
                conn = GetConnection(od)
                cs.Open(mdx, conn)
                Return cs
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' Takes the first member of the ancestor cellset from GetParent. The argument is handed to a
    ''' method that takes OLAPData, so at run time it must be an OLAPData.
    ''' </summary>
    Public Shared Function GetParentUniqueName(ByVal olapData As Interfaces.IOLAPData, ByVal uniqueName As String) As String
        Try
            Dim cs As Cellset = GetParent(olapData, uniqueName)
            Dim parentUniqueName As String = cs.Axes(0).Positions(0).Members(0).UniqueName
            Return parentUniqueName
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Selects Ancestor(member, 1), the member one level above the given unique name.
    ''' </summary>
    Public Shared Function GetParent(ByVal od As OLAPData, ByVal uniqueName As String) As ADOMD.Cellset
        Dim cs As New CellsetClass
        Dim sb As New System.Text.StringBuilder
        Try
            Dim conn As ADODB.Connection
            conn = GetConnection(od)
            sb.Append("SELECT {")
            sb.Append("Ancestor(")
            sb.Append(uniqueName)
            sb.Append(",")
            sb.Append("1")
            sb.Append(")} ")
            sb.Append("on axis(0) FROM ")
            sb.Append("[" + od.Cube + "]")
            cs.Open(sb.ToString, conn)
            Return cs

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Builds the same query text as GETOLAPData without running it, storing it or applying an
    ''' intersect. It still calls the slicer and axis builders, so it can change the layout's
    ''' selection lists in the same way. Here named set bodies are wrapped in braces, and property
    ''' members are not qualified by hierarchy.
    ''' </summary>
    Public Shared Function GetMDX(ByVal olapdata As OLAPData, ByVal includeAddCalculatedMembers As Boolean) As String

        Try
            Dim sb As New System.Text.StringBuilder

            If olapdata.UserMDX = True Then
                sb.Append(olapdata.MDX)
            Else
                'add named sets overlapping slicer dimension
                sb.Append(GetCalculatedMemberSlicerMDX(olapdata))

                'Check added for formula calc as a slicer
                If olapdata.FormulaList.Count <> 0 Then
                    Dim calculatedMDX As String
                    calculatedMDX = GetCalculatedMemberMDX(olapdata)
                    ' WITH must appear only once, so each block writes it only if no earlier block
                    ' has.
                    If sb.ToString.IndexOf("WITH") < 0 Then
                        sb.Append("WITH ")
                    End If
                    sb.Append(calculatedMDX)
                End If

                If olapdata.NamedSetList.Count <> 0 Then
                    Dim namedSet As namedSet
                    For Each namedSet In olapdata.NamedSetList
                        If namedSet.Location = NamedSet.NamedSetLocation.Client Then
                            If sb.ToString.IndexOf("WITH") < 0 Then
                                sb.Append("WITH ")
                            End If
                            sb.Append(" SET [" + namedSet.Name + "] AS '")
                            sb.Append("{" + AdjustSingleQuot(namedSet.MDX) + "}' ")
                        End If
                    Next
                End If
                Dim pc As String
                If olapdata.PercentageCalc <> OLAPData.PercentageCalculation.None Then
                    pc = GetPercentageCalc(olapdata)
                    If sb.ToString.IndexOf("WITH") < 0 Then
                        sb.Append("WITH ")
                    End If
                    sb.Append(pc)
                End If

                If olapdata.PropertyList.Count <> 0 Then
                    Dim prp As _Property
                    For Each prp In olapdata.PropertyList
                        If sb.ToString.IndexOf("WITH") < 0 Then
                            sb.Append("WITH ")
                        End If
                        sb.Append(" MEMBER ")
                        sb.Append("[Measures].[")
                        sb.Append(prp._property + "] AS '")
                        sb.Append(prp.Dimension + ".CurrentMember.Properties(")
                        sb.Append("""" + AdjustSingleQuot(prp._property) + """")
                        sb.Append(")'")
                    Next
                End If

                ' Rows are emitted only when a row dimension exists; columns are always emitted as
                ' axis 0.
                sb.Append(" SELECT ")
                sb.Append(GetAxisMDX(Constants.OLAPConstants.Axis.Column, olapdata, includeAddCalculatedMembers, String.Empty, String.Empty))
                sb.Append(" on axis(0)")
                If olapdata.DimensionList.GetDimensions(DimensionContainer.DimensionType.Row).Count <> 0 Then
                    sb.Append(",")
                    sb.Append(GetAxisMDX(Constants.OLAPConstants.Axis.Row, olapdata, includeAddCalculatedMembers, String.Empty, String.Empty))
                    sb.Append(" on axis(1)")
                End If
                sb.Append(" FROM ")
                sb.Append("[" + olapdata.Cube + "]")
                sb.Append(GetSlicerMDX(olapdata))
                sb.Append(GetCellPropertiesMDX(olapdata))
            End If
            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Counts the members of a set with a temporary calculated member CountSet on the given
    ''' dimension and hierarchy. For Time, no hierarchy, and [Time].[2004].Children the query is
    ''' WITH MEMBER [Time].[CountSet] AS 'Count({[Time].[2004].Children})' SELECT
    ''' {[Time].[CountSet]} on axis(0) FROM [Cube], and the count is in the first cell.
    ''' </summary>
    Public Shared Function GetCount(ByVal od As OLAPData, ByVal dimension As String, ByVal hierarchy As String, ByVal [set] As String) As CellSet
        Dim cs As New CellsetClass
        Dim sb As New System.Text.StringBuilder
        Try
            Dim conn As ADODB.Connection
            conn = GetConnection(od)
            sb.Append("WITH")
            sb.Append(" MEMBER [" + dimension & "]" & IIf(hierarchy.Length = 0, String.Empty, ".[" + hierarchy + "]") & ".[CountSet] AS 'Count({")
            sb.Append(AdjustSingleQuot([set]))
            sb.Append("})' ")
            sb.Append("SELECT {[" & dimension & "]" & IIf(hierarchy.Length = 0, String.Empty, ".[" + hierarchy + "]") & ".[CountSet]}")
            sb.Append(" on axis(0) FROM ")
            sb.Append("[" + od.Cube + "]")
            cs.Open(sb.ToString, conn)
            Return cs

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Evaluates a typed expression such as 10.5*2 through the cube, as the value of a calculated
    ''' measure. Returns False, leaving value unchanged, when the query fails or gives no number.
    ''' </summary>
    Public Shared Function GetCalculatedValue(ByVal od As OLAPData, ByRef value As Double, ByVal expression As String) As Boolean
        Try
            Dim cs As ADOMD.Cellset = GetCellSet(od, "WITH MEMBER [Measures].[CalculatedValue] AS '" & AdjustSingleQuot(expression) & _
            "' SELECT {[Measures].[CalculatedValue]} on axis(0) FROM [" & od.Cube & "]")
            ' With only one measure on one axis, Item(0) is the only cell of the result.
            value = Convert.ToDouble(cs.Item(0).Value, Helper.GetNumberFormatInfo)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Defines the percentage measure as IIf(denominator=0,1,measure/denominator). The measure is
    ''' the first Measures selection or the default measure. The denominator tuple adds, for each
    ''' column or row dimension (or both for Total), the current member's parent or its top-level
    ''' ancestor. Row with Parent, [Measures].[Sales] and Store on rows gives
    ''' IIf(([Measures].[Sales],[Store].CurrentMember.Parent)=0,1,[Measures].[Sales]/([Measures].[Sales],[Store].CurrentMember.Parent)).
    ''' </summary>
    Private Shared Function GetPercentageCalc(ByVal od As OLAPData) As String
        Try
            Dim sb As New System.Text.StringBuilder
            Dim dl As ArrayList
            Dim [dim] As DimensionContainer
            Dim allMembers As String
            Dim percUniqeName As String = od.GetPercentageUniqeName(od)
            Dim numerator, denominator As String
            sb.Append("MEMBER")
            sb.Append(" [Measures].[" + percUniqeName + "] AS '")
            sb.Append("IIf(")
            numerator += "("
            denominator += "("
            [dim] = od.DimensionList.GetDimension("Measures", String.Empty)
            If [dim] Is Nothing Then
                allMembers = "[Measures].DefaultMember"
            Else
                If [dim].MDXList.Count <> 0 Then
                    allMembers = CType([dim].MDXList.Item(0), MDXSet).uniqueName
                Else
                    allMembers = "[Measures].DefaultMember"
                End If
            End If
            numerator += allMembers + ","
            denominator += allMembers + ","
            If od.PercentageCalc = OLAPData.PercentageCalculation.Column Or od.PercentageCalc = OLAPData.PercentageCalculation.Total Then
                dl = od.DimensionList.GetDimensions(DimensionContainer.DimensionType.Col)
                For Each [dim] In dl
                    numerator += AdjustSingleQuot("[" & [dim].Dimension & "]" & IIf([dim].Hierarchy.Length = 0, String.Empty, ".[" + [dim].Hierarchy + "]")) + ".CurrentMember,"
                    If od.PercRelation = OLAPData.PercentageRelation.Parent Then
                        denominator += AdjustSingleQuot("[" & [dim].Dimension & "]" & IIf([dim].Hierarchy.Length = 0, String.Empty, ".[" + [dim].Hierarchy + "]")) + ".CurrentMember.Parent,"
                    ElseIf od.PercRelation = OLAPData.PercentageRelation.TopMember Then
                        denominator += "Ancestor(" & AdjustSingleQuot("[" & [dim].Dimension & "]" & IIf([dim].Hierarchy.Length = 0, String.Empty, ".[" + [dim].Hierarchy + "]")) + ".CurrentMember," & _
                                              AdjustSingleQuot("[" & [dim].Dimension & "]" & IIf([dim].Hierarchy.Length = 0, String.Empty, ".[" + [dim].Hierarchy + "]")) + ".Levels(0)),"
                    End If
                Next
            End If
            If od.PercentageCalc = OLAPData.PercentageCalculation.Row Or od.PercentageCalc = OLAPData.PercentageCalculation.Total Then
                dl = od.DimensionList.GetDimensions(DimensionContainer.DimensionType.Row)
                For Each [dim] In dl
                    numerator += AdjustSingleQuot("[" & [dim].Dimension & "]" & IIf([dim].Hierarchy.Length = 0, String.Empty, ".[" + [dim].Hierarchy + "]")) + ".CurrentMember,"
                    If od.PercRelation = OLAPData.PercentageRelation.Parent Then
                        denominator += AdjustSingleQuot("[" & [dim].Dimension & "]" & IIf([dim].Hierarchy.Length = 0, String.Empty, ".[" + [dim].Hierarchy + "]")) + ".CurrentMember.Parent,"
                    ElseIf od.PercRelation = OLAPData.PercentageRelation.TopMember Then
                        denominator += "Ancestor(" & AdjustSingleQuot("[" & [dim].Dimension & "]" & IIf([dim].Hierarchy.Length = 0, String.Empty, ".[" + [dim].Hierarchy + "]")) + ".CurrentMember," & _
                                             AdjustSingleQuot("[" & [dim].Dimension & "]" & IIf([dim].Hierarchy.Length = 0, String.Empty, ".[" + [dim].Hierarchy + "]")) + ".Levels(0)),"
                    End If
                Next
            End If
            ' Each tuple ends in a comma at this point, so the comma is removed before closing it;
            ' with no dimensions added the tuple is just (measure).
            numerator = numerator.Remove(numerator.Length - 1, 1)
            denominator = denominator.Remove(denominator.Length - 1, 1)
            numerator += ")"
            denominator += ")"
            sb.Append(denominator)
            ' A zero denominator yields 1, which PERCENT formats as 100%.
            sb.Append("=0,1,")
            sb.Append(allMembers)
            sb.Append("/")
            sb.Append(denominator)
            sb.Append(")'")
            ' SOLVE_ORDER=1 is higher than the default of the slicer [Aggregation] members, so the
            ' ratio is computed after those values are aggregated.
            sb.Append(",SOLVE_ORDER=1,FORMAT_STRING='PERCENT'")
            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Runs the full layout query with no intersect.
    ''' </summary>
    Public Shared Function GETOLAPData(ByVal olapdata As OLAPData, ByVal includeAddCalculatedMember As Boolean) As ADOMD.Cellset
        Try
            Return GETOLAPData(olapdata, includeAddCalculatedMember, String.Empty, String.Empty, String.Empty)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Runs the full layout query and reports only whether it succeeded. The run still resets
    ''' DirtyFlag and stores the generated MDX in olapData.
    ''' </summary>
    Public Shared Function IsOLAPDataValid(ByVal od As OLAPData) As Boolean
        Dim valid As Boolean = True
        Try
            Try
                GETOLAPData(od, False)
            Catch ex As Exception
                valid = False
            End Try
            Return valid

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Prepares an Intersect on the column axis and drops formulas on every other dimension. A
    ''' slicer dimension is kept, with empty row and column removal switched off. Otherwise the
    ''' dimension is moved to the front of the column axis and every other column dimension to the
    ''' end of the row axis.
    ''' </summary>
    Private Shared Sub ExecIntersectLogic(ByVal olapData As OLAPData, ByVal intersectDimension As String, ByVal intersectHierarchy As String)
        Try
            'remove any formula
            olapData.FormulaList.Remove(intersectDimension, intersectHierarchy, False)
            Dim dimCont As DimensionContainer
            dimCont = olapData.DimensionList.GetDimension(intersectDimension, intersectHierarchy)
            If dimCont.GetDimensionType = Brinolin.OLAP.Data.DimensionContainer.DimensionType.Slicer Then
                olapData.KeepDimension(intersectDimension, intersectHierarchy)
                olapData.RemoveEmptyColsNoEvent = False
                olapData.RemoveEmptyRowsNoEvent = False
            Else
                'if intersectdimension is not in col axis then move it
                If dimCont.DimType <> Brinolin.OLAP.Data.DimensionContainer.DimensionType.Col Then
                    ' A dimension that is neither a slicer nor on columns is taken to be on rows,
                    ' so it moves from Row to position 0 of Col.
                    olapData.DimensionList.Move(dimCont.Index, 0, Brinolin.OLAP.Data.DimensionContainer.DimensionType.Row, _
                    Brinolin.OLAP.Data.DimensionContainer.DimensionType.Col)
                End If

                For x As Int32 = olapData.DimensionList.Count - 1 To 0 Step -1
                    dimCont = olapData.DimensionList.Item(x)
                    'if on the col axis then move to bottom of row axis
                    If dimCont.Hierarchy.Length = 0 Then
                        If dimCont.Dimension <> intersectDimension Then
                            If dimCont.GetDimensionType = Brinolin.OLAP.Data.DimensionContainer.DimensionType.Col Then
                                olapData.DimensionList.Move(dimCont.Index, olapData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Row).Count, Brinolin.OLAP.Data.DimensionContainer.DimensionType.Col, _
                                Brinolin.OLAP.Data.DimensionContainer.DimensionType.Row)
                            End If
                        End If
                    Else
                        If Not (dimCont.Dimension = intersectDimension And dimCont.Hierarchy = intersectHierarchy) Then
                            If dimCont.GetDimensionType = Brinolin.OLAP.Data.DimensionContainer.DimensionType.Col Then
                                olapData.DimensionList.Move(dimCont.Index, olapData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Row).Count, Brinolin.OLAP.Data.DimensionContainer.DimensionType.Col, _
                                Brinolin.OLAP.Data.DimensionContainer.DimensionType.Row)
                            End If
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds and runs the full query. An intersect request first rearranges olapData through
    ''' ExecIntersectLogic. DirtyFlag is cleared before the query runs. With UserMDX set, the stored
    ''' text is sent as it is; otherwise the text is assembled in the same order as GetMDX and saved
    ''' back into olapData.MDX.
    ''' </summary>
    Public Shared Function GETOLAPData(ByVal olapData As OLAPData, ByVal includeAddCalculatedMember As Boolean, _
    ByVal interSectSet As String, ByVal interSectDimension As String, ByVal intersecthierarchy As String) As ADOMD.Cellset
        Try
            Dim sb As New System.Text.StringBuilder
            Dim cs As ADOMD.Cellset
            ' Both the set and the dimension must be given; either one alone leaves the layout
            ' untouched.
            If interSectDimension.Length <> 0 And interSectSet.Length <> 0 Then
                ExecIntersectLogic(olapData, interSectDimension, intersecthierarchy)
            End If
            olapData.DirtyFlag = False
            If olapData.UserMDX = True Then
                sb.Append(olapData.MDX)
            Else
                sb.Append(GetCalculatedMemberSlicerMDX(olapData))
                If olapData.FormulaList.Count <> 0 Then
                    Dim calculatedMDX As String
                    calculatedMDX = GetCalculatedMemberMDX(olapData)
                    If calculatedMDX.Length <> 0 Then
                        If sb.ToString.IndexOf("WITH") < 0 Then
                            sb.Append("WITH ")
                        End If
                        sb.Append(calculatedMDX)
                    End If
                End If
                If olapData.NamedSetList.Count <> 0 Then
                    Dim namedSet As namedSet
                    For Each namedSet In olapData.NamedSetList
                        If namedSet.Location = NamedSet.NamedSetLocation.Client Then
                            If sb.ToString.IndexOf("WITH") < 0 Then
                                sb.Append("WITH ")
                            End If
                            sb.Append(" SET [" + namedSet.Name + "] AS '")
                            sb.Append(AdjustSingleQuot(namedSet.MDX) + "' ")
                        End If
                    Next
                End If
                Dim pc As String
                If olapData.PercentageCalc <> OLAPData.PercentageCalculation.None Then
                    pc = GetPercentageCalc(olapData)
                    If sb.ToString.IndexOf("WITH") < 0 Then
                        sb.Append("WITH ")
                    End If
                    sb.Append(pc)
                End If
                If olapData.PropertyList.Count <> 0 Then
                    Dim prp As _Property
                    For Each prp In olapData.PropertyList
                        If sb.ToString.IndexOf("WITH") < 0 Then
                            sb.Append("WITH ")
                        End If
                        sb.Append(" MEMBER ")
                        sb.Append("[Measures].[")
                        sb.Append(prp._property + "] AS '")
                        ' Unlike GetMDX, the property's dimension is qualified by its hierarchy
                        ' when there is one, and both names pass through AdjustSingleQuot because
                        ' they sit inside the quoted definition.
                        sb.Append(AdjustSingleQuot(prp.Dimension & IIf(prp.hierarchy.Length = 0, String.Empty, "." & prp.hierarchy)) + ".CurrentMember.Properties(" & _
                        """" + AdjustSingleQuot(prp._property) + """" + ")'")
                    Next
                End If

                sb.Append(" SELECT ")
                sb.Append(GetAxisMDX(Constants.OLAPConstants.Axis.Column, olapData, includeAddCalculatedMember, interSectSet, interSectDimension))
                sb.Append(" on axis(0)")
                ' The intersect arguments are cleared after the column axis, so the Intersect
                ' wraps axis 0 only and the row axis is built plainly.
                If interSectDimension.Length <> 0 Then
                    interSectDimension = String.Empty
                    interSectSet = String.Empty
                End If

                If olapData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Row).Count <> 0 Then
                    sb.Append(",")
                    sb.Append(GetAxisMDX(Constants.OLAPConstants.Axis.Row, olapData, includeAddCalculatedMember, interSectSet, interSectDimension))
                    sb.Append(" on axis(1)")
                End If
                sb.Append(" FROM ")
                sb.Append("[" + olapData.Cube + "]")
                sb.Append(GetSlicerMDX(olapData))
                sb.Append(GetCellPropertiesMDX(olapData))
                ' The generated text is stored so that the exact query can be read back later, and
                ' so that it can be sent again when UserMDX is set.
                olapData.MDX = sb.ToString
            End If
            cs = GetCellSet(olapData, sb.ToString)
            Return cs

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

End Class
