' Builds a context menu of sort choices for an OLAP view, and handles those choices by updating
' the sort settings on an OLAPData object and asking the content to reload. GetSortMenu stores its
' three arguments in shared fields, and both event handlers read those fields later. Each item is
' identified only by its caption text, so the captions in GetSortMenu and the strings in both
' Select Case blocks must stay identical.
Imports System
Imports System.Windows.Forms
Imports Brinolin.GUI
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Data

Namespace GUI.OLAPControls
Public Class SortMenuHelper

    ''' <summary>
    ''' These fields are shared by every menu this class builds, so each call to GetSortMenu
    ''' overwrites them, and items of any earlier menu act on the values from the latest call.
    ''' </summary>
    Private Shared _olapdata As OLAPData
    ''' <summary>
    ''' Typed as Object, so the GetOLAPData call in mnuSort_Click is late bound; an object without
    ''' that method fails there at run time, and the handler passes the error to
    ''' ClientHelper.HandleException.
    ''' </summary>
    Private Shared _content As Object
    ''' <summary>
    ''' Copied into OLAPData.SortTuple when any direction other than None is chosen.
    ''' </summary>
    Private Shared _sTuple As String

    Public Shared Function GetSortMenu(ByVal od As OLAPData, ByVal content As Object, ByVal tuple As String) As ContextMenu


        Try

            _olapdata = od
            _content = content
            _sTuple = tuple

            Dim oMenu As ContextMenu
            oMenu = New ContextMenu

            '''''''''''''''''''''''''''''''''''''
            'Sorting
            Dim oMenuItem As CustomMenuItem

            oMenuItem = New CustomMenuItem("Sort Ascending", True)
            ' An item starts checked only when it matches the current direction; for example, if
            ' GetSortDirection returns Desc, only "Sort Descending" starts checked.
            If _olapdata.GetSortDirection() = OLAPData.SortDirection.Asc Then oMenuItem.Checked = True
            AddHandler oMenuItem.Click, AddressOf mnuSort_Click
            AddHandler oMenuItem.CheckedEvent, AddressOf mnuSortChecked_Click
            oMenu.MenuItems.Add(oMenuItem)

            oMenuItem = New CustomMenuItem("Sort Ascending (Break Hierarchy)", True)
            If _olapdata.GetSortDirection() = OLAPData.SortDirection.BASC Then oMenuItem.Checked = True
            AddHandler oMenuItem.Click, AddressOf mnuSort_Click
            AddHandler oMenuItem.CheckedEvent, AddressOf mnuSortChecked_Click
            oMenu.MenuItems.Add(oMenuItem)

            oMenuItem = New CustomMenuItem("Sort Descending", True)
            If _olapdata.GetSortDirection() = OLAPData.SortDirection.Desc Then oMenuItem.Checked = True
            AddHandler oMenuItem.Click, AddressOf mnuSort_Click
            AddHandler oMenuItem.CheckedEvent, AddressOf mnuSortChecked_Click
            oMenu.MenuItems.Add(oMenuItem)

            oMenuItem = New CustomMenuItem("Sort Descending (Break Hierarchy)", True)
            If _olapdata.GetSortDirection() = OLAPData.SortDirection.BDESC Then oMenuItem.Checked = True
            AddHandler oMenuItem.Click, AddressOf mnuSort_Click
            AddHandler oMenuItem.CheckedEvent, AddressOf mnuSortChecked_Click
            oMenu.MenuItems.Add(oMenuItem)

            ' No handlers are attached to this item, so clicking it never changes the sort.
            oMenuItem = New CustomMenuItem("-", True)
            oMenu.MenuItems.Add(oMenuItem)

            oMenuItem = New CustomMenuItem("None", True)
            If _olapdata.GetSortDirection() = OLAPData.SortDirection.NONE Then oMenuItem.Checked = True
            AddHandler oMenuItem.Click, AddressOf mnuSort_Click
            AddHandler oMenuItem.CheckedEvent, AddressOf mnuSortChecked_Click
            oMenu.MenuItems.Add(oMenuItem)

            '''''''''''''''''''''''''''''''''''''

            Return oMenu

        Catch exp As Exception
            ' Rethrows with the same message and keeps the original as the inner exception, so the
            ' caller gets no menu.
            Throw New Exception(exp.Message, exp)
        End Try

    End Function
    ''' <summary>
    ''' Checks the item whose caption matches the current SortDir when the item raises CheckedEvent.
    ''' It only ever sets e.Checked to True and never clears it.
    ''' </summary>
    Private Shared Sub mnuSortChecked_Click(ByVal sender As System.Object, ByVal e As Brinolin.GUI.Controls.CheckedEventArgs)

        Try

            Dim oSubMenuItem As CustomMenuItem
            Dim sText As String
            oSubMenuItem = CType(sender, CustomMenuItem)
            sText = oSubMenuItem.Text

            'If the current menu item IS sorting, make sure its text is checked
            'This is necessary because the menu is only reconstructed when 
            'data is refreshed.
            Select Case sText
                Case "Sort Ascending"
                    If _olapdata.SortDir = OLAPData.SortDirection.Asc Then e.Checked = True
                Case "Sort Ascending (Break Hierarchy)"
                    If _olapdata.SortDir = OLAPData.SortDirection.BASC Then e.Checked = True
                Case "Sort Descending"
                    If _olapdata.SortDir = OLAPData.SortDirection.Desc Then e.Checked = True
                Case "Sort Descending (Break Hierarchy)"
                    If _olapdata.SortDir = OLAPData.SortDirection.BDESC Then e.Checked = True
                Case "None"
                    If _olapdata.SortDir = OLAPData.SortDirection.NONE Then e.Checked = True
            End Select

        Catch exp As Exception
            ' Errors are reported here rather than rethrown, because this runs as an event
            ' handler.
            ClientHelper.HandleException(exp)
        End Try

    End Sub
    ''' <summary>
    ''' Sets the tuple and then the direction before reloading, so GetOLAPData sees both new values.
    ''' </summary>
    Private Shared Sub mnuSort_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim oSubMenuItem As CustomMenuItem
            Dim sText As String
            oSubMenuItem = CType(sender, CustomMenuItem)
            sText = oSubMenuItem.Text

            'If None was selected, do not set the sort tuple, as the default (left position)
            'is the tuple to be sorted.
            If sText <> "None" Then _olapdata.SortTuple = _sTuple

            ' A caption that matches no case leaves SortDir unchanged, but the content is still
            ' reloaded.
            Select Case sText
                Case "Sort Ascending"
                    _olapdata.SortDir = OLAPData.SortDirection.Asc
                Case "Sort Ascending (Break Hierarchy)"
                    _olapdata.SortDir = OLAPData.SortDirection.BASC
                Case "Sort Descending"
                    _olapdata.SortDir = OLAPData.SortDirection.Desc
                Case "Sort Descending (Break Hierarchy)"
                    _olapdata.SortDir = OLAPData.SortDirection.BDESC
                Case "None"
                    _olapdata.SortDir = OLAPData.SortDirection.NONE
            End Select

            _content.GetOLAPData()

        Catch exp As Exception
            ClientHelper.HandleException(exp)
        End Try

    End Sub

End Class
End Namespace
