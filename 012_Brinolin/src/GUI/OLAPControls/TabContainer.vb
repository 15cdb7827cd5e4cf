Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.Helper.Container
Imports Brinolin.GUI.Controls.ClientHelper
Imports Brinolin.GUI.Controls.ControlHelper

Namespace GUI.OLAPControls
#Region " Class TabContainer "

    ''' <summary>
    ''' Strip of sheet tabs laid out left to right. _tabPages holds the display order; each entry is
    ''' also a child control.
    ''' </summary>
    Public Class TabContainer
        Inherits Panel

        ' Private consts.
        Private Const LEFTDISTANCE As Integer = 8
        ''' <summary>
        ''' Used twice: as the padding added to each tab's measured text width in SetWidth, and as
        ''' the 16-pixel step from 24 to 40 in the parent's height in ArrangeItems.
        ''' </summary>
        Private Const SCROLLBARHEIGHT As Integer = 16

        ' Private member variables.
        Private _bIncreasedHeight As Boolean
        ''' <summary>
        ''' The order in this list is the on-screen order. Every add, remove or move must update
        ''' this list and Me.Controls together.
        ''' </summary>
        Private _tabPages As ArrayList
        Private _bAllowDragging As Boolean
        Private _bAllowContextMenu As Boolean
        Private _bIsEditable As Boolean

        ' Public events.
        Public Event TabpageRenamed(ByVal sender As Object, ByVal e As TabpageRenamedEventArgs)
        Public Event TabpageAdded(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Event BeforeTabpageRemoved(ByVal sender As Object, ByVal e As TabpageRemoveEventArgs)
        Public Event TabpageRemoved(ByVal sender As Object, ByVal e As TabpageRemoveEventArgs)
        Public Event SelectedTabChanged(ByVal sender As Object, ByVal e As SelectedTabChangeEventArgs)

        ''' <summary>
        ''' The strip starts empty. The host adds the first sheet through AddTabExt.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            Init()
        End Sub

        ' Initializes the control.
        Private Sub Init()
            ' Every method wraps a caught exception in a new System.Exception with the same
            ' message. Callers get the original error as InnerException, never as its own type.
            Try

                _tabPages = New ArrayList()
                Me.AutoScroll = True
                _bIncreasedHeight = False

                SetStyle(ControlStyles.ResizeRedraw, True)

                _bAllowDragging = False
                _bAllowContextMenu = False
                _bIsEditable = False

                ' With no tabs this returns at once and does not touch Parent, which is still
                ' Nothing while the constructor runs.
                ArrangeItems()

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Gets or sets the property indicating whether or not the context menu is allowed to show up when clicking
        '  with the secondary (right) mouse button.
        '  
        ' Description:
        '  Gets or sets the property indicating whether or not the context menu is allowed to show up when clicking
        '  with the secondary (right) mouse button.
        Public Property AllowContextMenu() As Boolean
            Get
                Return _bAllowContextMenu
            End Get

            Set(ByVal Value As Boolean)
                _bAllowContextMenu = Value
            End Set
        End Property

        ' Gets or sets the property indicating whether or not repositioning of tabs is allowed.
        '  
        ' Description:
        '  Gets or sets the property indicating whether or not repositioning of tabs is allowed.
        Public Property AllowDragging() As Boolean
            Get
                Return _bAllowDragging
            End Get
            Set(ByVal Value As Boolean)
                _bAllowDragging = Value
            End Set
        End Property

        ' Gets or sets the property indicating whether or not the control is editable.
        '  
        ' Description:
        '  Gets or sets the property indicating whether or not the control is editable.
        Public Property IsEditable() As Boolean
            Get
                Return _bIsEditable
            End Get

            Set(ByVal Value As Boolean)
                _bIsEditable = Value
            End Set
        End Property

        ' Places the tabs in the display area and sets the correct color attributes and 
        '  lets the tabs adapt themselves to possible changes in the collection of tabs.
        '  
        ' Description:
        '  Places the tabs in the display area and sets the correct color attributes and 
        '  lets the tabs adapt themselves to possible changes in the collection of tabs.
        Public Sub ArrangeItems()
            Try
                Dim tabPage As Tabpage
                Dim nLeft As Integer

                nLeft = 2

                ' Parent is used only when at least one tab exists. From then on the strip needs a
                ' parent.
                If _tabPages.Count > 0 Then
                    ' This check uses the last tab's Left from the previous layout, before the
                    ' loop below moves it. It is measured against the current width and scroll
                    ' offset.
                    tabPage = CType(_tabPages.Item(_tabPages.Count - 1), Tabpage)
                    SetWidth(tabPage)

                    ' Check if the last tab(page) can be displayed entirely on the first row.
                    If (tabPage.Left + AutoScrollPosition.X + tabPage.Width) > Me.Width Then
                        ' The height grows from 24 to 40 only when it is exactly 24, so a parent
                        ' height set to any other value is kept. When the last tab fits, the
                        ' height always resets to 24.
                        If Me.Parent.Height = 24 Then
                            ' Increase the height of the area to display the tabs on two lines.
                            Me.Parent.Height = 40
                        End If
                    Else
                        Me.Parent.Height = 24
                    End If

                    For Each tabPage In _tabPages
                        SetWidth(tabPage)
                        ' AutoScrollPosition.X is zero or negative when scrolled, so adding it
                        ' shifts every tab into the visible client area. Example with widths 50
                        ' and 70 and no scroll: Left values 2 and 54, and the next tab would start
                        ' at 126.
                        tabPage.Left = nLeft + AutoScrollPosition.X
                        tabPage.Top = 2
                        tabPage.Height = 20
                        nLeft = nLeft + tabPage.Width + 2
                    Next
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Sets the width of a tab according to the tab's text.
        '  
        ' Description:
        '  Sets the width of a tab according to the tab's text.
        '  
        ' Parameters:
        '  tabPage: Tab(page) the width of which is to be set.
        '  
        Private Sub SetWidth(ByVal tabpage As Tabpage)
            Try

                Dim grap As System.Drawing.Graphics = tabpage.CreateGraphics()
                ' Example: text measuring 40.3 pixels gives CInt(40.3 + 16) = 56.
                tabpage.Width = CInt(grap.MeasureString(tabpage.Text, Me.Font).Width + SCROLLBARHEIGHT)
                grap.Dispose()

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Opens the dialog to add a tab.
        <CustomMenuItem("Add Sheet...", 0)> _
        Public Sub AddTab()
            Try
                Dim name As String

                name = GetInputboxValue("Claudia 2005", "Add Sheet", "Enter the name of the sheet:")
                ' The Integer Length is used as a Boolean, so an empty entry adds nothing. A
                ' duplicate name shows a message and leaves the method before ArrangeItems.
                If name.Length Then
                    If name = "(End)" Then
                        MessageBox.Show("A sheet cannot be named (End).", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    ElseIf ExistsTabpage(name) Then
                        MessageBox.Show("A sheet with this name already exists.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        AddTabExt(name)
                    End If
                End If
                ArrangeItems()
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Returns the collection of tab(page)s.
        '  
        ' Description:
        '  Returns the collection of tab(page)s.
        '  
        ' Return value:
        '  <man>The collection of tab(page)s currently displayed in the container.</man>
        '  
        Public ReadOnly Property Tabpages() As ArrayList
            Get
                ' Returns the live list, not a copy. Changes made through it raise no events and
                ' do not update Me.Controls.
                Return _tabPages
            End Get
        End Property

        ' Removes a tab from the collection of tabs.
        <CustomMenuItem("Delete Sheet", 1)> _
        Public Sub RemoveTab()
            Try
                Dim tabIndex As Integer
                Dim nXcnt As Integer
                ' BeforeTabpageRemoved is raised here with the selected page, before the one-sheet
                ' check and the confirmation. RemoveTabExt raises it again, so handlers see it
                ' twice for one delete and can cancel at either point.
                Dim er As New TabpageRemoveEventArgs(GetSelectedTabpage())
                Dim tabpage As Tabpage

                ' Raise event.
                RaiseEvent BeforeTabpageRemoved(Me, er)
                If er.Cancel Then Exit Sub

                ' Retrieve the nr. of tab(page)s in the collection.
                nXcnt = _tabPages.Count

                ' The rule that at least one sheet must remain is enforced only on this dialog
                ' path. RemoveTabExt does not check it.
                If nXcnt = 1 Then
                    MessageBox.Show("You cannot delete this sheet." + Chr(10) + Chr(10) + _
                       "At least one sheet must always exist.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If MessageBox.Show("Do you really want to delete this sheet?", "Claudia 2005", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    tabpage = CType(GetCtrlFromProperty(Me, GetType(Tabpage), "Selected", True), Tabpage)
                    If Not tabpage Is Nothing Then
                        tabIndex = _tabPages.IndexOf(tabpage)
                        RemoveTabExt(tabIndex)
                    End If

                End If

                ArrangeItems()

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Renames a tabpage.
        <CustomMenuItem("Rename Sheet...", 3)> _
        Public Sub RenameTab()
            Try
                Dim tabpage As Tabpage
                Dim sName As String

                ' Retrieve the selected tab(page).
                tabpage = GetSelectedTabpage()
                If Not tabpage Is Nothing Then

                    sName = GetInputboxValue("Claudia 2005", "Rename Sheet", "Enter the name of the sheet:", tabpage.Text)
                    If sName.Length Then
                        RenameTabExt(tabpage, sName)
                    End If

                End If

                ArrangeItems()
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Changes the position of a particular tab(page).
        <CustomMenuItem("Move Sheet...", 2)> _
        Public Sub MoveTabpage()
            Try
                Dim items As ArrayList = New ArrayList()
                Dim tabPage As Tabpage
                Dim tabpageSelected As Tabpage
                Dim tabpageTo As Tabpage
                Dim sTmp As Object
                Dim sourceList As ArrayList
                Dim nTo As Integer

                tabpageSelected = GetSelectedTabpage()
                sourceList = _tabPages

                For Each tabPage In _tabPages

                    If Not tabPage Is tabpageSelected Then
                        items.Add(tabPage.Text)
                    End If

                Next
                ' "(End)" is a marker entry for placing the sheet last. RenameTabExt(Tabpage,
                ' String) rejects it as a sheet name so it cannot clash with a real sheet.
                items.Add("(End)")

                sTmp = GetItem("Claudia 2005", "Move Sheet", "Sheets:", items)
                If Not sTmp Is Nothing Then
                    ' With before = False, Count - 1 becomes Count in MoveTabpageExt. After the
                    ' source is removed, that index points past the last page, so the sheet ends
                    ' up last.
                    nTo = _tabPages.Count - 1
                    If Not sTmp = "(End)" Then
                        tabpageTo = GetTabpage(sTmp)
                        ' The selected sheet is inserted before the chosen sheet. Lookup by text
                        ' relies on sheet names being unique, which the add and rename dialogs
                        ' enforce.
                        MoveTabpageExt(_tabPages.IndexOf(tabpageSelected), _tabPages.IndexOf(tabpageTo), True)
                    Else
                        MoveTabpageExt(_tabPages.IndexOf(tabpageSelected), nTo, False)
                    End If
                End If

                ArrangeItems()

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Selects the tabpage.
        Public Sub SelectTabpage(ByVal index As Integer)
            Try
                Dim tabpage As Tabpage

                ' Set current tab (if existing) to Selected=false.
                tabpage = CType(GetCtrlFromProperty(Me, GetType(Tabpage), "Selected", True), Tabpage)
                tabpage.Selected = False

                ' Set tab with index 'index' to Selected=true.
                tabpage = CType(_tabPages.Item(index), Tabpage)
                tabpage.Selected = True
                ' The strip is repainted before SelectedTabChanged, so handlers see the new
                ' selection already drawn.
                Me.Refresh()

                ' Raise the SelectedTabChanged event.
                RaiseEvent SelectedTabChanged(Me, New SelectedTabChangeEventArgs(tabpage))

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Selects the tabpage.
        Public Sub SelectTabpage(ByVal tabPage As Tabpage)
            Try
                Dim tabpage_ As Tabpage

                ' Set current tab (if existing) to Selected=false.
                tabpage_ = CType(GetCtrlFromProperty(Me, GetType(Tabpage), "Selected", True), Tabpage)
                tabpage_.Selected = False

                ' Set the given tab to Selected=true.
                tabPage.Selected = True

                Me.Refresh()

                ' Raise the SelectedTabChanged event.
                RaiseEvent SelectedTabChanged(Me, New SelectedTabChangeEventArgs(tabPage))

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Gets the collection item by the name.
        '  
        ' Description:
        '  Gets the collection item by the name.
        '  
        ' Parameters:
        '  name: Name of the tabpage to return.
        '  
        ' Return value:
        '  <man>Tabpage with the specified name.</man>
        '  
        Public Function GetTabpage(ByVal name As String) As Tabpage
            Try

                Dim tabPage As Tabpage
                Dim bFound As Boolean = False

                For Each tabPage In _tabPages
                    If tabPage.Text = name Then
                        bFound = True
                        Exit For
                    End If
                Next

                ' After Exit For the loop variable still holds the match. bFound tells that case
                ' apart from the loop ending on the last page without a match.
                If bFound Then
                    Return tabPage
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Function

        ' Gets the tabpage from the collection.
        '  
        ' Description:
        '  Gets the tabpage from the collection.
        '  
        ' Parameters:
        '  index: Index of the item to retrieve.
        '  
        ' Return value:
        '  <man>Tabpage with the specified index.</man>
        '  
        Public Function GetTabpage(ByVal index As Integer) As Tabpage
            Try
                Return CType(_tabPages.Item(index), Tabpage)
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Function

        ' Returns the selected tabpage.
        Public Function GetSelectedTabpage() As Tabpage
            Try
                Dim tabpage As Tabpage
                tabpage = CType(GetCtrlFromProperty(Me, GetType(Tabpage), "Selected", True), Tabpage)
                Return tabpage
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Function

        ' Add tab(page) to the control.
        '  
        ' Description:
        '  Add tab(page) to the control.
        '  
        ' Parameters:
        '  text: Text to display on the tab.
        '  
        ' Return value:
        '  <man>Tabpage with the specified text.</man>
        '  
        Public Function AddTabExt(ByVal text As String) As Tabpage
            Try

                If text Is Nothing Then
                    Throw New ArgumentNullException("text", "A name must be assigned to the tab.")
                End If

                If text.Length = 0 Then
                    Throw New ArgumentOutOfRangeException("text", "A name must be assigned to the tab.")
                End If

                Dim tpDown As Integer

                tpDown = _tabPages.Count - 1

                If tpDown <> -1 Then
                    ' Clears the selection on every existing tab so the new one is the only
                    ' selected tab.
                    SetCtrlProperties(Me, GetType(Tabpage), "Selected", False)
                End If

                Dim tabPage As Tabpage = New Tabpage(Me, text)

                ' The tab is added to Controls before the list, so both hold it before any layout
                ' runs.
                Me.Controls.Add(tabPage)
                _tabPages.Add(tabPage)
                tabPage.Selected = True

                ' These are placeholder values. ArrangeItems sets Top 2, Height 20 and the real
                ' Left.
                tabPage.Height = 1
                tabPage.Left = 1
                tabPage.Top = 1

                ' SelectedTabChanged is raised here, before TabpageAdded below. Handlers of the
                ' selection event can already find the new tab in Tabpages.
                SelectTabpage(tabPage)
                SetWidth(tabPage)

                ' Only MouseDown and DragDrop are wired per tab. A tab added by other means gets
                ' no selection, menu or drop handling.
                AddHandler tabPage.MouseDown, AddressOf tabPage_MouseDown
                AddHandler tabPage.DragDrop, AddressOf tabPage_DragDrop

                ArrangeItems()
                Me.Refresh()

                ' Raise the TabpageAdded event.
                RaiseEvent TabpageAdded(Me, New System.EventArgs)

                AddTabExt = tabPage

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Function

        ' Execute MoveTabpageExt when tab(page) is dragged and dropped.
        Private Sub tabPage_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
            Try
                Dim bBefore As Boolean
                Dim tabpageSource As Tabpage
                Dim tabpageDest As Tabpage

                tabpageDest = CType(sender, Tabpage)
                ' A drop on the left half puts the source before the target. Example: on an
                ' 80-pixel tab, a drop at X = 30 is below 40, so it goes before.
                If ((tabpageDest.PointToClient(New Point(e.X, e.Y))).X < (tabpageDest.Width / 2)) Then
                    bBefore = True
                Else
                    bBefore = False
                End If

                ' The drag data must carry the Tabpage object itself. If the source is not in the
                ' list, IndexOf returns -1 and the move fails.
                tabpageSource = CType(e.Data.GetData(GetType(Tabpage)), Tabpage)

                ' Any exception from the move is swallowed here. A failed drop raises nothing to
                ' the host.
                MoveTabpageExt(_tabPages.IndexOf(tabpageSource), _tabPages.IndexOf(tabpageDest), bBefore)

            Catch ex As Exception

            End Try
        End Sub

        ' Select tabpage on MouseDown and display the context menu.
        Private Sub tabPage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            Try
                Dim contextMenu As ContextMenu

                ' Every mouse button selects the tab and raises SelectedTabChanged, even when the
                ' tab was already selected.
                SetCtrlProperties(Me, GetType(Tabpage), "Selected", False)
                CType(sender, Tabpage).Selected = True
                RaiseEvent SelectedTabChanged(Me, New SelectedTabChangeEventArgs(CType(sender, Tabpage)))
                ArrangeItems()
                Me.Refresh()

                ' If the user right-clicks a tab, display the context menu.
                If (e.Button = MouseButtons.Right And e.Clicks = 1 And Me._bAllowContextMenu = True) Then
                    ' Reached only for a single right click while AllowContextMenu is True. Other
                    ' clicks only select.
                    contextMenu = GetContextMenu(Me)
                    contextMenu.Show(CType(sender, Control), New Point(e.X, e.Y))
                End If
            Catch ex As Exception
                HandleException(ex)
            End Try
        End Sub

        ' Removes a tab(page) from the control.
        '  
        ' Description:
        '  Removes a tab(page) from the control.
        '  
        ' Parameters:
        '  index: Index of the tabpage to remove.
        '  
        Public Sub RemoveTabExt(ByVal index As Integer)
            Try
                Dim tabPage As Tabpage
                Dim er As TabpageRemoveEventArgs
                ' ArrayList.Item throws ArgumentOutOfRangeException for an index outside the list.
                ' That error arrives wrapped, not as the one thrown below.
                tabPage = CType(_tabPages.Item(index), Tabpage)
                If Not tabPage Is Nothing Then

                    er = New TabpageRemoveEventArgs(tabPage)

                    ' Raise the BeforeTabpageRemoved event.
                    RaiseEvent BeforeTabpageRemoved(Me, er)
                    ' If a handler cancels, the method leaves before removing the page and before
                    ' ArrangeItems.
                    If er.Cancel Then Exit Sub

                    ' The same event-args instance is passed to TabpageRemoved, so handlers see
                    ' the same page and Cancel value.
                    RemoveTabImpl(CType(tabPage, Tabpage))

                    ' Raise the TabpageRemoved event.
                    RaiseEvent TabpageRemoved(Me, er)

                Else
                    Throw New ArgumentOutOfRangeException("index", "A sheet with index " + index.ToString() + " does not exist.")
                End If

                ArrangeItems()

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Removes a tab(page) from the control.
        '  
        ' Description:
        '  Removes a tab(page) from the control.
        '  
        ' Parameters:
        '  tabPage: Tab(page) to remove.
        '  
        Friend Overridable Sub RemoveTabImpl(ByVal tabPage As Tabpage)
            Try

                Dim nIndex As Integer
                Dim ctrl As Control
                Dim showtab As Tabpage

                ' Retrieve the index.
                nIndex = _tabPages.IndexOf(tabPage)

                ' Dispose the tab(page) object AND the GUI representing. 
                Me.Controls.Remove(tabPage)

                ' ... and remove the tab(page)'s reference from the collection
                '  of tabs.
                _tabPages.Remove(tabPage)

                ' Dispose comes after both removals, so the list and Controls never hold a
                ' disposed tab.
                tabPage.Dispose()

                ' Depending on whether there are still tab(page)s left, select
                '  the previous tab(page) in the collection or the first tab(page).

                If nIndex = 0 Then
                    ' The previous neighbour is selected. Example: removing index 3 selects the
                    ' page now at index 2. Removing index 0 selects the new first page. If no page
                    ' is left, Item(0) throws.
                    showtab = CType(_tabPages.Item(0), Tabpage)
                Else
                    showtab = CType(_tabPages.Item(nIndex - 1), Tabpage)
                End If

                If Not showtab Is Nothing Then
                    SetCtrlProperties(Me, GetType(Tabpage), "Selected", False)
                    showtab.Selected = True
                    SelectTabpage(showtab)
                Else
                    showtab = CType(_tabPages.Item(0), Tabpage)

                    If Not showtab Is Nothing Then
                        SetCtrlProperties(Me, GetType(Tabpage), "Selected", False)
                        showtab.Selected = True
                        SelectTabpage(showtab)
                    End If

                End If

                ArrangeItems()
                Me.Refresh()

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' This method forces to mark the given sheet
        '  as inactive.
        '  
        ' Description:
        '  This method forces to mark the given sheet
        '  as inactive.
        '  
        ' Parameters:
        '  tab: Sheet to mark as inactive.
        '  
        Friend Sub RemoveTabExt(ByVal tab As Tabpage)
            Try
                Dim er As TabpageRemoveEventArgs
                ' Unlike RemoveTabExt(Integer), this overload raises only BeforeTabpageRemoved,
                ' not TabpageRemoved.
                If tab Is Nothing Then
                    Throw New ArgumentNullException("tab", "The sheet is not initialized.")
                End If

                er = New TabpageRemoveEventArgs(tab)

                ' Raise the beforeTabpageRemoved event.
                RaiseEvent BeforeTabpageRemoved(Me, er)
                If er.Cancel Then Exit Sub

                RemoveTabImpl(tab)

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Changes the position of a particular tab(page).
        '  
        ' Description:
        '  Changes the position of a particular tab(page).
        '  
        ' Parameters:
        '  indexFrom: Current position of the page.
        '  indexTo: Target position of the page.
        '  before: Whether the page is placed before or after the target page.
        '  
        Public Sub MoveTabpageExt(ByVal indexFrom As Integer, ByVal indexTo As Integer, ByVal before As Boolean)
            Try
                Dim tabpageSource As Tabpage
                Dim tabpageDest As Tabpage

                ' Item throws for an index outside the list before the Nothing checks run.
                tabpageSource = CType(_tabPages(indexFrom), Tabpage)
                If tabpageSource Is Nothing Then
                    Throw New ArgumentNullException("indexFrom", "A sheet with index " + indexFrom.ToString() + " does not exist.")
                End If

                tabpageDest = CType(_tabPages(indexTo), Tabpage)
                If tabpageDest Is Nothing Then
                    Throw New ArgumentNullException("indexFrom", "A sheet with index " + indexTo.ToString() + " does not exist.")
                End If

                If Not before Then
                    ' The target index is counted in positions before the source is removed.
                    ' "After" means one past the target.
                    indexTo = indexTo + 1
                End If

                _tabPages.Remove(tabpageSource)

                ' Removing the source page shifts the pages behind it one position forward.
                If indexFrom < indexTo Then indexTo = indexTo - 1

                ' Worked example with 5 pages, moving index 1 after index 3: indexTo becomes 4.
                ' Removing the source leaves 4 pages, and since 1 < 4 indexTo becomes 3. The page
                ' is inserted at 3, right after the former page 3.
                If indexTo < 0 Then indexTo = 0
                ' Insert accepts an index equal to Count and appends there. Only larger values
                ' take the Add branch.
                If indexTo > _tabPages.Count Then
                    _tabPages.Add(tabpageSource)
                Else
                    _tabPages.Insert(indexTo, tabpageSource)
                End If

                ArrangeItems()

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Renames a tab.
        '  
        ' Description:
        '  Renames a tab.
        '  
        ' Parameters:
        '  index: Nr. of the page to rename.
        '  text: New name of the page.
        '  
        Public Sub RenameTabExt(ByVal index As Integer, ByVal text As String)
            Try
                Dim tabpage As Tabpage

                If text Is Nothing Then
                    Throw New ArgumentNullException("text", "A name must be assigned to the tab.")
                End If

                If text.Length = 0 Then
                    Throw New ArgumentOutOfRangeException("text", "A name must be assigned to the tab.")
                End If

                tabpage = CType(_tabPages(index), Tabpage)

                If tabpage Is Nothing Then
                    Throw New ArgumentNullException("indexFrom", "A sheet with index " + index.ToString() + " does not exist.")
                End If

                ' Renaming a page to its current name passes this check. This overload neither
                ' rejects "(End)" nor raises TabpageRenamed.
                If ExistsTabpage(text) And (tabpage.Text <> text) Then
                    MessageBox.Show("A sheet with this name already exists.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    CType(_tabPages.Item(index), Tabpage).Text = text
                End If

                ArrangeItems()
                Me.Refresh()

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Renames a tab.
        '  
        ' Description:
        '  Renames a tab.
        '  
        ' Parameters:
        '  tabpage: Page to rename.
        '  text: New name of the page.
        '  
        Friend Sub RenameTabExt(ByVal tabPage As Tabpage, ByVal text As String)
            Try

                Dim sOldName As String
                Dim sNewName As String

                If text Is Nothing Then
                    Throw New ArgumentNullException("text", "A name must be assigned to the tab.")
                End If

                If text.Length = 0 Then
                    Throw New ArgumentOutOfRangeException("text", "A name must be assigned to the tab.")
                End If

                If tabPage Is Nothing Then
                    Throw New ArgumentNullException("sheet", "A sheet is not initialized.")
                End If

                ' "(End)" is the marker entry in the Move Sheet list, so a sheet with that name
                ' could not be chosen as a target there.
                If text = "(End)" Then
                    MessageBox.Show("A sheet cannot be renamed to (End).", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' A rename to the page's own name is allowed and still raises TabpageRenamed, with
                ' equal old and new names.
                If ExistsTabpage(text) And tabPage.Text <> text Then
                    MessageBox.Show("A sheet with this name already exists.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    sOldName = tabPage.Text
                    sNewName = text
                    tabPage.Text = text
                End If

                ' The tab is measured again because its text changed. ArrangeItems then moves the
                ' tabs after it.
                SetWidth(tabPage)
                ArrangeItems()
                Me.Refresh()

                ' Raise the TabpageRenamed event.
                RaiseEvent TabpageRenamed(Me, New TabpageRenamedEventArgs(sOldName, sNewName))

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ' Checks for existing tabpage.
        '  
        ' Description:
        '  Checks for existing tabpage.
        '  
        ' Return value:
        '  <man>True if the tabpage exists else false.</man>
        '  
        Public Function ExistsTabpage(ByVal text As String)
            Try
                Dim tab As Tabpage
                Dim bFound As Boolean = False

                ' Names are compared with =, and the first match ends the search.
                For Each tab In _tabPages
                    If tab.Text = text Then
                        bFound = True
                        Exit For
                    End If
                Next

                ' The function is declared without As, so it returns an Object holding a Boolean.
                ' Callers combine it with And, which evaluates both sides.
                Return bFound
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Function

        ' Arranging the display tabs.
        Private Sub TabContainer_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Resize
            Try
                ' ResizeRedraw is set, so the strip is also repainted after this layout.
                ArrangeItems()

            Catch ex As Exception
                HandleException(ex)
            End Try
        End Sub

        ' Arranging the display tabs.
        Private Sub TabContainer_Layout(ByVal sender As System.Object, ByVal e As LayoutEventArgs) Handles MyBase.Layout
            Try
                ' Exceptions during layout are swallowed here, while the Resize handler reports
                ' them through HandleException.
                ArrangeItems()
            Catch ex As Exception
            End Try
        End Sub
    End Class

#End Region

#Region " Class SelectedTabChangeEventArgs "

    ''' <summary>
    ''' Provides information about the SelectedTabChanged event.
    ''' </summary>
    ''' <remarks>
    ''' Provides information about the SelectedTabChanged event.
    ''' </remarks>
    Public Class SelectedTabChangeEventArgs
        Inherits EventArgs
        Private _tab As Tabpage

        ''' <summary>
        ''' Creates an instance of the <see cref="T:Brinolin.GUI.OLAPControls.SelectedTabChangeEventArgs"/> class.
        ''' </summary>
        ''' <remarks>
        ''' Creates an instance of the <see cref="T:Brinolin.GUI.OLAPControls.SelectedTabChangeEventArgs"/> class.
        ''' </remarks>
        ''' <param name="tabpage">Tabpage reference.</param>
        Public Sub New(ByVal tabpage As Tabpage)
            _tab = tabpage
        End Sub

        ''' <summary>
        ''' Gets the tabpage being selected.
        ''' </summary>
        ''' <remarks>
        ''' Gets the tabpage being selected.
        ''' </remarks>
        Public ReadOnly Property Tabpage() As Tabpage
            Get
                Return _tab
            End Get
        End Property
    End Class

#End Region

#Region " Class TabpageRemoveEventArgs "

    ''' <summary>
    ''' Provides information about the TabpageRemoved event.
    ''' </summary>
    ''' <remarks>
    ''' Provides information about the TabpageRemoved event.
    ''' </remarks>
    Public Class TabpageRemoveEventArgs
        Inherits EventArgs
        Private _bCancel As Boolean
        ''' <summary>
        ''' Cancel starts as False, so the removal goes ahead unless a handler sets it.
        ''' </summary>
        Private _tabpage As Tabpage

        ''' <summary>
        ''' Creates an instance of the <see cref="T:Brinolin.GUI.OLAPControls.TabpageRemoveEventArgs"/> class.
        ''' </summary>
        ''' <remarks>
        ''' Creates an instance of the <see cref="T:Brinolin.GUI.OLAPControls.TabpageRemoveEventArgs"/> class.
        ''' </remarks>
        ''' <param name="tabpage">Tabpage reference.</param>
        Public Sub New(ByVal tabpage As Tabpage)
            _tabpage = tabpage
        End Sub

        ''' <summary>
        ''' Gets the tab being removed.
        ''' </summary>
        ''' <remarks>
        ''' Gets the tab being removed.
        ''' </remarks>
        Public ReadOnly Property Tabpage() As Object
            Get
                ' Typed as Object, so handlers must cast the value to Tabpage.
                Return _tabpage
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets whether or not to cancel the action.
        ''' </summary>
        ''' <remarks>
        ''' Gets or sets whether or not to cancel the action.
        ''' </remarks>
        Public Property Cancel() As Boolean
            Get
                Return _bCancel
            End Get
            Set(ByVal Value As Boolean)
                _bCancel = Value
            End Set
        End Property
    End Class

#End Region

#Region " Class TabpageRenamedEventArgs "

    ''' <summary>
    ''' Provides information about the TabpageRenamed event.
    ''' </summary>
    ''' <remarks>
    ''' Provides information about the TabpageRenamed event.
    ''' </remarks>
    Public Class TabpageRenamedEventArgs
        Inherits EventArgs

        Private _sNameBefore As String
        Private _sNameAfter As String

        ''' <summary>
        ''' Creates an instance of the <see cref="T:Brinolin.GUI.OLAPControls.TabpageRenamedEventArgs"/> class.
        ''' </summary>
        ''' <remarks>
        ''' Creates an instance of the <see cref="T:Brinolin.GUI.OLAPControls.TabpageRenamedEventArgs"/> class.
        ''' </remarks>
        ''' <param name="beforeName">String containing the name of the tab before renamed.</param>
        ''' <param name="afterName">String containing the name of the tab after renamed.</param>
        Public Sub New(ByVal beforeName As String, ByVal afterName As String)
            _sNameAfter = afterName
            _sNameBefore = beforeName
        End Sub

        ''' <summary>
        ''' Gets the name of the tab before it is renamed.
        ''' </summary>
        ''' <remarks>
        ''' Gets the name of the tab before it is renamed.
        ''' </remarks>
        Public ReadOnly Property NameBefore() As String
            Get
                Return _sNameBefore
            End Get
        End Property

        ''' <summary>
        ''' Gets the name of the tab after it is renamed.
        ''' </summary>
        ''' <remarks>
        ''' Gets the name of the tab after it is renamed.
        ''' </remarks>
        Public ReadOnly Property NameAfter() As String
            Get
                Return _sNameAfter
            End Get
        End Property
    End Class

#End Region

End Namespace
