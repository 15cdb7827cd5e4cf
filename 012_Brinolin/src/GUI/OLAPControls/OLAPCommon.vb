' Helpers for browsing OLAP metadata over ADODB and showing it in a tree view. Each OLAPMetaData
' getter calls GetConnection with the shared ConnectionObj description. GetConnection opens a new
' connection and stores it in the shared conn field. The getter then fills a positional
' restriction array for the matching OpenSchema rowset, where Nothing leaves a column
' unrestricted. ConnectionObj must be set before any getter runs, and CloseConnection closes
' whichever connection conn last held. OLAPNode is a TreeNode carrying cube, dimension and member
' details, with its image index taken from its node type.
Imports mdp = Brinolin.OLAP.Data.MDXBuilder

Namespace GUI.OLAPControls
Public Class OLAPHelper
	''' <summary>
	''' Never returns normally: it always throws an Exception that wraps an ApplicationException
	''' whose message names the server, so callers get the text as both Message and InnerException.
	''' </summary>
	Public Shared Sub HandleServerDisconnect(ByVal server As String)
		Try
			Throw New ApplicationException("The server named " & server & " is unavailable at the moment." & ControlChars.NewLine & ControlChars.NewLine & "Please, try to reconnect to this server.")
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub
End Class

Public Class OLAPMetaData
#Region " Public Enums "
	''' <summary>
	''' Non-zero values are distinct powers of two, so they can be combined as flags; ALL is zero.
	''' GetActions passes the value as the action type restriction.
	''' </summary>
	Public Enum ACTION_TYPE As Integer
		ALL = 0
		URL = 1
		HTML = 2
		STATEMENT = 4
		DATASET = 8
		ROWSET = &H10
		COMMANDLINE = &H20
		PROPRIETARY = &H40
	End Enum
	''' <summary>
	''' Passed to GetActions as the coordinate type restriction, alongside the coordinate string it
	''' describes.
	''' </summary>
	Public Enum ACTION_COORDINATE As Integer
		CUBE = 1
		DIMENSION = 2
		LEVEL = 3
		MEMBER = 4
		NAMEDSET = 5
		CELL = 6
	End Enum
	''' <summary>
	''' Shared connection description read through _c by every getter in this class; it must be
	''' assigned before the first metadata call.
	''' </summary>
	Public Shared Property ConnectionObj() As Brinolin.OLAP.Data.Connection
		Get
			Return _c
		End Get
		Set(ByVal Value As Brinolin.OLAP.Data.Connection)
			_c = Value
		End Set
	End Property
#End Region
#Region " Private Members "
	Private Shared _c As Brinolin.OLAP.Data.Connection
	''' <summary>
	''' Overwritten by every GetConnection call, so it only ever refers to the most recently opened
	''' connection.
	''' </summary>
	Private Shared conn As ADODB.Connection
	''' <summary>
	''' Used for both the connect and the command timeout; ADODB interprets both values in seconds.
	''' </summary>
	Private Const COMMAND_TIMEOUT As Integer = 10000
#End Region
#Region " Public Methods "
	''' <summary>
	''' Passes String.Empty as the catalog so GetConnection skips setting DefaultDatabase, and the
	''' catalogs rowset is opened without restrictions.
	''' </summary>
	Public Shared Function GetDatabases() As ADODB.Recordset
		Dim rs As ADODB.Recordset = New ADODB.Recordset()
		Try
			rs = New ADODB.Recordset()
			conn = GetConnection(_c, String.Empty)
			rs = conn.OpenSchema(ADODB.SchemaEnum.adSchemaCatalogs)
			Return rs
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
	''' <summary>
	''' Restriction order is catalog, schema, cube, dimension unique name, hierarchy name. The
	''' connection is held in a local, but GetConnection also stores it in conn.
	''' </summary>
	Public Shared Function GetHierarchies(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String) As ADODB.Recordset
		Dim cn As ADODB.Connection
		Dim objTmp() As Object = New Object(4) {}
		Dim rs As ADODB.Recordset = New ADODB.Recordset()
		Try
			cn = GetConnection(_c, database)
			objTmp(0) = database
			objTmp(1) = Nothing
			objTmp(2) = cube
			objTmp(3) = dimension
			objTmp(4) = Nothing
			rs = cn.OpenSchema(ADODB.SchemaEnum.adSchemaHierarchies, objTmp)
			Return rs
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
	''' <summary>
	''' Same query as GetHierarchies, but reads only the first row's HIERARCHY_NAME, or String.Empty
	''' when the rowset is empty.
	''' </summary>
	Public Shared Function GetHierarchy(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String) As String
		Dim objTmp() As Object = New Object(4) {}
		Dim rs As ADODB.Recordset = New ADODB.Recordset()
		Try
			conn = GetConnection(_c, database)
			objTmp(0) = database
			objTmp(1) = Nothing
			objTmp(2) = cube
			objTmp(3) = dimension
			objTmp(4) = Nothing
			rs = conn.OpenSchema(ADODB.SchemaEnum.adSchemaHierarchies, objTmp)
			If Not rs.EOF Then
				Return Convert.ToString(rs.Fields("HIERARCHY_NAME").Value)
			Else
				Return String.Empty
			End If
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
	''' <summary>
	''' A Nothing cube leaves the cube column unrestricted, so every cube in the catalog is
	''' returned.
	''' </summary>
	Public Shared Function GetCubes(ByVal server As String, ByVal database As String, ByVal cube As String) As ADODB.Recordset
		Dim objTmp() As Object = New Object(2) {}
		Dim rs As ADODB.Recordset = New ADODB.Recordset()
		Try
			conn = GetConnection(_c, database)
			objTmp(0) = database
			objTmp(1) = Nothing
			objTmp(2) = cube
			rs = conn.OpenSchema(ADODB.SchemaEnum.adSchemaCubes, objTmp)
			Return rs
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
	Public Shared Function GetDimensions(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String) As ADODB.Recordset
		Dim objTmp() As Object = New Object(3) {}
		Dim rs As ADODB.Recordset = New ADODB.Recordset()
		Try
			conn = GetConnection(_c, database)
			objTmp(0) = database
			objTmp(1) = Nothing
			objTmp(2) = cube
			objTmp(3) = dimension
			rs = conn.OpenSchema(ADODB.SchemaEnum.adSchemaDimensions, objTmp)
			Return rs
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
	Public Shared Function GetLevels(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String, ByVal level As String) As ADODB.Recordset
		Dim objTmp() As Object = New Object(5) {}
		Dim rs As ADODB.Recordset = New ADODB.Recordset()
		Try
			conn = GetConnection(_c, database)
			objTmp(0) = database  'catalog name
			objTmp(1) = Nothing  'schema 
			objTmp(2) = cube  'cube
			objTmp(3) = dimension  'dimension
			' The dimension name is reused as the hierarchy restriction, so this only matches a
			' hierarchy whose unique name equals the dimension's; the overload taking a hierarchy
			' builds "[dim].[hier]" instead.
			objTmp(4) = dimension 'hierarchy
			objTmp(5) = level
			rs = conn.OpenSchema(ADODB.SchemaEnum.adSchemaLevels, objTmp)
			Return rs
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try

	End Function
	''' <summary>
	''' Returns a NamedSet only for server sets tied to exactly one dimension. "[Time]" matches
	''' dimension "[Time]", while "[Time],[Product]" splits into two parts and is skipped.
	''' </summary>
	Public Shared Function GetNamedSetsArray(ByVal database As String, ByVal cube As String, ByVal dimension As String) As ArrayList
		Dim res As New ArrayList
		Try
			Dim rs As ADODB.Recordset = GetNamedSets(database, cube)
			Do While rs.EOF = False
				Dim dims As String = CStr(rs.Fields("DIMENSIONS").Value)
				Dim aryDims() As String = dims.Split(","c)
				If aryDims.Length = 1 Then
					dims = aryDims(0)
					If dims = dimension Then
						res.Add(New NamedSet(CStr(rs.Fields("SET_NAME").Value), _
							NamedSet.NamedSetLocation.Server, _
							CStr(rs.Fields("EXPRESSION").Value)))
					End If
				End If
				' Advancing before the next EOF test is what ends the loop; without it the first
				' row repeats forever.
				rs.MoveNext()
			Loop
			Return res
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
	Public Shared Function GetNamedSets(ByVal database As String, ByVal cube As String) As ADODB.Recordset
		Dim objTmp() As Object = New Object(2) {}
		Dim rs As ADODB.Recordset = New ADODB.Recordset()
		Try
			conn = GetConnection(_c, database)
			objTmp(0) = database
			objTmp(1) = Nothing
			objTmp(2) = cube
			rs = conn.OpenSchema(ADODB.SchemaEnum.adSchemaSets, objTmp)
			Return rs
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
	''' <summary>
	''' Seven restrictions in order: catalog, schema, cube, action name, action type, coordinate,
	''' coordinate type. The enums are stored as their integer values.
	''' </summary>
	Public Shared Function GetActions(ByVal database As String, ByVal cube As String, ByVal actionName As String, ByVal actionType As OLAPMetaData.ACTION_TYPE, ByVal coordinate As String, ByVal coordinateType As OLAPMetaData.ACTION_COORDINATE) As ADODB.Recordset
		Dim objTmp() As Object = New Object(6) {}
		Dim rs As ADODB.Recordset = New ADODB.Recordset()
		Try
			conn = GetConnection(_c, database)
			objTmp(0) = database
			objTmp(1) = Nothing
			objTmp(2) = cube
			objTmp(3) = actionName
			objTmp(4) = actionType
			objTmp(5) = coordinate
			objTmp(6) = coordinateType
			rs = conn.OpenSchema(ADODB.SchemaEnum.adSchemaActions, objTmp)
			Return rs
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
	Public Shared Function GetLevels(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String, ByVal hierarchy As String, ByVal level As String) As ADODB.Recordset
		Dim objTmp() As Object = New Object(5) {}
		Dim rs As ADODB.Recordset = New ADODB.Recordset()
		Try
			conn = GetConnection(_c, database)
			objTmp(0) = database  'catalog name
			objTmp(1) = Nothing  'schema 
			objTmp(2) = cube  'cube
			objTmp(3) = dimension  'dimension
			' For dimension "Time" and hierarchy "Fiscal" the hierarchy restriction becomes
			' "[Time].[Fiscal]".
			objTmp(4) = GetDelimitedName(dimension) & "." & GetDelimitedName(hierarchy)  'hierarchy
			objTmp(5) = level
			rs = conn.OpenSchema(ADODB.SchemaEnum.adSchemaLevels, objTmp)
			Return rs
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try

	End Function
	''' <summary>
	''' Wraps the name in square brackets without escaping any bracket inside it; "Year" becomes
	''' "[Year]".
	''' </summary>
	Private Shared Function GetDelimitedName(ByVal name As String) As String
		Try
			Return "[" & name & "]"
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
	''' <summary>
	''' The array has twelve slots. Index 6 is the level number, 8 the member unique name and 11 the
	''' tree operator. The hierarchy slot repeats the dimension, as in the first GetLevels.
	''' </summary>
	Public Shared Function GetMembers(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String, ByVal level As Integer, ByVal uniqueName As String, ByVal treeOperator As Integer) As ADODB.Recordset
		Dim objTmp() As Object = New Object(11) {}
		Dim rs As ADODB.Recordset = New ADODB.Recordset()
		Try
			conn = GetConnection(_c, database)
			objTmp(0) = database
			objTmp(1) = Nothing
			objTmp(2) = cube
			objTmp(3) = dimension
			objTmp(4) = dimension
			objTmp(5) = Nothing
			' When a unique name is given, the level restriction is left empty so the member is
			' found by name at any level. The tree operator then selects which relatives of that
			' member come back.
			If Not uniqueName Is Nothing Then
				objTmp(6) = Nothing
			Else
				objTmp(6) = level
			End If
			objTmp(7) = Nothing
			objTmp(8) = uniqueName
			objTmp(9) = Nothing
			objTmp(10) = Nothing
			objTmp(11) = treeOperator
			rs = conn.OpenSchema(ADODB.SchemaEnum.adSchemaMembers, objTmp)
			Return rs
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
	'GetProperties
	Public Shared Function GetProperties(ByVal database As String, ByVal cube As String, ByVal dimension As String, ByVal hierarchy As String, ByVal level As String) As ADODB.Recordset
		Dim objTmp() As Object = New Object(8) {}
		Dim rs As ADODB.Recordset = New ADODB.Recordset()
		Try
			conn = GetConnection(_c, database)
			objTmp(0) = database
			objTmp(1) = Nothing
			objTmp(2) = cube
			objTmp(3) = dimension
			' An empty or Nothing hierarchy falls back to the plain dimension name. Otherwise it
			' is qualified, for example "[Geo].[City]".
			If Not hierarchy Is Nothing Then
				If hierarchy.Length <> 0 Then
					objTmp(4) = GetDelimitedName(dimension) & "." & GetDelimitedName(hierarchy)
				Else
					objTmp(4) = dimension
				End If
			Else
				objTmp(4) = dimension
			End If

			' The level is always bracketed, so callers pass the bare level name; "Year" is sent
			' as "[Year]".
			objTmp(5) = GetDelimitedName(level)
			objTmp(6) = Nothing
			objTmp(7) = Nothing
			objTmp(8) = Nothing
			rs = conn.OpenSchema(ADODB.SchemaEnum.adSchemaProperties, objTmp)
			Return rs
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
	''' <summary>
	''' Same as the other GetMembers, except the hierarchy restriction is the delimited
	''' "[dimension].[hierarchy]" pair.
	''' </summary>
	Public Shared Function GetMembers(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String, ByVal hierarchy As String, ByVal level As Integer, ByVal uniqueName As String, ByVal treeOperator As Integer) As ADODB.Recordset
		Dim objTmp() As Object = New Object(11) {}
		Dim rs As ADODB.Recordset = New ADODB.Recordset()
		Try
			conn = GetConnection(_c, database)
			objTmp(0) = database
			objTmp(1) = Nothing
			objTmp(2) = cube
			objTmp(3) = dimension
			objTmp(4) = GetDelimitedName(dimension) & "." & GetDelimitedName(hierarchy)
			objTmp(5) = Nothing
			If Not uniqueName Is Nothing Then
				objTmp(6) = Nothing
			Else
				objTmp(6) = level
			End If
			objTmp(7) = Nothing
			objTmp(8) = uniqueName
			objTmp(9) = Nothing
			objTmp(10) = Nothing
			objTmp(11) = treeOperator
			rs = conn.OpenSchema(ADODB.SchemaEnum.adSchemaMembers, objTmp)
			Return rs
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
	''' <summary>
	''' Closes only the connection conn refers to and clears the field. Errors are swallowed and the
	''' function returns Nothing.
	''' </summary>
	Public Shared Function CloseConnection() As Object
		Try
			If Not conn Is Nothing Then
				conn.Close()
				conn = Nothing
			End If
		Catch ex As Exception
		End Try
	End Function
	Public Shared Function GetConnection(ByVal c As Brinolin.OLAP.Data.Connection, ByVal initialCatalog As String) As ADODB.Connection
		Try
			' The connection string comes from the builder aliased as mdp; the catalog is applied
			' afterwards through DefaultDatabase rather than here.
			Dim sConnect As String = mdp.GetConnectionString(c, initialCatalog)
			conn = New ADODB.Connection
			conn.ConnectionString = sConnect
			conn.ConnectionTimeout = COMMAND_TIMEOUT
			conn.CommandTimeout = COMMAND_TIMEOUT
			conn.Open()
			' And does not short-circuit, so initialCatalog.Length is read for every provider. A
			' Nothing catalog fails here even when the type is not Server. GetDatabases
			' passes String.Empty, which skips setting DefaultDatabase.
			If c.ConnType = Brinolin.OLAP.Data.Connection.ConnectionType.Server And Not initialCatalog.Length = 0 Then
				conn.DefaultDatabase = initialCatalog
			End If
			Return conn
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function
#End Region
End Class
Public Class OLAPNode
	Inherits System.Windows.Forms.TreeNode
#Region " Public Enums "
	''' <summary>
	''' The ordinal of each value doubles as its image index: Server is 0, Level is 6 and
	''' CalculatedMember is 10. DimensionGroup and CalculatedMember get fixed indices in Init
	''' instead.
	''' </summary>
	Public Enum OLAPNodeType
		Server
		Database
		Cube
		Dimension
		Member
		Folder
		Level
		PlaceHolder
		FailedConnection
		DimensionGroup
		CalculatedMember
	End Enum
#End Region
#Region " Public Methods "
	Private Sub Init()
		Try
			If _enmOLAPNodeType = OLAPNodeType.Level Then
				' Level nodes offset the image by their depth: with Level = 6 and a depth of 2,
				' the index becomes 8.
				Me.ImageIndex = CInt(_enmOLAPNodeType + CDbl(Me._iLevelDepth))
				Me.SelectedImageIndex = CInt(_enmOLAPNodeType + CDbl(Me._iLevelDepth))
			ElseIf _enmOLAPNodeType = OLAPNodeType.DimensionGroup Then
				Me.ImageIndex = 22
				Me.SelectedImageIndex = 22
			ElseIf _enmOLAPNodeType = OLAPNodeType.CalculatedMember Then
				Me.ImageIndex = 24
				Me.SelectedImageIndex = 24
			ElseIf _enmOLAPNodeType = OLAPNodeType.FailedConnection Then
				'do nothing
			Else
				Me.ImageIndex = CInt(_enmOLAPNodeType)
				Me.SelectedImageIndex = CInt(_enmOLAPNodeType)
			End If
			' Every constructor runs Init, so Hierarchy starts as String.Empty rather than
			' Nothing.
			Me._sHierarchy = String.Empty
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub
	Public Sub New(ByVal nodeType As OLAPNodeType)
		_enmOLAPNodeType = nodeType
		Init()

	End Sub
	Public Sub New(ByVal text As String, ByVal levelDepth As Integer, ByVal nodeType As OLAPNodeType)
		Try
			Me.Text = text
			Me._sCaption = text
			Me._iLevelDepth = CStr(levelDepth)
			Me._enmOLAPNodeType = nodeType
			Init()
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub
	Public Sub New(ByVal text As String, ByVal uniqueName As String, ByVal levelDepth As Integer, ByVal nodeType As OLAPNodeType)
		Try
			Me.Text = text
			Me._sCaption = text
			Me._sUniqueName = uniqueName
			Me._iLevelDepth = CStr(levelDepth)
			Me._enmOLAPNodeType = nodeType
			Init()
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub
	Public Sub New(ByVal text As String, ByVal nodeType As OLAPNodeType)
		' Init overwrites these indices for every type except FailedConnection. Its branch for
		' that type does nothing, so the -1 set here stays.
		If nodeType <> OLAPNodeType.FailedConnection Then
			Me.ImageIndex = CInt(nodeType)
			Me.SelectedImageIndex = CInt(nodeType)
		Else
			Me.ImageIndex = -1
			Me.SelectedImageIndex = -1
		End If
		Me._enmOLAPNodeType = nodeType
		MyBase.Text = text
		Me._sCaption = text
		Init()
	End Sub
#End Region
#Region " Public Member Properties "
	Public Property Conn() As Brinolin.OLAP.Data.Connection
		Get
			Return _conn
		End Get
		Set(ByVal Value As Brinolin.OLAP.Data.Connection)
			_conn = Value
		End Set
	End Property
	''' <summary>
	''' Shadows rather than overrides, so the Dimension value replaces the text only when accessed
	''' through an OLAPNode reference. Code using the base TreeNode still sees the displayed text.
	''' </summary>
	Public Shadows Property Text() As String
		Get
			If _enmOLAPNodeType = OLAPNodeType.Dimension Then
				Return Dimension
			Else
				Return MyBase.Text
			End If
		End Get
		Set(ByVal Value As String)
			MyBase.Text = Value
		End Set
	End Property
	Public Property UniqueName() As String
		Get
			Return _sUniqueName
		End Get
		Set(ByVal Value As String)
			_sUniqueName = Value
		End Set
	End Property
	Public Property Hierarchy() As String
		Get
			Return _sHierarchy
		End Get
		Set(ByVal Value As String)
			_sHierarchy = Value
		End Set
	End Property
	Public Property Dimension() As String
		Get
			Return _sDimension
		End Get
		Set(ByVal Value As String)
			_sDimension = Value
		End Set
	End Property
	Public ReadOnly Property LevelDepth() As Integer
		Get
			' The depth is kept as a string and converted back here; the constructors store it
			' with CStr.
			Return CInt(_iLevelDepth)
		End Get
	End Property
	Public ReadOnly Property NodeType() As OLAPNodeType
		Get
			Return _enmOLAPNodeType
		End Get
	End Property
	Public Property OlapProvider() As String
		Get
			Return _sProvider
		End Get
		Set(ByVal Value As String)
			_sProvider = Value
		End Set
	End Property
	''' <summary>
	''' Uses the shadowed Text, so a Dimension node's string is its Dimension property, which is
	''' Nothing until assigned.
	''' </summary>
	Public Overrides Function ToString() As String
		Return Me.Text
	End Function
#End Region
#Region " Private Members "
	Private _sUniqueName As String
	Private _sCaption As String
	Private _iLevelDepth As String
	Private _sProvider As String
	Private _sHierarchy As String
	Private _conn As Brinolin.OLAP.Data.Connection
	Private _sDimension As String
	Private _imgOLAP As Image
	Private _enmOLAPNodeType As OLAPNodeType
#End Region
End Class
End Namespace
