' Supplies the project form's context-menu behaviour for the OLAP browser and dimension manager,
' and two other handlers: one forwards named-set clicks to open formula dialogs, the other drops
' the relation cache when a hierarchy reset fails. When a menu is about to show, the actions
' handler rebuilds the last menu item's children from the action rowset for the clicked object.
' The browser handler then appends a separator and a Properties item. Clicking Properties resolves
' the selected node's server, database, cube, dimension, hierarchy, level or member through
' olapBrowser's lookup helpers. It then queries the matching metadata rowset and lists the first
' row's fields in _propGrid.
Imports System.Drawing.Printing
Imports System.Reflection

Imports Brinolin.XML.Helper
Imports C1.Win.C1FlexGrid
Imports Brinolin.OLAP.Constants
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.OLAPControls.OLAPMetaData
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.Controls.Printing
Imports Brinolin.GUI.Helper
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Helper
Imports Microsoft.Vbe.Interop

Partial Public Class frmProject
    Inherits System.Windows.Forms.Form

#Region "Private Members"

#End Region

    Public Delegate Sub AsyncMethod()

    ''' <summary>
    ''' Maps the kind of object the menu was opened on to the coordinate that filters the action
    ''' rowset; a kind outside the four listed leaves Coord at the enum's zero value.
    ''' </summary>
    Private Function GetActionCoordinate(ByVal ao As ActionEventArgs.ActionObject) As OLAPMetaData.ACTION_COORDINATE
        Try
            Dim Coord As OLAPMetaData.ACTION_COORDINATE
            Select Case ao
                Case ActionEventArgs.ActionObject.Cube
                    Coord = OLAPMetaData.ACTION_COORDINATE.CUBE
                Case ActionEventArgs.ActionObject.Dimension
                    Coord = OLAPMetaData.ACTION_COORDINATE.DIMENSION
                Case ActionEventArgs.ActionObject.Level
                    Coord = OLAPMetaData.ACTION_COORDINATE.LEVEL
                Case ActionEventArgs.ActionObject.Member
                    Coord = OLAPMetaData.ACTION_COORDINATE.MEMBER
            End Select
            Return Coord
        Catch ex As System.Exception
            ' The function ends here without a Return, so after a handled exception the caller
            ' receives the enum's zero value.
            ClientHelper.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Runs for menus raised by both the dimension manager and the browser, repopulating the
    ''' actions submenu from the server each time the menu is shown.
    ''' </summary>
    Private Sub ActionContextMenuBeforeDisplayed(ByVal sender As Object, ByVal e As ActionEventArgs) Handles _DimensionManager.ActionContextMenuBeforeDisplayed, olapBrowser.ActionContextMenuBeforeDisplayed

        Try
            Dim root As CustomMenuItem
            'We assume that the last element of the menu item is the Action root node
            'But there could be a problem if there are no actions and a dimension is included in the selection.
            'This is due to the semi-hack that we have done in the property update of the selection info object.
            'In this case we add the sub member selection in the array but we don't actually add the root node
            'as a menuitem to the object.
            root = CType(e.ContextMenu.MenuItems(e.ContextMenu.MenuItems.Count - 1), CustomMenuItem)
            ' Clearing first keeps a root that was filled on an earlier display from collecting
            ' duplicate entries.
            root.MenuItems.Clear()

            'Fill the Actions popup menu
            Dim ac As OLAPMetaData.ACTION_COORDINATE
            ac = GetActionCoordinate(e.ActionObjectType)
            Dim rc As ADODB.Recordset

            ' Any failure in this block, including a provider without action support, is
            ' swallowed, leaving the root cleared with its Enabled state unchanged.
            Try
                'Fill the Actions popup menu
                rc = OLAPMetaData.GetActions(e.Database, e.Cube, Nothing, OLAPMetaData.ACTION_TYPE.URL, e.ActionObjectName, ac)

                If rc.RecordCount = 0 Then
                    root.Enabled = False
                Else
                    Dim miName As String
                    Dim url As String
                    Dim customItem As CustomMenuItem

                    root.Enabled = True

                    While Not rc.EOF
                        ' Fields are read by ordinal: field 3 becomes the item caption and field
                        ' 9, the URL, is stored in the item's Args for the ActionMenuItem click
                        ' handler.
                        miName = CStr(rc.Fields(3).Value)
                        url = CStr(rc.Fields(9).Value)
                        customItem = New CustomMenuItem(miName, True)
                        customItem.Args.Add(url)
                        AddHandler customItem.Click, AddressOf Me.ActionMenuItem
                        root.MenuItems.Add(customItem)

                        rc.MoveNext()
                    End While
                End If
                rc.Close()
            Catch
                'This means that actions are not supported
                'We pursue the execution silently
            End Try

        Catch ex As System.Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Pushes the clicked set's MDX into every open frmAddFormula owned by this form or by
    ''' usrfrmReportContainer, and selects the dimension group whose Dimension matches; if none
    ''' matches, FirstOrDefault yields Nothing and the selection is cleared. The exact type check
    ''' skips subclasses of frmAddFormula.
    ''' </summary>
    Private Sub _olapGrid_NamedSetClicked(ByVal sender As Object, ByVal e As GUI.OLAPControls.NamedSetEventArgs) Handles _olapGrid.NamedSetClicked
        Try
            Dim frm As Form
            For Each frm In OwnedForms
                If frm.GetType Is GetType(frmAddFormula) Then
                    CType(frm, frmAddFormula).SetText(e.MDX)
                    CType(frm, frmAddFormula).cmbDimensions.SelectedItem = CType(frm, frmAddFormula).cmbDimensions.Items.Cast(Of Brinolin.GUI.OLAPControls.DimensionGroup)().FirstOrDefault(Function(g) g.Dimension = e.Dimension)
                End If
            Next
            For Each frm In usrfrmReportContainer.OwnedForms
                If frm.GetType Is GetType(frmAddFormula) Then
                    CType(frm, frmAddFormula).SetText(e.MDX)
                    CType(frm, frmAddFormula).cmbDimensions.SelectedItem = CType(frm, frmAddFormula).cmbDimensions.Items.Cast(Of Brinolin.GUI.OLAPControls.DimensionGroup)().FirstOrDefault(Function(g) g.Dimension = e.Dimension)
                End If
            Next

        Catch ex As System.Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


    Private Sub _DimensionManager_ResetFailedEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DimensionManager.ResetFailedEvent
        Try
            'This is when a hierarchy cannot be changed because the selection does not exist in the selected hierarchy.
            'In this case we remove the cache so that the count files get refreshed and the new selection removed.
            _relCacheCurrent = Nothing
        Catch ex As System.Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the property list for the selected browser node; it is wired to the Properties item
    ''' added in olapBrowser_BeforeContextMenuIsShown.
    ''' </summary>
    Private Sub mnuItemProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Dim node As OLAPNode
            node = CType(olapBrowser.SelectedNode, OLAPNode)

            If node Is Nothing Then
                Exit Sub
            End If

            Dim cnt As Connection
            Dim rc As ADODB.Recordset
            Dim i As Integer
            Dim levelDepth As Integer
            Dim cube As String
            Dim db As String
            Dim dimension As String
            Dim hierarchy As String
            Dim level As String
            Dim uniqueName As String
            Dim Server As String
            Dim faname As String
            Dim favalue As String

            'Define cnt and Catalog depending on node.NodeType
            Select Case node.NodeType
                ' Dimension nodes supply their own dimension and hierarchy, level and member nodes
                ' take them from their ancestor dimension, and cube nodes leave them unset, which
                ' is why only cube queries omit them below.
                Case OLAPNode.OLAPNodeType.Cube, OLAPNode.OLAPNodeType.Dimension, OLAPNode.OLAPNodeType.Member, OLAPNode.OLAPNodeType.Level
                    cnt = olapBrowser.GetServer(node).Conn
                    Server = olapBrowser.GetServer(node).Text
                    db = olapBrowser.GetDatabase(node).Text
                    cube = olapBrowser.GetCube(node).Text
                    If node.NodeType = OLAPNode.OLAPNodeType.Dimension Then
                        dimension = node.Dimension
                        hierarchy = node.Hierarchy
                    End If
                    If node.NodeType = OLAPNode.OLAPNodeType.Level Or node.NodeType = OLAPNode.OLAPNodeType.Member Then
                        dimension = olapBrowser.GetDimension(node).Dimension
                        hierarchy = olapBrowser.GetDimension(node).Hierarchy
                    End If
                    If node.NodeType = OLAPNode.OLAPNodeType.Level Then
                        level = node.Text
                        levelDepth = node.LevelDepth
                    End If
                    If node.NodeType = OLAPNode.OLAPNodeType.Member Then
                        uniqueName = node.UniqueName
                        levelDepth = node.LevelDepth
                    End If
                ' Calculated members and all other node kinds leave ConnectionObj and the grid
                ' untouched.
                Case OLAPNode.OLAPNodeType.CalculatedMember
                    Exit Sub
                Case Else
                    Exit Sub
            End Select


            ConnectionObj = cnt

            'Populate property grid
            Select Case node.NodeType
                Case OLAPNode.OLAPNodeType.Cube
                    rc = OLAPMetaData.GetCubes(Server, db, cube)
                Case OLAPNode.OLAPNodeType.Dimension
                    rc = OLAPMetaData.GetDimensions(Server, db, cube, dimension)
                Case OLAPNode.OLAPNodeType.Level
                    ' An empty hierarchy name selects the query overload that filters by dimension
                    ' only; otherwise the hierarchy is passed as well.
                    If hierarchy.Length = 0 Then
                        rc = OLAPMetaData.GetLevels(Server, db, cube, dimension, level)
                    Else
                        rc = OLAPMetaData.GetLevels(Server, db, cube, dimension, hierarchy, level)
                    End If
                Case OLAPNode.OLAPNodeType.Member
                    If hierarchy.Length = 0 Then
                        ' Members are located by their level depth and unique name within the
                        ' dimension or hierarchy.
                        rc = OLAPMetaData.GetMembers(Server, db, cube, dimension, levelDepth, uniqueName, 8)
                    Else
                        rc = OLAPMetaData.GetMembers(Server, db, cube, dimension, hierarchy, levelDepth, uniqueName, 8)
                    End If
            End Select

            ' The grid is reset before filling so properties of the previously inspected node do
            ' not remain.
            _propGrid.Initialize()
            ' The Exit While at the end of the body means only the first record is shown, one grid
            ' row per field; an empty recordset leaves the grid empty, and DBNull values are shown
            ' as "Not specified".
            While (Not rc.EOF)

                For i = 0 To rc.Fields.Count - 1
                    faname = rc.Fields(i).Name
                    If Not IsDBNull(rc.Fields(i).Value) Then
                        favalue = CStr(rc.Fields(i).Value)
                    Else
                        favalue = "Not specified"
                    End If
                    _propGrid.AddProperty(faname, favalue)
                Next
                Exit While

            End While

            _propGrid.AutoSizeCols()
            rc.Close()

        Catch ex As System.Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a separator and a Properties entry to every browser context menu. The click handler
    ''' is attached before the enable check, but the entry is enabled only for cube, dimension,
    ''' level and member nodes, the same kinds mnuItemProperties_Click handles.
    ''' </summary>
    Private Sub olapBrowser_BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs) Handles olapBrowser.BeforeContextMenuIsShown

        Try
            Dim menuItem As CustomMenuItem
            menuItem = New CustomMenuItem("-", True)
            e.ContextMenu.MenuItems.Add(menuItem)

            menuItem = New CustomMenuItem("Properties", True)
            e.ContextMenu.MenuItems.Add(menuItem)
            AddHandler menuItem.Click, AddressOf Me.mnuItemProperties_Click
            Dim n As OLAPNode
            n = CType(olapBrowser.SelectedNode, OLAPNode)
            If n Is Nothing Then
                menuItem.Enabled = False
                Exit Sub
            End If
            Select Case n.NodeType
                Case OLAPNode.OLAPNodeType.Cube, OLAPNode.OLAPNodeType.Dimension, OLAPNode.OLAPNodeType.Level, OLAPNode.OLAPNodeType.Member
                    menuItem.Enabled = True
                Case Else
                    menuItem.Enabled = False
            End Select
        Catch ex As System.Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


End Class
