' Shows pairs of member name and unique name in a grid and stores them as an XML document in
' isolated storage, as MemberName elements with Name and UniqueName attributes under
' XML/MemberNameList. The constructor sets up a two-column grid with one fixed header row and adds
' one row per stored entry. Adding and editing use the grid's own cell editor. The public menu
' methods open an edit and set the edit mode, StartEdit records the row's previous name,
' ValidateEdit rejects empty or duplicate names, and AfterEdit writes the row to storage once both
' cells are filled, then resets the mode. Deletion asks for confirmation and removes the XML node
' before the grid row. Each storage operation gets the document through GetXMLDocument and saves
' the whole document back.
Imports System.ComponentModel.Design
Imports System.Data.SqlClient
Imports System.Xml
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Controls.ClientHelper

Namespace GUI.OLAPControls

    ''' <summary>
    ''' Shows the member names on a tree.
    ''' </summary>
    Public Class MemberNameTree
        Inherits C1.Win.C1FlexGrid.C1FlexGrid

        ''' <summary>
        ''' Records which action opened the current cell edit. AfterEdit reads it to choose between
        ''' appending a new XML entry and updating an existing one, then sets it back to None.
        ''' </summary>
        Public Enum EditMode As Integer
            AddMember = 0
            EditMember = 1
            None = 2
        End Enum

        ''' <summary>
        ''' Raised by the right-click handler after the context menu is built, and after its items
        ''' are disabled during an edit, but before the menu is shown, so listeners can still change
        ''' the items.
        ''' </summary>
        Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs)

        ''' <summary>
        ''' Column 0 value of the row when editing began, set in StartEdit. EditMemberNameImpl uses
        ''' it to find the node to update. ValidateEdit uses it so that a name left unchanged passes
        ''' the duplicate check.
        ''' </summary>
        Private _sMemberEdit As String
        Private _enmEditMode As EditMode
        Private Const DOCUMENT_NAME As String = "MemberNames.xml"
        Private components As System.ComponentModel.IContainer
        ''' <summary>
        ''' Element name used both when creating entries and when searching them under
        ''' XML/MemberNameList.
        ''' </summary>
        Private Const ELEMENT_NAME As String = "MemberName"

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            Initialize()
        End Sub

        ''' <summary>
        ''' Initializes the tree.
        ''' </summary>
        Private Sub Initialize()

            Try
                _enmEditMode = EditMode.None

                BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None

                ' Row 0 is the fixed header, so data rows start at index 1. That is why selection
                ' checks use RowSel > 0, and why Rows.Count = 1 means the list is empty.
                Rows.Count = 1
                Cols.Count = 2
                Rows.Fixed = 1
                Cols.Fixed = 0

                ExtendLastCol = True
                AllowEditing = True
                AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.Free
                Dock = DockStyle.Fill
                AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
                ' Owner drawing sends every cell through the OwnerDrawCell handler below.
                DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
                FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None

                SetData(0, 0, "Member Name")
                SetData(0, 1, "Unique Name")
                SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row

                ' Runs before any data rows are added, so column widths follow the header captions
                ' only.
                AutoSizeCols()

                ' A stored entry without a Name or UniqueName attribute makes this throw, and the
                ' exception leaves the constructor wrapped by the catch below.
                LoadMemberNames()

                Enabled = True

            Catch ex As Exception
                ' Rewraps the error with the same message and keeps the original as
                ' InnerException.
                Throw New Exception(ex.Message, ex)
            End Try

        End Sub

        ''' <summary>
        ''' Paints data cells. Cells in the selected row get a dark khaki fill with white text; all
        ''' other cells get a white fill with black text. The header row keeps the grid's default
        ''' drawing.
        ''' </summary>
        Private Sub FunctionsTree_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles MyBase.OwnerDrawCell

            Try

                ' Dont owner draw fixed row
                If e.Row = 0 Then
                    ' Default drawing for the header, marked as handled so the custom painting
                    ' below is skipped.
                    e.DrawCell(C1.Win.C1FlexGrid.DrawCellFlags.All)
                    e.Handled = True
                    Return
                End If

                Dim bSelected As Boolean
                ' In row selection mode every cell of the RowSel row is painted as selected, not
                ' just the clicked cell.
                If (RowSel = e.Row) Then
                    bSelected = True
                Else
                    bSelected = False
                End If

                Dim oBrush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(e.Bounds, Color.DarkKhaki, Color.DarkKhaki, Drawing2D.LinearGradientMode.Horizontal)
                Dim oPen As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(e.Bounds, Color.Black, Color.LightGray, Drawing2D.LinearGradientMode.Vertical)
                Dim oLocalPen As Pen = New Pen(oPen, 2)


                If (bSelected) Then
                    e.Graphics.FillRectangle(oBrush, e.Bounds)
                Else

                    e.Graphics.FillRectangle(Brushes.White, e.Bounds)
                End If
                oLocalPen.Dispose()
                oPen.Dispose()
                oBrush.Dispose()


                ' draw the text:
                Dim iLeft As Integer
                If bSelected Then
                    ' iLeft is never assigned, so it is 0 and the text starts at the cell's left
                    ' edge. The text is centred vertically as top + (cell height − text height) /
                    ' 2. For example, a 20-pixel cell with 14-pixel text starts 3 pixels below the
                    ' top. The height is measured on column 0's text, but the font is the same, so
                    ' the height matches.
                    e.Graphics.DrawString(CStr(GetData(e.Row, e.Col)), Font, Brushes.White, iLeft + e.Bounds.X, e.Bounds.Y + (e.Bounds.Height - (e.Graphics.MeasureString(CStr(GetData(e.Row, 0)), Font).Height)) / 2)
                Else
                    e.Graphics.DrawString(CStr(GetData(e.Row, e.Col)), Font, Brushes.Black, iLeft + e.Bounds.X, e.Bounds.Y + (e.Bounds.Height - (e.Graphics.MeasureString(CStr(GetData(e.Row, 0)), Font).Height)) / 2)
                End If

                ' Marking the event handled stops the grid from drawing its own content over the
                ' custom fill and text.
                e.Handled = True

            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Returns the XMLDocument that contains the member names.
        ''' </summary>
        Private Function GetXMLDocument() As XmlDocument
            Try
                ' The MemberNames file type selects which stored document is returned. Any failure
                ' is rewrapped and thrown to the caller.
                Return IsolatedStorageHelper.GetFile(IsolatedStorageHelper.FileType.MemberNames)
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' Saves the member names xml document.
        ''' </summary>
        ''' <param name="xml">XML.</param>
        Private Sub SaveXMLDocument(ByVal xml As XmlDocument)
            Try
                ' Save failures go to HandleException instead of being thrown, so callers carry on
                ' as if the save had succeeded.
                IsolatedStorageHelper.SaveFile(IsolatedStorageHelper.FileType.MemberNames, xml)
            Catch ex As Exception
                HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Loads the member names from the xml document kept in isolated storage.
        ''' </summary>
        Private Sub LoadMemberNames()

            Try

                Dim xml As XmlDocument
                Dim attribute As XmlAttribute
                Dim memberName As String
                Dim uniqueName As String

                xml = GetXMLDocument()

                ' Each matching element becomes one grid row appended below the header, in
                ' document order.
                For Each memberNameNode As XmlNode In xml.SelectNodes("XML/MemberNameList/MemberName")

                    attribute = CType(memberNameNode.Attributes.GetNamedItem("Name"), XmlAttribute)
                    If (attribute Is Nothing) Then
                        ' A missing attribute stops the whole load. Rows added before this point
                        ' stay in the grid.
                        Throw New ArgumentNullException("Name attribute does not exist.")
                    Else
                        memberName = attribute.InnerText
                    End If

                    attribute = CType(memberNameNode.Attributes.GetNamedItem("UniqueName"), XmlAttribute)
                    If (attribute Is Nothing) Then
                        Throw New ArgumentNullException("UniqueName attribute does not exist.")
                    Else
                        uniqueName = attribute.InnerText
                    End If

                    ' Rows.Count - 1 is the index of the row just added.
                    Me.Rows.Add()
                    SetData(Rows.Count - 1, 0, memberName)
                    SetData(Rows.Count - 1, 1, uniqueName)

                Next memberNameNode

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try

        End Sub

        ''' <summary>
        ''' Adds a member name to the xml document.
        ''' </summary>
        ''' <param name="memberName">Member name.</param>
        Private Sub AddMemberNameImpl(ByVal memberName As String, ByVal uniqueName As String)

            Try

                ' Names are unique in storage. If the name is already stored, nothing is written,
                ' although the grid row stays; ValidateEdit normally rejects such names first.
                If (ExistsMemberName(memberName)) Then
                    Return
                End If

                Dim attribute As XmlAttribute
                Dim xml As XmlDocument
                Dim memberNameNode As XmlNode

                xml = GetXMLDocument()

                Dim xmlNodeMembers As XmlNode = xml.SelectSingleNode("XML/MemberNameList")
                ' Without the list element there is nowhere to append, so nothing is saved and the
                ' grid row stays unsaved.
                If (xmlNodeMembers Is Nothing) Then
                    Return
                End If

                ' The element is appended before its attributes are added. Both steps change the
                ' same in-memory document, so the saved result is the same either way.
                memberNameNode = xml.CreateElement(ELEMENT_NAME)
                xmlNodeMembers.AppendChild(memberNameNode)

                attribute = xml.CreateAttribute("Name")
                attribute.InnerText = memberName
                memberNameNode.Attributes.Append(attribute)

                attribute = xml.CreateAttribute("UniqueName")
                attribute.InnerText = uniqueName
                memberNameNode.Attributes.Append(attribute)

                SaveXMLDocument(xml)


            Catch ex As Exception
                HandleException(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Edits a member name on the xml document.
        ''' </summary>
        ''' <param name="memberName">Member name.</param>
        Private Sub EditMemberNameImpl(ByVal memberName As String, ByVal uniqueName As String)

            Try
                ' The lookup uses the name from before the edit, not the new one, because the
                ' stored node still carries the old name.
                If (ExistsMemberName(_sMemberEdit) = False) Then
                    Return
                End If

                Dim node As XmlNode
                Dim xml As XmlDocument
                xml = GetXMLDocument()
                ' GetMemberNameNode returns the first node whose Name matches exactly.
                node = GetMemberNameNode(xml, _sMemberEdit)

                ' Both attributes are overwritten. AfterEdit passes the current text of both
                ' cells, even when only one cell changed.
                node.Attributes.GetNamedItem("Name").InnerText = memberName
                node.Attributes.GetNamedItem("UniqueName").InnerText = uniqueName
                SaveXMLDocument(xml)

            Catch ex As Exception
                HandleException(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Deletes a member name on the xml document.
        ''' </summary>
        ''' <param name="memberName">Member name.</param>
        Private Sub DeleteMemberNameImpl(ByVal memberName As String)

            Try
                ' Does nothing if the name is not stored. DeleteMemberName still removes the grid
                ' row afterwards.
                If (ExistsMemberName(memberName) = False) Then
                    Return
                End If

                Dim node As XmlNode
                Dim xml As XmlDocument
                Dim members As XmlNode


                xml = GetXMLDocument()
                members = GetMemberListNode(xml)
                node = GetMemberNameNode(xml, memberName)

                members.RemoveChild(node)
                ' members.OwnerDocument is the same document as xml, so the saved document no
                ' longer contains the removed node.
                SaveXMLDocument(members.OwnerDocument)


            Catch ex As Exception
                HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Appends an empty row and opens the editor on its column 0. Opening the editor fires
        ''' StartEdit, which records an empty previous name. The mode is set afterwards, and
        ''' AfterEdit reads it only when the user finishes.
        ''' </summary>
        <CustomMenuItemAttribute("Add Member name", 0)> _
        Public Sub AddMemberName()

            Try
                Rows.Add()
                StartEditing(Rows.Count - 1, 0)
                _enmEditMode = EditMode.AddMember
            Catch ex As Exception
                ' Resets the mode so that a later edit is not treated as an add.
                _enmEditMode = EditMode.None
                HandleException(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Adds a member name.
        ''' </summary>
        ''' <param name="caption">Caption.</param>
        ''' <param name="uniqueName">Unique name.</param>
        Public Sub AddMemberNameByName(ByVal caption As String, ByVal uniqueName As String)

            ' Pre-fills both cells, then opens the editor on the caption so the user can accept or
            ' change it.
            Try
                Rows.Add()
                SetData(Rows.Count - 1, 0, caption)
                SetData(Rows.Count - 1, 1, uniqueName)
                StartEditing(Rows.Count - 1, 0)
                _enmEditMode = EditMode.AddMember
                ' Clears the name StartEdit just recorded from the pre-filled caption. The
                ' duplicate check in ValidateEdit then no longer exempts the caption. For example,
                ' if "Total" is already stored, ValidateEdit rejects "Total" and the user must
                ' enter another caption.
                _sMemberEdit = Nothing
            Catch ex As Exception
                HandleException(ex)
            End Try

        End Sub

        <CustomMenuItemAttribute("Edit Member name", 0)> _
        Public Sub EditMemberName()
            Try
                ' Only data rows can be edited; row 0 is the header.
                If RowSel > 0 And RowSel < Rows.Count Then
                    StartEditing(RowSel, 0)
                    _enmEditMode = EditMode.EditMember
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Deletes a member name.
        ''' </summary>
        <CustomMenuItemAttribute("Delete Member name", 0)> _
        Public Sub DeleteMemberName()

            Try

                ' Only the header row is left, so there is nothing to delete and no prompt is
                ' shown.
                If Rows.Count = 1 Then
                    Return
                End If

                ' Confirm deletion
                Dim dlgResult As DialogResult = MessageBox.Show("Do you really want to delete this member name?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If dlgResult <> DialogResult.Yes Then
                    Return
                End If

                ' The selection is checked only after confirmation, so answering Yes with the
                ' header selected deletes nothing.
                If RowSel > 0 And RowSel < Rows.Count Then

                    Dim memberName As String
                    memberName = CStr(GetData(RowSel, 0))
                    ' Removes the stored entry first, then the grid row, while RowSel still points
                    ' at the row being deleted.
                    DeleteMemberNameImpl(memberName)
                    Rows.Remove(RowSel)

                End If

            Catch ex As Exception
                HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the member name selected by the user.
        ''' </summary>
        Public Function GetSelectedMemberName() As MemberName

            Try
                ' Returns Nothing when the header is selected or RowSel is out of range.
                If RowSel > 0 And RowSel < Rows.Count Then
                    Dim memberName As String = CStr(GetData(RowSel, 0))
                    Dim uniqueName As String = CStr(GetData(RowSel, 1))
                    Return New MemberName(memberName, uniqueName)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try

        End Function

        ''' <summary>
        ''' Returns Nothing if the list element is missing. A null document raises
        ''' ArgumentNullException, which the catch below rewraps in a plain Exception.
        ''' </summary>
        Private Function GetMemberListNode(ByVal xml As XmlDocument) As XmlNode
            Try
                If xml Is Nothing = False Then
                    Return xml.SelectSingleNode("XML/MemberNameList")
                Else
                    Throw New ArgumentNullException("xml")
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' Scans the entries in document order and compares Name exactly, so the match is
        ''' case-sensitive. Entries without a Name attribute are skipped. Returns the first match,
        ''' or Nothing if there is none.
        ''' </summary>
        Private Function GetMemberNameNode(ByVal xml As XmlDocument, ByVal memberName As String) As XmlNode
            Try
                If xml Is Nothing = False Then
                    For Each memberNameNode As XmlNode In xml.SelectNodes("XML/MemberNameList/" + ELEMENT_NAME)
                        Dim nameAttribute As XmlNode = memberNameNode.Attributes.GetNamedItem("Name")
                        If nameAttribute Is Nothing = False AndAlso nameAttribute.InnerText = memberName Then
                            Return memberNameNode
                        End If
                    Next memberNameNode
                    Return Nothing
                Else
                    Throw New ArgumentNullException("xml")
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Function


        Public Function FindMemberName(ByVal memberName As String) As Object

        End Function

        ''' <summary>
        ''' Returns True if the member name exists.
        ''' </summary>
        ''' <param name="memberName">Member name.</param>
        Public Function ExistsMemberName(ByVal memberName As String) As Boolean

            ' Gets the document again on every call, so the check always reflects storage rather
            ' than the grid.
            Try

                Dim node As XmlNode
                node = GetMemberNameNode(GetXMLDocument, memberName)

                If (node Is Nothing) Then
                    Return False
                Else
                    Return True
                End If

            Catch ex As Exception
                ' After HandleException the function ends without a Return, so it yields False,
                ' the Boolean default.
                HandleException(ex)
            End Try

        End Function

        Private Sub MemberNameTree_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            Try
                ' The Delete key acts only when data rows exist, and DeleteMemberName still asks
                ' for confirmation.
                If e.KeyCode = Keys.Delete AndAlso Rows.Count > 1 Then
                    DeleteMemberName()
                End If
            Catch ex As Exception
                HandleException(ex)
            End Try
        End Sub

        Private Sub MemberNameTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

            Try
                ' Finds the cell under the pointer so that it can be selected before any menu
                ' opens.
                Dim hti As C1.Win.C1FlexGrid.HitTestInfo = Me.HitTest(e.X, e.Y)
                Dim row As Integer = hti.Row
                Dim col As Integer = hti.Column

                ' A click on any cell in either column, including the header row, moves the
                ' selection there, so menu actions target the clicked row.
                If row >= 0 And row <= Me.Rows.Count - 1 And (col = 0 Or col = 1) Then
                    Me.Select(row, col)
                    Me.Refresh()
                End If

                ' Only a single right-click opens the context menu.
                If e.Clicks = 1 And e.Button = Windows.Forms.MouseButtons.Right Then

                    Dim menu As ContextMenu = ControlHelper.GetContextMenu(Me)
                    ' If we are editing a cell, disable the context menu items:
                    If Me.Editor Is Nothing = False Then
                        Dim item As CustomMenuItem
                        For Each item In menu.MenuItems
                            item.Enabled = False
                        Next item
                    End If

                    ' Raised after the items are disabled, so handlers see the final state and may
                    ' still change it.
                    RaiseEvent BeforeContextMenuIsShown(Me, New CustomMenuItemEventArgs(menu))

                    menu.Show(Me, New Point(e.X, e.Y))

                End If
            Catch ex As Exception
                HandleException(ex)
            End Try

        End Sub

        Private Sub MemberNameTree_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles Me.ValidateEdit
            Try

                Dim memberName As String
                Dim col As Integer = e.Col

                ' The editor text is the new value; it has not yet been written to the cell.
                memberName = Me.Editor.Text

                ' Empty values are rejected in both columns. Cancel keeps the edit from being
                ' committed.
                If memberName.Length = 0 Then
                    MessageBox.Show("You need to enter a valid value.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Return
                End If


                If e.Col = 0 Then  ' column 0 = member name

                    ' Rejects a name that is stored and differs from the name the row had when
                    ' editing began. For example, leaving "Sales" as "Sales" passes, but renaming
                    ' it to an existing "Costs" is rejected.
                    If Me.ExistsMemberName(memberName) And memberName.Equals(_sMemberEdit) = False Then
                        MessageBox.Show("A member name by that name already exists.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                    Else
                        e.Cancel = False
                    End If

                Else
                    e.Cancel = False
                End If

            Catch ex As Exception
                HandleException(ex)
            End Try
        End Sub


        Private Sub MemberNameTree_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles Me.AfterEdit
            Try

                Dim col As Integer = e.Col
                ' Reads the other column of the edited row: column 1 after editing column 0, and
                ' column 0 otherwise.
                Dim memberName As String = CStr(GetData(e.Row, IIf(col = 0, 1, 0)))

                ' Convert.ToString turns an empty cell into an empty string, so the length check
                ' below catches it.
                memberName = Convert.ToString(GetData(e.Row, IIf(col = 0, 1, 0)))

                If memberName Is Nothing Then
                    StartEditing(e.Row, CInt(IIf(col = 0, 1, 0)))
                    Return
                End If

                ' If the other cell is empty, its editor opens and nothing is stored yet. For a
                ' new row, entering the name in column 0 opens column 1. When column 1 is
                ' finished, this handler runs again with both cells filled and the row is saved.
                If memberName.Length = 0 Then
                    StartEditing(e.Row, CInt(IIf(col = 0, 1, 0)))
                    Return
                End If

                ' Get the member name:
                Dim sMemberName As String = CStr(GetData(e.Row, 0))

                ' Get the unique name:
                Dim sUniqueName As String = CStr(GetData(e.Row, 1))

                ' Any mode other than AddMember, including None, is treated as an update of the
                ' entry named by _sMemberEdit.
                If Me._enmEditMode = EditMode.AddMember Then
                    ' Add the member name
                    AddMemberNameImpl(sMemberName, sUniqueName)
                Else
                    ' Update the member name
                    EditMemberNameImpl(sMemberName, sUniqueName)
                End If

                ' Resets the state only after the row has been written, so the next edit starts
                ' clean.
                _enmEditMode = EditMode.None
                _sMemberEdit = String.Empty

            Catch ex As Exception
                HandleException(ex)
            End Try
        End Sub

        Private Sub MemberNameTree_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles Me.StartEdit
            Try
                ' Always records column 0's value, whichever column is being edited, because the
                ' stored entries are looked up by Name.
                _sMemberEdit = CStr(GetData(e.Row, 0))
            Catch ex As Exception
                HandleException(ex)
            End Try
        End Sub

        Private Sub InitializeComponent()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        End Sub

    End Class
End Namespace
