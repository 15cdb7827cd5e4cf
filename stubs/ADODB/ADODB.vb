' Stand-in for the OLAP server and its client libraries (ADODB and ADOMD), written from how this program calls
' them. This file holds the ADODB objects the program uses: Connection (opens cube files, serves the schema
' rowsets, runs DRILLTHROUGH and UPDATE CUBE inside transactions), Command, Recordset, Fields and Field.
' The cube model is in Cube.vb, the MDX parser in Mdx.vb and the evaluator in Eval.vb.
Imports System.Runtime.CompilerServices
<Assembly: InternalsVisibleTo("ADOMD")>

Namespace ADODB

    Public Enum SchemaEnum
        adSchemaCatalogs = 1
        adSchemaCubes = 32
        adSchemaDimensions = 33
        adSchemaHierarchies = 34
        adSchemaLevels = 35
        adSchemaMeasures = 36
        adSchemaProperties = 37
        adSchemaMembers = 38
        adSchemaActions = 41
        adSchemaSets = 43
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum CursorLocationEnum
        adUseServer = 2
        adUseClient = 3
    End Enum

    Public Enum CursorTypeEnum
        adOpenForwardOnly = 0
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockReadOnly = 1
    End Enum

    Public Class Connection
        Public Property ConnectionString As String = ""
        Public Property ConnectionTimeout As Integer = 15
        Public Property CommandTimeout As Integer = 30
        Friend Catalogs As List(Of OlapCatalog)
        Friend Staged As List(Of Delta)
        Private _db As String = ""

        Public Property DefaultDatabase As String
            Get
                Return _db
            End Get
            Set(ByVal value As String)
                If Catalogs IsNot Nothing AndAlso value <> "" AndAlso Not Catalogs.Exists(Function(c) Same(c.Name, value)) Then Throw OlapError("The database '" & value & "' does not exist on this server.")
                _db = value
            End Set
        End Property

        Public ReadOnly Property State As Integer
            Get
                Return If(Catalogs Is Nothing, 0, 1)
            End Get
        End Property

        ''' <summary>Accepts Data Source or Location (a cube file, a server name or an http URL) and Initial Catalog.</summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Dim server As String = "", catalog As String = ""
            For Each part As String In Me.ConnectionString.Split(";"c)
                Dim i As Integer = part.IndexOf("="c)
                If i < 0 Then Continue For
                Dim k As String = part.Substring(0, i).Trim().ToLowerInvariant(), v As String = part.Substring(i + 1).Trim()
                If k = "data source" OrElse (k = "location" AndAlso server = "") Then server = v
                If k = "initial catalog" Then catalog = v
            Next
            Catalogs = CubeFiles.Connect(server)
            DefaultDatabase = catalog
        End Sub

        Public Sub Close()
            Catalogs = Nothing
            Staged = Nothing
        End Sub

        Public Function OpenSchema(ByVal Schema As SchemaEnum, Optional ByVal Restrictions As Object = Nothing, Optional ByVal SchemaID As Object = Nothing) As Recordset
            Dim r As Object() = If(TryCast(Restrictions, Object()), New Object() {})
            Return SchemaRowsets.Open(Live(), Schema, r)
        End Function

        Public Function BeginTrans() As Integer
            Live()
            If Staged IsNot Nothing Then Throw OlapError("A transaction is already open on this connection.")
            Staged = New List(Of Delta)
            Return 1
        End Function

        Public Sub CommitTrans()
            If Staged Is Nothing Then Throw OlapError("No transaction is open on this connection.")
            For Each d As Delta In Staged
                SyncLock d.Cube.Deltas
                    d.Cube.Deltas.Add(d)
                End SyncLock
            Next
            Staged = Nothing
        End Sub

        Public Sub RollbackTrans()
            If Staged Is Nothing Then Throw OlapError("No transaction is open on this connection.")
            Staged = Nothing
        End Sub

        Friend Function Live() As List(Of OlapCatalog)
            If Catalogs Is Nothing Then Throw OlapError("The connection is closed.")
            Return Catalogs
        End Function

        ''' <summary>The cube named in FROM: in the default database when one is set, else in the first that has it.</summary>
        Friend Function FindCube(ByVal name As String) As OlapCube
            For Each c As OlapCatalog In Live()
                If _db <> "" AndAlso Not Same(c.Name, _db) Then Continue For
                Dim cube As OlapCube = c.Cubes.Find(Function(x) Same(x.Name, name))
                If cube IsNot Nothing Then Return cube
            Next
            Throw OlapError("The cube '" & name & "' does not exist.")
        End Function

        ''' <summary>Runs a SELECT; ADOMD.Cellset.Open calls this.</summary>
        Friend Function Query(ByVal mdx As String) As CellResult
            Dim st As MdxStatement = MdxParser.Parse(mdx)
            If st.Kind <> "SELECT" Then Throw OlapError("A " & st.Kind & " statement does not return a cellset.")
            Return New MdxQuery(FindCube(st.Cube), Staged).Run(st)
        End Function

        Friend Function Execute(ByVal text As String) As Recordset
            Dim st As MdxStatement = MdxParser.Parse(text)
            Dim q As New MdxQuery(FindCube(st.Cube), Staged)
            Select Case st.Kind
                Case "DRILLTHROUGH" : Return q.DrillThrough(st)
                Case "UPDATE"
                    Dim deltas As List(Of Delta) = q.Update(st)
                    If Staged IsNot Nothing Then
                        Staged.AddRange(deltas)
                    Else
                        SyncLock q.Cube.Deltas
                            q.Cube.Deltas.AddRange(deltas)
                        End SyncLock
                    End If
                    Return New Recordset()
                Case Else : Throw OlapError("Open a SELECT statement with ADOMD.Cellset.")
            End Select
        End Function
    End Class

    Public Class ConnectionClass
        Inherits Connection
    End Class

    Public Class Command
        Public Property CommandText As String = ""
        Public Property CommandTimeout As Integer = 30
        Public Property ActiveConnection As Object

        Public Function Execute() As Recordset
            Dim conn As Connection = TryCast(ActiveConnection, Connection)
            If conn Is Nothing AndAlso TypeOf ActiveConnection Is String Then
                conn = New Connection()
                conn.Open(CStr(ActiveConnection))
            End If
            If conn Is Nothing Then Throw OlapError("The command has no active connection.")
            Return conn.Execute(CommandText)
        End Function
    End Class

    Public Class CommandClass
        Inherits Command
    End Class

    ''' <summary>A fully read, forward and backward readable rowset.</summary>
    Public Class Recordset
        Friend Cols As String() = New String() {}
        Friend Rows As New List(Of Object())
        Friend Pos As Integer
        Private _open As Boolean

        Public Sub New()
        End Sub

        Friend Sub New(ByVal cols As String(), ByVal rows As List(Of Object()))
            Me.Cols = cols
            Me.Rows = rows
            _open = True
        End Sub

        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer

        ''' <summary>Runs a Command (or a statement on the given connection) and takes over its rows.</summary>
        Public Sub Open(Optional ByVal Source As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly, Optional ByVal Options As Integer = -1)
            Dim cmd As Command = TryCast(Source, Command)
            If cmd Is Nothing Then cmd = New Command With {.CommandText = CStr(Source), .ActiveConnection = ActiveConnection}
            Dim rs As Recordset = cmd.Execute()
            Cols = rs.Cols
            Rows = rs.Rows
            Pos = 0
            _open = True
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property
        Public ReadOnly Property EOF As Boolean
            Get
                Return Pos >= Rows.Count
            End Get
        End Property
        Public ReadOnly Property BOF As Boolean
            Get
                Return Pos < 0 OrElse Rows.Count = 0
            End Get
        End Property
        Public ReadOnly Property RecordCount As Integer
            Get
                Return Rows.Count
            End Get
        End Property
        Public ReadOnly Property State As Integer
            Get
                Return If(_open, 1, 0)
            End Get
        End Property
        Public Sub MoveNext()
            If EOF Then Throw OlapError("Either BOF or EOF is True, or the current record has been deleted.")
            Pos += 1
        End Sub
        Public Sub MovePrevious()
            Pos = Math.Max(Pos - 1, -1)
        End Sub
        Public Sub MoveFirst()
            Pos = 0
        End Sub
        Public Sub MoveLast()
            Pos = Rows.Count - 1
        End Sub
        Public Sub Close()
            _open = False
        End Sub
    End Class

    Public Class Fields
        Implements IEnumerable
        Private ReadOnly _rs As Recordset

        Friend Sub New(ByVal rs As Recordset)
            _rs = rs
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _rs.Cols.Length
            End Get
        End Property

        ''' <summary>By position or by column name (any case).</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim i As Integer
                If TypeOf Index Is String Then
                    i = Array.FindIndex(_rs.Cols, Function(c) Same(c, CStr(Index)))
                    If i < 0 Then Throw OlapError("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Else
                    i = CInt(Index)
                End If
                Return New Field(_rs, i)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) New Field(_rs, i)).GetEnumerator()
        End Function
    End Class

    Public Class Field
        Private ReadOnly _rs As Recordset, _i As Integer

        Friend Sub New(ByVal rs As Recordset, ByVal i As Integer)
            If i < 0 OrElse i >= rs.Cols.Length Then Throw OlapError("Item cannot be found in the collection corresponding to the requested name or ordinal.")
            _rs = rs
            _i = i
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _rs.Cols(_i)
            End Get
        End Property

        ''' <summary>DBNull.Value for a NULL column.</summary>
        Public ReadOnly Property Value As Object
            Get
                If _rs.BOF OrElse _rs.EOF Then Throw OlapError("Either BOF or EOF is True, or the current record has been deleted.")
                Return If(_rs.Rows(_rs.Pos)(_i), DBNull.Value)
            End Get
        End Property
    End Class

End Namespace
