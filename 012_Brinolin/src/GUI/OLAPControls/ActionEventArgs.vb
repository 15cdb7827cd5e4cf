' Carries the context of an OLAP action to whoever handles it: server, database and cube names,
' the connection, the kind and name of the targeted object, and the context menu involved. Every
' value is set once by the constructor and is exposed only through read-only properties, so a
' handler cannot change what the sender passed.
Namespace GUI.OLAPControls

    Public Class ActionEventArgs

        Private _sServer As String
        Private _sDatabase As String
        Private _sCube As String
        Private _sActionObjectName As String
        Private _enmActionObject As ActionObject
        Private _ctxMenu As ContextMenu
        Private _conn As OLAP.Data.Connection
        ''' <summary>
        ''' Kind of cube element an action applies to; ActionObjectType reports which kind, and
        ''' ActionObjectName names that element.
        ''' </summary>
        Public Enum ActionObject
            Cube
            Dimension
            Level
            Cell
            NamedSet
            Member
        End Enum
        ''' <summary>
        ''' Stores each argument as given, with no checks, so any of them may be Nothing.
        ''' </summary>
        Sub New(ByVal server As String, ByVal database As String, ByVal cube As String, _
        ByVal conn As OLAP.Data.Connection, ByVal ActionObjectType As ActionObject, _
        ByVal aoName As String, ByVal ctxMenu As ContextMenu)
            _sServer = server
            _sDatabase = database
            _sCube = cube
            _enmActionObject = ActionObjectType
            _sActionObjectName = aoName
            _ctxMenu = ctxMenu
            _conn = conn
        End Sub

        Public ReadOnly Property Server() As String
            Get
                Return _sServer
            End Get
        End Property

        Public ReadOnly Property Database() As String
            Get
                Return _sDatabase
            End Get
        End Property

        Public ReadOnly Property Cube() As String
            Get
                Return _sCube
            End Get
        End Property
        Public ReadOnly Property ActionObjectName() As String
            Get
                Return _sActionObjectName
            End Get
        End Property
        Public ReadOnly Property ActionObjectType() As ActionObject
            Get
                Return _enmActionObject
            End Get
        End Property
        Public ReadOnly Property ContextMenu() As ContextMenu
            Get
                Return _ctxMenu
            End Get
        End Property
        Public ReadOnly Property Conn() As OLAP.Data.Connection
            Get
                Return _conn
            End Get
        End Property



    End Class
End Namespace
