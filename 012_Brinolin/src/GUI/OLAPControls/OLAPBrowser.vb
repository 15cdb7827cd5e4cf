' Implements a tree view that browses OLAP metadata as a chain of levels: a Servers folder, then
' servers, databases, cubes, dimension groups, one dimension node per hierarchy, levels and
' members. Each layer is read from OLAPMetaData schema recordsets. Connect adds a server with its
' databases and loads each database's cubes at once. Every deeper layer is fetched only when a
' node whose first child is a placeholder is expanded, through OnBeforeExpand into the private
' BeforeExpand. Before each metadata call the shared OLAPMetaData.ConnectionObj is pointed at the
' owning server's connection and then closed in a Finally block, so metadata calls must run one at
' a time against that shared state. Lookups find nodes either by names, walking down from the
' Servers folder, or by walking up Parent links to an ancestor of a given type, while mouse
' handlers turn clicks into context menus and drag events.
Imports System.ComponentModel
Imports System.Text
Imports ADODB
Imports ADOMD
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Data

Namespace GUI.OLAPControls

   ''' <summary>
   ''' Node (0) of the tree is treated as the Servers folder: every server or failed-connection node
   ''' sits directly under it, and most lookups here start by indexing Nodes(0), so a root node must
   ''' exist before any of them is called, otherwise the indexing throws and the error is rewrapped.
   ''' </summary>
   Public Class OLAPBrowser

      ' events
      Public Event BeforeDisconnectingServer(ByVal sender As Object, ByVal e As OLAPBrowserEventArgs)
      ''' <summary>
      ''' Raised by DisconnectExt after the node was removed, carrying the server name and the
      ''' node's OlapProvider; it fires whenever a node with that text was found, failed-connection
      ''' nodes included.
      ''' </summary>
      Public Event AfterDisconnectingServer(ByVal sender As Object, ByVal e As OLAPBrowserEventArgs)
      ''' <summary>
      ''' Raised at the end of Connect, only when the catalogs were listed and every database's
      ''' cubes loaded without an exception.
      ''' </summary>
      Public Event AfterConnectingServer(ByVal sender As Object, ByVal e As OLAPBrowserEventArgs)
      ''' <summary>
      ''' Raised on a single left click on a dimension node, with server, database and cube names
      ''' taken from the node's ancestors and the dimension and hierarchy from the node's own
      ''' properties.
      ''' </summary>
      Public Event DimensionDragged(ByVal sender As Object, ByVal e As DimensionEventArgs)
      ''' <summary>
      ''' Raised before the right-click menu is shown for cube, dimension, level and member nodes,
      ''' handing the menu to handlers so they can add action items to it.
      ''' </summary>
      Public Event ActionContextMenuBeforeDisplayed(ByVal sender As Object, ByVal e As ActionEventArgs)
      Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs)
      ''' <summary>
      ''' Raised from OnBeforeExpand, OnMouseUp, AfterExpand and AfterCollapse, so listeners can end
      ''' any dimension drag that is in progress.
      ''' </summary>
      Public Event DimensionDraggedEnd(ByVal sender As Object, ByVal e As System.EventArgs)
      ''' <summary>
      ''' Raised on a single left click on a member node, after the member's unique name has been
      ''' confirmed by an MDX query against its server.
      ''' </summary>
      Public Event MemberDragged(ByVal sender As Object, ByVal e As MemberClickedEventArgs)
      Public Event MemberDraggedEnd(ByVal sender As Object, ByVal e As System.EventArgs)
      Public Event MemberClicked(ByVal sender As Object, ByVal e As MemberClickedEventArgs)

      Public Enum DialogType
         ConnectToServer
      End Enum

#Region " member variables"
      Private _sServer As String       ' name of the server
#End Region

#Region "Member type declarations"
      ''' <summary>
      ''' Set to True by a successful Connect and back to False only when DisconnectExt leaves the
      ''' Servers folder empty; a failed connection leaves the flag as it was.
      ''' </summary>
      Private _bConnected As Boolean      ' flag to indicate whether or not the treeview is connected to a datasource   
#End Region

#Region "Constructors"
      Public Sub New()
         MyBase.New()

         InitializeComponent()

         ' custom initialization code goes here
         Init()
      End Sub

#End Region

#Region "Init"
      ''' <summary>
      ''' Called once from the constructor after InitializeComponent has run, so imgList is assigned
      ''' as the tree's image list only after component setup.
      ''' </summary>
      Private Sub Init()
         Try
            '  initial property settings 
            '  intially not connected to a datasource
            _bConnected = False
            Dock = DockStyle.Fill
            ImageList = imgList
            BorderStyle = BorderStyle.Fixed3D
         Catch e As Exception
            ' Same pattern as the rest of the class: a new Exception with the same message and the
            ' original kept as InnerException, which OnBeforeExpand later unwraps with
            ' GetBaseException to show the innermost message.
            Throw New Exception(e.Message, e)
         End Try
      End Sub
#End Region

#Region "Connect(ByVal provider As Brinolin.GUI.Controls.ClientHelper.ProviderType)"
      ' function that displays a connection dialog to connect to a datasource
      <CustomMenuItem("Connect To Olap Server...", 0)> _
      Public Sub ConnectExt()
         Try
            ' The dialog receives this browser instance; it is disposed here once the modal dialog
            ' returns, whatever the user chose in it.
            Dim dlg As frmAddServer = New frmAddServer(Me)
            dlg.ShowDialog()
            dlg.Dispose()
         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Sub
#End Region

#Region "Disconnect()"
      ' function that disconnects a completely connected datasource
      <CustomMenuItem("Disconnect Olap Server...", 1)> _
      Public Sub Disconnect()
         Try
            Dim nodeServer As TreeNode
            Dim nodeServers As TreeNodeCollection

            ' get the servers
            nodeServers = Me.GetServers
            ' Names are gathered as plain strings for the picker; failed-connection nodes are
            ' included because they also sit under the Servers folder.
            Dim arrList As ArrayList = New ArrayList
            For Each nodeServer In nodeServers
               arrList.Add(nodeServer.Text)
            Next

            If arrList.Count = 0 Then
               MessageBox.Show("There are no available servers.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
               Exit Sub
            Else
               Dim sServer As String
               ' Only a non-Nothing choice from the picker is passed on to DisconnectExt; any
               ' other outcome leaves the tree untouched.
               sServer = CType(ControlHelper.GetItem("Claudia 2005", "Disconnect OLAP Server", "Servers:", arrList), String)

               If Not sServer Is Nothing Then
                  DisconnectExt(sServer)
               End If

            End If

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Sub
#End Region

#Region "Connect(ByVal server As String, ByVal provider As String, ByVal database As String, ByVal securityInfo As Boolean)"
      ' function that connects to a datasource
      Public Sub Connect(ByVal conn As Brinolin.OLAP.Data.Connection)
         ' The server node is built and added to the tree before any server call, so on failure
         ' HandleFailedConnection can find its parent and swap it for a failed-connection node.
         ' Trace of a failure in GetDatabases: the inner Catch replaces the node and rethrows; the
         ' outer Catch then calls HandleFailedConnection again with the same, now detached node,
         ' whose Parent is Nothing, so that second call returns without change.
         Dim nodeServer As OLAPNode
         Dim nodeDatabase As OLAPNode
         Dim nodeConnectionRoot As OLAPNode
         Dim sDatabase As String
         Dim rs As Recordset

         Try


            Dim sServer As String
            sServer = conn.Server

            ' your new connection will always be added to the 
            ' Servers-folder in the browser. So you need this 
            ' nodeConnectionRoot to be able to add nodes to him.
            nodeConnectionRoot = CType(Me.Nodes(0), OLAPNode)

            ' create the node and set it's properties
            nodeServer = New OLAPNode(sServer, OLAPNode.OLAPNodeType.Server)
            nodeServer.Conn = conn

            ' add the just created node to the root node
            nodeConnectionRoot.Nodes.Add(nodeServer)

            '' set the just created connection as the active db connection so
            ''  we can use the client helper functions from the metadata namespace
            OLAPMetaData.ConnectionObj = CType(nodeServer.Conn.Clone, Brinolin.OLAP.Data.Connection)

            '
            ' connect to the server and set active catalog to nothing
            '
            ' to connect to the datasource

            Try
               ' Returns one row per catalog; an error here is caught so the half-built server
               ' node is turned into a failed-connection node before the error propagates to the
               ' caller.
               rs = OLAPMetaData.GetDatabases()

            Catch e As System.Exception

               HandleFailedConnection(nodeServer)
               Throw New Exception(e.Message, e)

            End Try

            '
            ' populate the treeview
            '
            Do While Not rs.EOF
               sDatabase = Convert.ToString(rs.Fields("CATALOG_NAME").Value)

               ' Each database gets a single PlaceHolder child; BeforeExpand treats such a first
               ' child as the sign that the layer below has not been loaded yet.
               nodeDatabase = New OLAPNode(sDatabase, OLAPNode.OLAPNodeType.Database)
               nodeServer.Nodes.Add(nodeDatabase)
               nodeDatabase.Nodes.Add(New OLAPNode(OLAPNode.OLAPNodeType.PlaceHolder))


               ''  got next db
               rs.MoveNext()
            Loop

            ' close the recordset 
            rs.Close()

            ' Each database is loaded by calling BeforeExpand directly, which swaps its
            ' placeholder for cube nodes now rather than on the first click; this direct call
            ' raises none of the tree's expand events, and an error in any database fails the
            ' whole Connect.
            For Each nodeDatabase In nodeServer.Nodes


               BeforeExpand(New TreeViewCancelEventArgs(CType(nodeDatabase, TreeNode), False, TreeViewAction.ByMouse))
            Next

            ' expand the root nodes
            nodeConnectionRoot.Expand()
            nodeServer.Expand()

            ' Only the first database is expanded on screen; a server with no catalogs has no
            ' FirstNode, so the expand is guarded by the child count.
            If nodeServer.GetNodeCount(False) > 0 Then
               nodeServer.FirstNode.Expand()
            End If

            _bConnected = True

            ' raise event
            RaiseEvent AfterConnectingServer(Me, New OLAPBrowserEventArgs(conn.Server, conn.Provider))

         Catch e As System.Exception
            HandleFailedConnection(nodeServer)
            Throw New Exception(e.Message, e)

         Finally
            ' close the active connection
            OLAPMetaData.CloseConnection()
         End Try
      End Sub

      ''' <summary>
      ''' Replaces a server node with a FailedConnection node of the same server name that holds the
      ''' same connection, so the entry stays visible and can still be refreshed or disconnected by
      ''' name. It returns without change when the node is Nothing or already detached from a
      ''' parent.
      ''' </summary>
      Private Sub HandleFailedConnection(ByVal nodeServer As OLAPNode)
         Try
            Dim connection As Brinolin.OLAP.Data.Connection
            Dim nodeRoot As OLAPNode

            If nodeServer Is Nothing Then
               Exit Sub
            End If

            nodeRoot = CType(nodeServer.Parent, OLAPNode)

            If nodeRoot Is Nothing Then
               Exit Sub
            End If

            ' The connection is read before Remove so it can be attached to the replacement node.
            connection = nodeServer.Conn

            nodeServer.Remove()


            ' Reassigning the parameter does not change the caller's variable, which keeps
            ' referring to the removed node.
            nodeServer = New OLAPNode(nodeServer.Conn.Server, OLAPNode.OLAPNodeType.FailedConnection)
            nodeServer.Conn = connection
            nodeRoot.Nodes.Add(nodeServer)

            nodeRoot.Expand()

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Sub
#End Region

#Region "Disconnect() and RefreshServer()"
      ''' <summary>
      ''' Matches by node text under the Servers folder, so it returns True for failed-connection
      ''' nodes as well as for live servers.
      ''' </summary>
      Public Function ExistsServer(ByVal server As String) As Boolean
         Try

            Dim nodeServer As OLAPNode

            nodeServer = GetServer(server)
            If nodeServer Is Nothing Then
               Return False
            Else
               Return True
            End If

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function

      ' function that disconnects a completely connected datasource
      Public Sub DisconnectExt(ByVal server As String)
         ' The event args start with an empty provider because the node is not looked up until
         ' handlers have had the chance to set Cancel.
         Try

            Dim nodeServer As OLAPNode
            Dim e As OLAPBrowserEventArgs = New OLAPBrowserEventArgs(server, String.Empty)


            RaiseEvent BeforeDisconnectingServer(Me, e)

            '   If the user does not want to cancel the disconnection proceed
            If Not e.Cancel Then


               ' An unknown name is not treated as an error: nothing is removed and no After event
               ' is raised.
               nodeServer = GetServer(server)

               ' If the server is not connected are you trying to disconnect a dead node just get rid of it
               ' The node lies under the Servers folder: Mono's Nodes.Remove only removes its own children.
               If Not nodeServer Is Nothing Then
                  nodeServer.Remove()
               End If

               ' Connected is cleared only once no server or failed-connection node is left under
               ' the Servers folder.
               If Me.Nodes(0).GetNodeCount(False) = 0 Then
                  _bConnected = False
               End If


               ' only active servers will raise the AfterDisconnectingServer event.  All others are just dead nodes.

               If Not nodeServer Is Nothing Then
                  RaiseEvent AfterDisconnectingServer(Me, New OLAPBrowserEventArgs(server, nodeServer.OlapProvider))
               End If


            End If

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Sub
#End Region

#Region "RefreshServer(ByVal server As String)"
      Public Sub RefreshServer(ByVal server As String)
         Try
            ' The connection is read before DisconnectExt because disconnecting removes the node
            ' that holds it; the same object is then passed to Connect, which attaches it to the
            ' new node. If a handler cancels BeforeDisconnectingServer, the old node stays and
            ' Connect still adds a second node with the same name.
            Dim conn As Brinolin.OLAP.Data.Connection = GetConnectionObject(server)
            DisconnectExt(server)
            Connect(conn)

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Sub
#End Region

      ''' <summary>
      ''' Rebuilds every entry under the Servers folder in two passes: first all entries are
      ''' disconnected, then each is reconnected from a clone of its connection that was taken
      ''' before the removal.
      ''' </summary>
      Public Sub RefreshBrowser()
         Try

            Dim conn As Brinolin.OLAP.Data.Connection
            Dim i As Integer
            Dim nodeServer As OLAPNode
            Dim ServerName As ArrayList = New ArrayList()
            Dim arrConnections As ArrayList = New ArrayList()
            Dim s As String
            Dim e As Exception

            ' Indexing by position walks the folder's children while they are still in place;
            ' nothing is removed until the next loop.
            For i = 0 To (Me.Nodes(0).GetNodeCount(False) - 1)
               nodeServer = DirectCast(Me.Nodes(0).Nodes(i), OLAPNode)

               ServerName.Add(nodeServer.Text)

               'Connection objects are all are reference types therefore we have to clone them to get a true copy 
               'of the original object, cloned objects have a diferent reference from the original.
               conn = CType(Me.GetConnectionObject(nodeServer.Text).Clone(), Brinolin.OLAP.Data.Connection)

               arrConnections.Add(conn)
            Next


            ' Disconnecting goes through DisconnectExt, so each removal raises
            ' BeforeDisconnectingServer and can be cancelled by a handler.
            For Each s In ServerName
               DisconnectExt(s)
            Next

            ' Errors from Connect are swallowed so one unreachable server does not stop the
            ' others; Connect has already turned such an entry into a failed-connection node.
            ' ServerName.IndexOf returns the first match, so two entries with the same name both
            ' reconnect with the first one's connection.
            For Each s In ServerName
               Try
                  Me.Connect(CType(arrConnections(ServerName.IndexOf(s)), Brinolin.OLAP.Data.Connection))

               Catch e

               End Try

            Next

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Sub

#Region "GetServers() -> all servers"
      ' function that returns all the servers, not simply the folders

      <Description("Gets all the servers currently connected to.")> _
      Public Function GetServers() As TreeNodeCollection
         Try
            ' Returns the live child collection of the Servers folder, so later changes to the
            ' tree show up in it and removing items from it changes the tree.
            Return Me.Nodes(0).Nodes

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function
#End Region

#Region "GetServerCount() -> amount of servers"
      ' function that returns the number of servers

      Public Function GetServerCount() As Integer
         Try
            Dim iServerCount As Integer

            ' Counts only direct children (GetNodeCount(False)), that is server and
            ' failed-connection nodes, not their databases or anything below.
            iServerCount = Me.Nodes(0).GetNodeCount(False)
            Return iServerCount

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function
#End Region

#Region "GetServer(ByVal server As String) -> a particular server"
      ' function that returns a server
      ' properties:
      ' server  - name of the server
      Public Function GetServer(ByVal server As String) As OLAPNode
         Try
            Dim nodeServer As OLAPNode
            Dim bServer As Boolean = False

            ' Linear scan by display text; the first exact match wins, and the flag keeps the loop
            ' variable from being returned when nothing matched.
            For Each nodeServer In Me.Nodes(0).Nodes
               If nodeServer.Text = server Then
                  bServer = True
                  Exit For
               End If
            Next

            If bServer Then
               Return nodeServer
            Else
               Return Nothing
            End If
         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function
#End Region

#Region "GetDatabases(ByVal server As String) -> all the databases of a particular server"
      ''' <summary>
      ''' Returns the live children of the named entry: database nodes for a connected server, an
      ''' empty collection for a failed-connection node, Nothing for an unknown name.
      ''' </summary>
      Public Function GetDatabases(ByVal server As String) As TreeNodeCollection
         Try

            Dim nodeServer As OLAPNode

            nodeServer = GetServer(server)
            If Not nodeServer Is Nothing Then
               Return nodeServer.Nodes
            Else
               Return Nothing
            End If

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function
#End Region

#Region "GetDatabase(ByVal server As String, ByVal database As String) -> a particular database of a particular server"
      ''' <summary>
      ''' Two-step lookup by names; Nothing is returned when either the server or the database is
      ''' missing.
      ''' </summary>
      Public Function GetDatabase(ByVal server As String, ByVal database As String) As OLAPNode
         Try

            Dim nodeDatabase As OLAPNode
            Dim nodeServer As OLAPNode
            Dim bDatabase As Boolean = False


            nodeServer = GetServer(server)
            If Not nodeServer Is Nothing Then

               For Each nodeDatabase In nodeServer.Nodes
                  If nodeDatabase.Text = database Then
                     bDatabase = True
                     Exit For
                  End If
               Next

               If bDatabase Then
                  Return nodeDatabase
               Else
                  Return Nothing
               End If

            Else
               Return Nothing
            End If

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function

      ''' <summary>
      ''' Walks up Parent links until a Database node is reached, and the node itself counts if it
      ''' is one. On a node with no Database ancestor the walk reaches Nothing and the NodeType
      ''' access throws, which is rewrapped like every other error here.
      ''' </summary>
      Public Function GetDatabase(ByVal node As OLAPNode) As OLAPNode
         Try
            Dim nodeTraveller As OLAPNode

            nodeTraveller = node

            Do While nodeTraveller.NodeType <> OLAPNode.OLAPNodeType.Database
               nodeTraveller = CType(nodeTraveller.Parent, OLAPNode)
            Loop

            Return nodeTraveller

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function

#End Region

#Region "GetCubes() As ArrayList -> all available cubes from all servers"

      ''' <summary>
      ''' Collects cube nodes from every database of every server; the middle loop variable named
      ''' nodeDimension holds database nodes, and failed-connection entries contribute nothing
      ''' because they have no children.
      ''' </summary>
      Public Function GetCubes() As ArrayList
         Try

            Dim nodeCube As OLAPNode
            Dim arrCubes As ArrayList = New ArrayList()
            Dim nodeDimension As OLAPNode
            Dim nodeServer As OLAPNode
            Dim nodeServers As TreeNodeCollection


            ' get the servers
            nodeServers = Me.GetServers
            For Each nodeServer In nodeServers

               '' keep adding cubes from other databases
               For Each nodeDimension In nodeServer.Nodes
                  For Each nodeCube In nodeDimension.Nodes
                     arrCubes.Add(nodeCube)
                  Next
               Next
            Next

            Return arrCubes

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function
#End Region

#Region "GetCubes(ByVal server As String, ByVal database As String) -> all cubes of a particular database of a particular server"

      ''' <summary>
      ''' Returns the live cube nodes of one database, or Nothing when the server or database is
      ''' unknown.
      ''' </summary>
      Public Function GetCubes(ByVal server As String, ByVal database As String) As TreeNodeCollection
         Try
            Dim node As OLAPNode

            node = GetDatabase(server, database)
            If Not node Is Nothing Then
               Return node.Nodes()
            Else
               Return Nothing
            End If

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function
#End Region

      ''' <summary>
      ''' Same upward walk as GetDatabase(node), stopping at the first Cube node; it throws when
      ''' started above a cube.
      ''' </summary>
      Public Function GetCube(ByVal node As OLAPNode) As OLAPNode
         Try
            Dim nodeTraveller As OLAPNode

            nodeTraveller = node

            Do While nodeTraveller.NodeType <> OLAPNode.OLAPNodeType.Cube
               nodeTraveller = CType(nodeTraveller.Parent, OLAPNode)
            Loop

            Return nodeTraveller

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function

      ''' <summary>
      ''' Upward walk to the first Server node; a FailedConnection node is of a different type, so
      ''' this walk succeeds only from nodes below a connected server.
      ''' </summary>
      Public Function GetServer(ByVal node As OLAPNode) As OLAPNode
         Try
            Dim nodeTraveller As OLAPNode

            nodeTraveller = node

            Do While nodeTraveller.NodeType <> OLAPNode.OLAPNodeType.Server
               nodeTraveller = CType(nodeTraveller.Parent, OLAPNode)
            Loop

            Return nodeTraveller

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function

#Region "GetCube(ByVal server As String, ByVal database As String, ByVal cube As String) -> a particular cube of a particular database of a particular server"
      ''' <summary>
      ''' Lookup by names down three levels; any missing name along the way yields Nothing.
      ''' </summary>
      Public Function GetCube(ByVal server As String, ByVal database As String, ByVal cube As String) As OLAPNode
         Try
            Dim nodeCube As OLAPNode
            Dim nodeDatabase As OLAPNode
            Dim bCube As Boolean = False

            nodeDatabase = GetDatabase(server, database)
            If Not nodeDatabase Is Nothing Then

               For Each nodeCube In nodeDatabase.Nodes
                  If nodeCube.Text = cube Then
                     bCube = True
                     Exit For
                  End If
               Next

               If bCube Then
                  Return nodeCube
               Else
                  Return Nothing
               End If
            Else
               Return Nothing
            End If

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function
#End Region

#Region "GetDimensions(ByVal server As String, ByVal database As String, ByVal cube As String) -> all dimensions of a particular cube of a particular database of a particular server"
      ''' <summary>
      ''' Flattens the two levels below a cube, dimension groups and their per-hierarchy dimension
      ''' nodes, into one list. A cube not yet expanded has only its placeholder child, which itself
      ''' has no children, so the list comes back empty rather than Nothing.
      ''' </summary>
      Public Function GetDimensions(ByVal server As String, ByVal database As String, ByVal cube As String) As ArrayList
         Try

            Dim arrDimensions As ArrayList = New ArrayList
            Dim nodeDimensionGroup As OLAPNode
            Dim nodeDimension As OLAPNode
            Dim nodeCube As OLAPNode

            nodeCube = GetCube(server, database, cube)
            If Not nodeCube Is Nothing Then
               For Each nodeDimensionGroup In nodeCube.Nodes
                  For Each nodeDimension In nodeDimensionGroup.Nodes
                     arrDimensions.Add(nodeDimension)
                  Next
               Next

               Return arrDimensions
            Else
               Return Nothing
            End If

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function

      ''' <summary>
      ''' Builds one DimensionGroup per dimension node, not per group node, from the node's
      ''' Dimension and Hierarchy properties; a dimension with hierarchies Fiscal and Calendar
      ''' yields two entries.
      ''' </summary>
      Public Function GetDimensionGroups(ByVal server As String, ByVal database As String, ByVal cube As String) As ArrayList
         Try
            Dim arrDimensionGroups As ArrayList = New ArrayList
            Dim nodeDimensionGroup As OLAPNode
            Dim nodeDimension As OLAPNode
            Dim nodeCube As OLAPNode

            nodeCube = GetCube(server, database, cube)
            If Not nodeCube Is Nothing Then
               For Each nodeDimensionGroup In nodeCube.Nodes
                  For Each nodeDimension In nodeDimensionGroup.Nodes
                     arrDimensionGroups.Add(New DimensionGroup(nodeDimension.Dimension, nodeDimension.Hierarchy))
                  Next
               Next

               Return arrDimensionGroups
            Else
               Return Nothing
            End If

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function
#End Region


      ''' <summary>
      ''' Upward walk to the first Dimension node, used by the expand and click handlers to read
      ''' Dimension and Hierarchy for any level or member below it.
      ''' </summary>
      Public Function GetDimension(ByVal node As OLAPNode) As OLAPNode
         Try
            Dim nodeTraveller As OLAPNode

            nodeTraveller = node
            '' keep going up untill we hit dimension node type
            Do While nodeTraveller.NodeType <> OLAPNode.OLAPNodeType.Dimension
               nodeTraveller = CType(nodeTraveller.Parent, OLAPNode)
            Loop

            Return nodeTraveller

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function

#Region "GetDimension(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String) -> a particular dimension of a particular cube of a particular database of a particular server"
      ''' <summary>
      ''' A dimension node is identified by the pair of Dimension and Hierarchy, since one group
      ''' node holds a node per hierarchy; a dimension without hierarchies is matched with an empty
      ''' hierarchy string.
      ''' </summary>
      Friend Function GetDimension(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String, ByVal hierarchy As String) As OLAPNode
         Try
            Dim nodeDimension As OLAPNode
            Dim nodeDimensionGroup As OLAPNode
            Dim nodeCube As OLAPNode
            Dim bDimension As Boolean = False

            nodeCube = GetCube(server, database, cube)
            If Not nodeCube Is Nothing Then
               For Each nodeDimensionGroup In nodeCube.Nodes
                  For Each nodeDimension In nodeDimensionGroup.Nodes
                     If nodeDimension.Dimension = dimension And nodeDimension.Hierarchy = hierarchy Then
                        bDimension = True
                        ' Exit For leaves only the inner loop; the flag check below stops the
                        ' outer loop while nodeDimension still points at the match.
                        Exit For
                     End If

                  Next
                  If bDimension Then
                     Exit For
                  End If
               Next

               If bDimension Then
                  Return nodeDimension
               Else
                  Return Nothing
               End If
            Else
               Return Nothing
            End If

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function
#End Region

#Region "GetMeasures(ByVal server As string, byVal database as string, byVal cube as string) -> Array of strings"
      Public Function GetMeasures(ByVal server As String, ByVal database As String, ByVal cube As String) As ArrayList
         Try
            Dim nodeLevels As OLAPNode
            Dim nodeMeasuresLevel As OLAPNode
            Dim arrMeasures As ArrayList = New ArrayList()

            ' Looks for a level whose display text is MeasuresLevel under the Measures dimension
            ' with an empty hierarchy; level text comes from the server's LEVEL_NAME column, so
            ' the list stays empty when no level carries that name.
            nodeLevels = GetLevel(server, database, cube, "Measures", String.Empty, "MeasuresLevel")
            If Not nodeLevels Is Nothing Then

               ' Expanding raises OnBeforeExpand, which loads the member nodes if the level still
               ' holds its placeholder, so the loop below sees loaded members rather than the
               ' placeholder.
               nodeLevels.Expand()
               For Each nodeMeasuresLevel In nodeLevels.Nodes
                  arrMeasures.Add(nodeMeasuresLevel.UniqueName)
               Next
            End If


            Return arrMeasures

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function
#End Region

#Region "GetLevel(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String, ByVal level As String) -> a particular level of a particular dimension of a particular cube of a particular database of a particular server"
      ''' <summary>
      ''' Matches a level by display text among the children of the dimension node found by name and
      ''' hierarchy; Nothing when either lookup fails.
      ''' </summary>
      Friend Function GetLevel(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String, ByVal hierarchy As String, ByVal level As String) As OLAPNode
         Try
            Dim nodeGrossLevel As OLAPNode
            Dim nodeDimension As OLAPNode
            Dim bLevel As Boolean = False

            nodeDimension = Me.GetDimension(server, database, cube, dimension, hierarchy)
            If Not nodeDimension Is Nothing Then

               For Each nodeGrossLevel In nodeDimension.Nodes
                  If nodeGrossLevel.Text = level Then
                     bLevel = True
                     Exit For
                  End If
               Next
               If bLevel Then
                  Return nodeGrossLevel
               Else
                  Return Nothing
               End If

            Else
               Return Nothing
            End If

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function

      ''' <summary>
      ''' Upward walk to the first Level node; a member's level is found this way in the Member
      ''' branch of BeforeExpand.
      ''' </summary>
      Friend Function GetLevel(ByVal node As OLAPNode) As OLAPNode
         Try
            Dim nodeTraveller As OLAPNode
            nodeTraveller = node
            Do While nodeTraveller.NodeType <> OLAPNode.OLAPNodeType.Level
               nodeTraveller = CType(nodeTraveller.Parent, OLAPNode)
            Loop

            Return nodeTraveller

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function

#End Region

#Region "GetLevels(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String) -> all the levels of a particular dimension of a particular cube of a particular database of a particular server"
      ''' <summary>
      ''' Returns the live level nodes of one dimension hierarchy, which are still only a
      ''' placeholder if that dimension has never been expanded.
      ''' </summary>
      Public Function GetLevels(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String, ByVal hierarchy As String) As TreeNodeCollection
         Try

            Dim nodeDimension As OLAPNode

            nodeDimension = GetDimension(server, database, cube, dimension, hierarchy)

            If Not nodeDimension Is Nothing Then
               Return nodeDimension.Nodes
            Else
               Return Nothing
            End If

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function
#End Region


      ''' <summary>
      ''' Reflects _bConnected: True after any successful Connect until the Servers folder becomes
      ''' empty again.
      ''' </summary>
      Public ReadOnly Property Connected() As Boolean
         Get
            Return _bConnected
         End Get

      End Property
#Region "OnBeforeExpand Sub"
      ''' <summary>
      ''' Entry point for every expand: it ends any drag in progress, loads the layer below through
      ''' BeforeExpand, and on failure cancels the expand, resets the node to a single placeholder
      ''' so the next attempt reloads, and shows the innermost exception message.
      ''' </summary>
      Protected Overloads Overrides Sub OnBeforeExpand(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
         Try


            RaiseEvent DimensionDraggedEnd(Me, New System.EventArgs)



            RaiseEvent MemberDraggedEnd(Me, New System.EventArgs)

            BeforeExpand(e)
            e.Cancel = False
         Catch ex As Exception

            e.Cancel = True
            ' Clearing and re-adding the placeholder undoes a partial load, since BeforeExpand
            ' removes the placeholder before reading rows and may have added some children before
            ' failing.
            e.Node.Nodes.Clear()
            e.Node.Nodes.Add(New OLAPNode(OLAPNode.OLAPNodeType.PlaceHolder))

            MessageBox.Show(ex.GetBaseException().Message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
         End Try
      End Sub
#End Region

#Region "BeforeExpand Event"
      ''' <summary>
      ''' Lazy loader keyed on the node's type. It works only when the node's first child is a
      ''' PlaceHolder, removes it, points OLAPMetaData.ConnectionObj at the owning server's
      ''' connection, and adds one child per row of the matching schema recordset. Database yields
      ''' cubes, Cube yields dimension groups with one dimension node per hierarchy, Dimension
      ''' yields levels, and Level or Member yields members.
      ''' </summary>
      Private Shadows Sub BeforeExpand(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)


         Dim rs As Recordset

         Try

            ' perform some presentation logics
            Me.SuspendLayout()


            ' new variables to make the code easier to read
            Dim sCube As String
            Dim sDimension As String
            Dim sLevel As String
            Dim sHierarchy As String
            Dim sMember As String
            Dim sMemberUniqueName As String
            Dim iMemberType As Integer
            Dim sDescription As String
            Dim iChildrenCnt As Integer
            Dim iLevelDepth As Integer
            ' variable declarations
            Dim iNo As Integer
            Dim nodeFromCriteria As OLAPNode
            Dim nodeCube As OLAPNode
            Dim nodeDimensionGroup As OLAPNode
            Dim nodeDimension As OLAPNode
            Dim nodeLevel As OLAPNode
            Dim nodeMember As OLAPNode

            nodeFromCriteria = CType(e.Node, OLAPNode)

            '
            ' only perform the rest of the code
            ' if not already expanded
            If nodeFromCriteria.GetNodeCount(False) = 0 Then Exit Sub

            ' A node without children is a leaf, such as a member whose CHILDREN_CARDINALITY was 0
            ' or a failed-connection node, and is left alone by the check above.
            Dim nodeEvenNewer As OLAPNode = CType(nodeFromCriteria.FirstNode, OLAPNode)

            ' 
            ' only perform the rest of the code if there's a dummy node,
            ' this ensures that we don't reload all the database layers
            ' every time
            If nodeEvenNewer.NodeType <> OLAPNode.OLAPNodeType.PlaceHolder Then Exit Sub

            ' remove the dummy node
            nodeFromCriteria.Nodes.Remove(nodeEvenNewer)

            'this verify is not the best but since it should work for all connections Ill do it this way
            'this changes serverless for connobject falls under server in node model
            Dim server As OLAPNode = GetServer(nodeFromCriteria)
            ' Unlike Connect, this assigns the server node's own connection rather than a clone,
            ' and the Finally block closes it once the rows have been read.
            OLAPMetaData.ConnectionObj = server.Conn

            Select Case nodeFromCriteria.NodeType

               ' For a database node the parent is the server, so Parent.Text and Text give the
               ' server and catalog names for the cube query.
               Case OLAPNode.OLAPNodeType.Database
                  '
                  ' get all the cubes
                  rs = OLAPMetaData.GetCubes(nodeFromCriteria.Parent.Text, nodeFromCriteria.Text, Nothing)
                  ' 
                  ' populate the treeview
                  Do While Not rs.EOF

                     ' get the values
                     sCube = Convert.ToString(rs.Fields("CUBE_NAME").Value)

                     ' create the node and set it's properties
                     nodeCube = New OLAPNode(sCube, OLAPNode.OLAPNodeType.Cube)
                     nodeFromCriteria.Nodes.Add(nodeCube)

                     nodeCube.Nodes.Add(New OLAPNode(OLAPNode.OLAPNodeType.PlaceHolder))

                     ' got next cube
                     rs.MoveNext()
                  Loop

               ' For a cube node Parent is the database and Parent.Parent the server.
               Case OLAPNode.OLAPNodeType.Cube
                  '
                  ' get all the dimensions
                  rs = OLAPMetaData.GetDimensions(nodeFromCriteria.Parent.Parent.Text, nodeFromCriteria.Parent.Text, nodeFromCriteria.Text, Nothing)

                  Do While Not rs.EOF
                     ' get the values
                     sDimension = Convert.ToString(rs.Fields("DIMENSION_NAME").Value)
                     sDescription = Convert.ToString(rs.Fields("DIMENSION_UNIQUE_NAME").Value)


                     nodeDimensionGroup = New OLAPNode(sDimension, OLAPNode.OLAPNodeType.DimensionGroup)
                     nodeFromCriteria.Nodes.Add(nodeDimensionGroup)

                     ' A second query per dimension lists its hierarchies; each hierarchy becomes
                     ' its own Dimension node under the group node named after the dimension.
                     Dim hierarchies As Recordset = OLAPMetaData.GetHierarchies(nodeFromCriteria.Parent.Parent.Text, nodeFromCriteria.Parent.Text, nodeFromCriteria.Text, sDimension)

                     If hierarchies.RecordCount > 0 Then
                        Do While Not hierarchies.EOF
                           ' A null HIERARCHY_NAME is mapped to an empty string, and the Dimension
                           ' and Level branches below then choose the overloads without a
                           ' hierarchy argument.
                           If Not IsDBNull(hierarchies.Fields("HIERARCHY_NAME").Value) Then
                              sHierarchy = CStr(hierarchies.Fields("HIERARCHY_NAME").Value)
                           Else
                              sHierarchy = String.Empty
                           End If


                           ' create the node and set it's properties
                           nodeDimension = New OLAPNode(sDimension & " " & sHierarchy, OLAPNode.OLAPNodeType.Dimension)
                           ' The display text joins dimension and hierarchy with a space, so
                           ' dimension Time with hierarchy Fiscal shows as Time Fiscal; lookups
                           ' use the Dimension and Hierarchy properties, never this text.
                           nodeDimensionGroup.Nodes.Add(nodeDimension)
                           nodeDimension.Dimension = sDimension
                           nodeDimension.Hierarchy = sHierarchy
                           ' UniqueName receives the dimension's unique name, the same for every
                           ' hierarchy node of that dimension.
                           nodeDimension.UniqueName = sDescription
                           nodeDimension.Nodes.Add(New OLAPNode(OLAPNode.OLAPNodeType.PlaceHolder))

                           hierarchies.MoveNext()
                        Loop
                     Else
                        ' create the node and set it's properties
                        nodeDimension = New OLAPNode(sDimension, OLAPNode.OLAPNodeType.Dimension)
                        ' With no hierarchy rows the node carries the plain dimension name and an
                        ' empty Hierarchy, and UniqueName is not set here.
                        nodeDimensionGroup.Nodes.Add(nodeDimension)
                        nodeDimension.Dimension = sDimension
                        nodeDimension.Hierarchy = String.Empty
                        nodeDimension.Nodes.Add(New OLAPNode(OLAPNode.OLAPNodeType.PlaceHolder))
                     End If


                     rs.MoveNext()
                  Loop

               ' The node's Hierarchy length chooses the GetLevels overload; server, database and
               ' cube names come from walking up the tree rather than fixed Parent steps.
               Case OLAPNode.OLAPNodeType.Dimension
                  '
                  ' get all the levels 
                  If nodeFromCriteria.Hierarchy.Length = 0 Then
                     rs = OLAPMetaData.GetLevels(GetServer(nodeFromCriteria).Text, GetDatabase(nodeFromCriteria).Text, GetCube(nodeFromCriteria).Text, GetDimension(nodeFromCriteria).Dimension, Nothing)
                  Else
                     rs = OLAPMetaData.GetLevels(GetServer(nodeFromCriteria).Text, GetDatabase(nodeFromCriteria).Text, GetCube(nodeFromCriteria).Text, GetDimension(nodeFromCriteria).Dimension, GetDimension(nodeFromCriteria).Hierarchy, Nothing)
                  End If

                  iNo = 0

                  Do While Not rs.EOF
                     ' get the values
                     sLevel = Convert.ToString(rs.Fields("LEVEL_NAME").Value)
                     ' LEVEL_NUMBER is kept as the node's LevelDepth; the Level branch passes it
                     ' back to GetMembers to fetch that level's members.
                     iLevelDepth = Convert.ToInt32(rs.Fields("LEVEL_NUMBER").Value)
                     sDescription = CStr(rs.Fields("LEVEL_UNIQUE_NAME").Value)
                     ' create the node and set it's properties
                     nodeLevel = New OLAPNode(sLevel, iLevelDepth, OLAPNode.OLAPNodeType.Level)
                     nodeLevel.UniqueName = sDescription
                     nodeFromCriteria.Nodes.Add(nodeLevel)
                     nodeLevel.Nodes.Add(New OLAPNode(OLAPNode.OLAPNodeType.PlaceHolder))

                     iNo = iNo + 1
                     ' got next level
                     rs.MoveNext()
                  Loop

               ' A level's Parent is its Dimension node, whose Hierarchy chooses the GetMembers
               ' overload.
               Case OLAPNode.OLAPNodeType.Level
                  ' get all the members

                  If CType(nodeFromCriteria.Parent, OLAPNode).Hierarchy.Length = 0 Then


                     rs = OLAPMetaData.GetMembers(GetServer(nodeFromCriteria).Text, GetDatabase(nodeFromCriteria).Text, GetCube(nodeFromCriteria).Text, GetDimension(nodeFromCriteria).Dimension, nodeFromCriteria.LevelDepth, Nothing, 8)
                  Else
                     rs = OLAPMetaData.GetMembers(GetServer(nodeFromCriteria).Text, GetDatabase(nodeFromCriteria).Text, GetCube(nodeFromCriteria).Text, GetDimension(nodeFromCriteria).Dimension, GetDimension(nodeFromCriteria).Hierarchy, nodeFromCriteria.LevelDepth, Nothing, 8)
                  End If

                  Do While Not rs.EOF
                     ' get the values
                     sMemberUniqueName = Convert.ToString(rs.Fields("MEMBER_UNIQUE_NAME").Value)
                     sMember = Convert.ToString(rs.Fields("MEMBER_CAPTION").Value)
                     iMemberType = CInt(rs.Fields("MEMBER_TYPE").Value)
                     ' LEVEL_NUMBER is converted through a string to an Integer; a value that is
                     ' not numeric text makes CInt throw, which aborts the whole load and restores
                     ' the placeholder in OnBeforeExpand.
                     iLevelDepth = CInt(Convert.ToString(rs.Fields("LEVEL_NUMBER").Value))
                     iChildrenCnt = Convert.ToInt32(rs.Fields("CHILDREN_CARDINALITY").Value)
                     ' create the node and set it's properties
                     If iMemberType <> 4 Then
                        ' get a normal member type
                        nodeMember = New OLAPNode(sMember, sMemberUniqueName, iLevelDepth, OLAPNode.OLAPNodeType.Member)
                     Else
                        ' get to a calculatedMember
                        nodeMember = New OLAPNode(sMember, sMemberUniqueName, iLevelDepth, OLAPNode.OLAPNodeType.CalculatedMember)
                     End If

                     nodeFromCriteria.Nodes.Add(nodeMember)

                     ' Only members that report children get a placeholder, so only they show an
                     ' expand glyph and can load further.
                     If iChildrenCnt > 0 Then
                        ' create the node and set it's properties
                        nodeMember.Nodes.Add(New OLAPNode(OLAPNode.OLAPNodeType.PlaceHolder))
                     End If
                     ' got next menu
                     rs.MoveNext()
                  Loop

               ' Children of a member are requested with its UniqueName and LevelDepth, so the
               ' result holds the members below this one rather than a whole level.
               Case OLAPNode.OLAPNodeType.Member
                  nodeLevel = GetLevel(CType(e.Node, OLAPNode))
                  iLevelDepth = nodeLevel.LevelDepth

                  nodeDimension = GetDimension(CType(e.Node, OLAPNode))
                  sHierarchy = nodeDimension.Hierarchy
                  If sHierarchy.Length = 0 Then


                     rs = OLAPMetaData.GetMembers(GetServer(nodeFromCriteria).Text, GetDatabase(nodeFromCriteria).Text, GetCube(nodeFromCriteria).Text, GetDimension(nodeFromCriteria).Dimension, nodeFromCriteria.LevelDepth, nodeFromCriteria.UniqueName, 1)
                  Else
                     rs = OLAPMetaData.GetMembers(GetServer(nodeFromCriteria).Text, GetDatabase(nodeFromCriteria).Text, GetCube(nodeFromCriteria).Text, GetDimension(nodeFromCriteria).Dimension, GetDimension(nodeFromCriteria).Hierarchy, nodeFromCriteria.LevelDepth, nodeFromCriteria.UniqueName, 1)
                  End If

                  Do While Not rs.EOF
                     ' get the values
                     sMemberUniqueName = Convert.ToString(rs.Fields("MEMBER_UNIQUE_NAME").Value)
                     sMember = Convert.ToString(rs.Fields("MEMBER_CAPTION").Value)
                     iLevelDepth = CInt(Convert.ToString(rs.Fields("LEVEL_NUMBER").Value))
                     iMemberType = CInt(rs.Fields("MEMBER_TYPE").Value)
                     iChildrenCnt = Convert.ToInt32(rs.Fields("CHILDREN_CARDINALITY").Value)

                     ' create the node and set it's properties
                     If iMemberType <> 4 Then
                        ' get a normal member type
                        nodeMember = New OLAPNode(sMember, sMemberUniqueName, iLevelDepth, OLAPNode.OLAPNodeType.Member)
                     Else
                        'get to a calculated number
                        nodeMember = New OLAPNode(sMember, sMemberUniqueName, iLevelDepth, OLAPNode.OLAPNodeType.CalculatedMember)
                     End If

                     nodeFromCriteria.Nodes.Add(nodeMember)

                     If iChildrenCnt > 0 Then
                        ' create the node and set it's properties
                        nodeMember.Nodes.Add(New OLAPNode(OLAPNode.OLAPNodeType.PlaceHolder))
                     End If
                     ' got next menu
                     rs.MoveNext()
                  Loop

            End Select

         Catch ex As System.Exception
            ' Rethrown wrapped; OnBeforeExpand catches it and resets the node, while a direct call
            ' from Connect lets it fail the connection.
            Throw New Exception(ex.Message, ex)
         Finally
            ' perform some presentation logics
            Me.ResumeLayout(True)

            '
            ' close the recordset
            If Not rs Is Nothing Then
               ' The Finally block runs on every exit path, including the early Exit Sub returns,
               ' so CloseConnection is called even when nothing was loaded; rs is Nothing in that
               ' case and is skipped.
               rs.Close()
            End If

            ' close the active connection
            OLAPMetaData.CloseConnection()

         End Try
      End Sub
#End Region

#Region "OnMouseUp Event"
      ''' <summary>
      ''' The base handler runs first, then the drag-end event fires on every mouse release, dragged
      ''' or not.
      ''' </summary>
      Protected Overloads Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
         MyBase.OnMouseUp(e)

         RaiseEvent DimensionDraggedEnd(Me, New System.EventArgs)


      End Sub
#End Region

#Region "OnAfterExpand Event"
      ''' <summary>
      ''' Expanding a node also ends any dimension drag in progress.
      ''' </summary>
      Private Sub OLAPBrowser_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterExpand
         RaiseEvent DimensionDraggedEnd(Me, New System.EventArgs)

      End Sub
#End Region

#Region "OnAfterCollapse Event"
      ''' <summary>
      ''' Collapsing a node ends any dimension drag in the same way.
      ''' </summary>
      Private Sub OLAPBrowser_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterCollapse
         RaiseEvent DimensionDraggedEnd(Me, New System.EventArgs)

      End Sub
#End Region

#Region "GetActionObjectType(ByVal nodeType As OLAPNode.OLAPNodeType) As ActionEventArgs.ActionObject"
      ''' <summary>
      ''' Maps the node types that can carry actions to the ActionEventArgs object kind, with a
      ''' member mapped to Cell; any other type leaves atnObject at the enum's default value, though
      ''' MouseDown calls this only for the four mapped types.
      ''' </summary>
      Private Function GetActionObjectType(ByVal nodeType As OLAPNode.OLAPNodeType) As ActionEventArgs.ActionObject
         Try

            Dim atnObject As ActionEventArgs.ActionObject

            ' resolve to base object type
            Select Case nodeType

               Case OLAPNode.OLAPNodeType.Cube

                  atnObject = ActionEventArgs.ActionObject.Cube

               Case OLAPNode.OLAPNodeType.Dimension
                  atnObject = ActionEventArgs.ActionObject.Dimension

               Case OLAPNode.OLAPNodeType.Level
                  atnObject = ActionEventArgs.ActionObject.Level

               Case OLAPNode.OLAPNodeType.Member
                  atnObject = ActionEventArgs.ActionObject.Cell

            End Select

            Return atnObject

         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function
#End Region

#Region "OnMouseDown event"
      ''' <summary>
      ''' Handles every mouse press: it selects the node under the pointer, then builds and shows
      ''' the context menu on a single right click, or raises a drag event on a single left click on
      ''' a dimension or member; double clicks fall through both branches.
      ''' </summary>
      Private Sub OLAPBrowser_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
         Try

            Dim sServer, sCube As String
            Dim sDatabase, sDimension, sHierarchy As String
            Dim sMemberUniqueName As String
            Dim nodeCriteria, nodeAction As OLAPNode
            Dim mnuAction As CustomMenuItem
            Dim mnuAll As ContextMenu
            Dim conn As Brinolin.OLAP.Data.Connection

            Dim ptMouse As System.Drawing.Point = Control.MousePosition

            ' get the node where the user clicked
            nodeCriteria = CType(Me.GetNodeAt(e.X, e.Y), OLAPNode)

            ' select the node
            If Not nodeCriteria Is Nothing Then
               ' The clicked node is selected before any menu is built, so a right click also
               ' moves the selection.
               Me.SelectedNode = CType(nodeCriteria, TreeNode)
            End If

            ' The shared context menu gets a separator and an Actions item appended, and handlers
            ' may customise it before it is shown at the click point.
            If e.Button = MouseButtons.Right And e.Clicks = 1 Then

               ' create the context menu
               mnuAll = ControlHelper.GetContextMenu(Me)

               ' get the indexes menu
               mnuAll.MenuItems.Add(New CustomMenuItem("-", True))

               mnuAction = New CustomMenuItem("Actions", True)
               mnuAll.MenuItems.Add(mnuAction)


               ' enable the menu
               If Not nodeCriteria Is Nothing Then


                  Dim smemberName As String
                  ' Cubes are passed to action handlers by their display text, every other node
                  ' type by UniqueName.
                  Select Case nodeCriteria.NodeType

                     Case OLAPNode.OLAPNodeType.Cube
                        smemberName = nodeCriteria.Text

                     Case Else
                        smemberName = nodeCriteria.UniqueName

                  End Select

                  Select Case nodeCriteria.NodeType

                     Case OLAPNode.OLAPNodeType.Cube, OLAPNode.OLAPNodeType.Dimension, OLAPNode.OLAPNodeType.Member, OLAPNode.OLAPNodeType.Level
                        'Here is where the actions will be
                        nodeAction = GetServer(nodeCriteria)
                        sServer = nodeAction.Text
                        conn = nodeAction.Conn

                        nodeAction = GetDatabase(nodeCriteria)
                        sDatabase = nodeAction.Text

                        nodeAction = GetCube(nodeCriteria)
                        sCube = nodeAction.Text


                        'If the user assigns custom actions according to pre-defined context menus


                        RaiseEvent ActionContextMenuBeforeDisplayed(Me, New ActionEventArgs(sServer, sDatabase, sCube, conn, GetActionObjectType(nodeCriteria.NodeType), smemberName, mnuAll))
                     ' Folder nodes and every other type, such as servers, databases and
                     ' calculated members, get a disabled Actions item and no action event.
                     Case OLAPNode.OLAPNodeType.Folder
                        mnuAction.Enabled = False

                     Case Else
                        mnuAction.Enabled = False
                  End Select

               Else
                  mnuAction.Enabled = False
               End If

               ' Raised on every right click, whether or not a node was hit, so handlers can
               ' adjust the menu in all cases.
               RaiseEvent BeforeContextMenuIsShown(Me, New CustomMenuItemEventArgs(mnuAll))


               mnuAll.Show(Me, New Point(e.X, e.Y))

            ElseIf e.Button = MouseButtons.Left And e.Clicks = 1 Then

               ' Only dimension and member nodes start a drag; calculated members and all other
               ' types do nothing on a left click.
               If Not nodeCriteria Is Nothing Then
                  ' manage double clicks
                  If nodeCriteria.NodeType = OLAPNode.OLAPNodeType.Dimension Then

                     RaiseEvent DimensionDragged(Me, New DimensionEventArgs(GetServer(nodeCriteria).Text, GetDatabase(nodeCriteria).Text, GetCube(nodeCriteria).Text, nodeCriteria.Dimension, nodeCriteria.Hierarchy))
                  ElseIf nodeCriteria.NodeType = OLAPNode.OLAPNodeType.Member Then

                     sServer = GetServer(nodeCriteria).Text
                     sDatabase = GetDatabase(nodeCriteria).Text
                     sCube = GetCube(nodeCriteria).Text
                     sDimension = GetDimension(nodeCriteria).Dimension
                     sHierarchy = GetDimension(nodeCriteria).Hierarchy
                     Try
                        ' The member's unique name is checked by an MDX query; if the query fails,
                        ' a message is shown instead and MemberDragged is not raised.
                        sMemberUniqueName = GetUniqueName(sServer, sDatabase, sCube, nodeCriteria.UniqueName)
                        RaiseEvent MemberDragged(Me, New MemberClickedEventArgs(sDimension, sHierarchy, nodeCriteria.Text, sMemberUniqueName))
                     Catch ex As Exception
                        MessageBox.Show("A uniquename for this member cannot be retrieved because the server does not seem to be up and running.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                     End Try

                  End If
               End If
            End If

            ' handle any unexpected errors

         Catch ex As Exception
            ' As an event handler this reports errors through ClientHelper.HandleException instead
            ' of rethrowing them into the message loop.
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
         End Try
      End Sub
#End Region

      ''' <summary>
      ''' Returns the connection held by the named entry, live or failed, or Nothing for an unknown
      ''' name; the object is the node's own, so RefreshBrowser and GetUniqueName clone it before
      ''' use.
      ''' </summary>
      Public Function GetConnectionObject(ByVal server As String) As Brinolin.OLAP.Data.Connection
         Try
            Dim node As OLAPNode


            node = Me.GetServer(server)

            If Not node Is Nothing Then
               Return node.Conn
            Else
               Return Nothing
            End If


         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function


      ''' <summary>
      ''' Runs a one-axis MDX query that selects the given member from the cube and returns the
      ''' unique name the server reports for it, or an empty string when the result does not hold
      ''' exactly one position.
      ''' </summary>
      Private Function GetUniqueName(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal uniqueName As String) As String
         Dim oCellset As Cellset
         Dim oServer As OLAPNode
         Dim oData As OLAPData
         Dim sbMDX As StringBuilder = New StringBuilder
         Dim ret As String = String.Empty

         Try

            oServer = GetServer(server)
            oData = New OLAPData
            oData.Server = server
            oData.Database = database
            oData.Cube = cube
            ' The query runs on a clone of the entry's connection rather than on the node's own
            ' object.
            oData.Conn = CType(Me.GetConnectionObject(server).Clone, Brinolin.OLAP.Data.Connection)

            ' formulate the MDX-statement
            sbMDX.Append("SELECT {")

            sbMDX.Append(uniqueName)

            sbMDX.Append("} on axis(0) from ")

            ' The cube name is bracketed with any ] doubled, so a cube named Sales]Q becomes
            ' [Sales]]Q]; the member unique name above is inserted as given.
            sbMDX.Append("[" & Replace(cube, "]", "]]") & "]")

            oCellset = MDXBuilder.GetCellSet(oData, sbMDX.ToString)

            ' With zero or several positions on the axis, ret keeps its initial empty string.
            If oCellset.Axes(0).Positions.Count = 1 Then

               ret = oCellset.Axes(0).Positions(0).Members(0).UniqueName

            End If

            Return ret
         Catch e As Exception
            Throw New Exception(e.Message, e)
         End Try
      End Function

   End Class

End Namespace
