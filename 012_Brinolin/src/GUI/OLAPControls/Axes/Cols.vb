' Implements the column drop zone of the pivot layout as a scrolling, double-buffered panel that
' paints its own border and caption. A dimension dragged in from the row panel is handed to its
' shared LayoutManager, which moves it onto the column axis. A right-click builds a fresh context
' menu from ControlHelper and lets listeners edit it through BeforeContextMenuIsShown. It then
' ticks each dimension entry the layout already holds. Clicking an entry adds that dimension to
' the columns or, if it was ticked, removes it from both axes.
Imports Brinolin.OLAP.Constants.OLAPConstants
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.Controls


Namespace GUI.OLAPControls.Axes
    Public Class Cols
        Inherits Panel

#Region " Variables "
        Private _sAxis As String = "Cols"
        ''' <summary>
        ''' Shared with the row panel; this panel makes every axis change through this object rather
        ''' than in its own lists.
        ''' </summary>
        Friend _layoutManager As LayoutManager
        Private _dimensionList As DimensionList
        Friend _bMouseEnter As Boolean
        Private _ctxMenu As ContextMenu 'ContextMenu
#End Region

#Region " Events "
        ''' <summary>
        ''' Raised after the first menu item is taken out but before click handlers are wired, so
        ''' items a listener adds also get mnuItem_Clicked.
        ''' </summary>
        Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs)
#End Region


#Region " Properties/Methods "
        Sub New(ByVal layoutManager As LayoutManager)
            ' The panel paints all of itself in OnPaint with double buffering, and it repaints on
            ' every resize so that the centred caption follows the size.
            MyBase.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            MyBase.SetStyle(ControlStyles.DoubleBuffer, True)
            MyBase.SetStyle(ControlStyles.UserPaint, True)
            MyBase.SetStyle(ControlStyles.ResizeRedraw, True)
            Me.AutoScroll = True
            _layoutManager = layoutManager
            Me.AllowDrop = True
            _dimensionList = New DimensionList
            _bMouseEnter = False
            Me.BackColor = System.Drawing.Color.White
        End Sub
        ''' <summary>
        ''' This and LayoutManager have no declared type, so callers receive Object and must cast
        ''' it.
        ''' </summary>
        Public ReadOnly Property Axis()
            Get
                Return _sAxis
            End Get
        End Property
        Public ReadOnly Property LayoutManager()
            Get
                Return _layoutManager
            End Get
        End Property
        Public ReadOnly Property DimensionList() As DimensionList
            Get
                Return _dimensionList
            End Get
        End Property
        ''' <summary>
        ''' Accepts only data in the Dimension format whose runtime type is exactly Dimension. A
        ''' subclass gets None because the test compares types, not assignability. OnDragOver
        ''' repeats the test so the effect stays the same while the drag moves across the panel.
        ''' </summary>
        Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
            Try
                Dim draggedData = drgevent.Data.GetData(GetType(Dimension))
                If draggedData Is Nothing Then
                    drgevent.Effect = DragDropEffects.None
                    Exit Sub
                End If
                If draggedData.GetType Is GetType(Dimension) Then
                    drgevent.Effect = DragDropEffects.Move
                Else
                    drgevent.Effect = DragDropEffects.None
                End If
            Catch Excep As System.Exception
                ClientHelper.HandleException(Excep)
            End Try
        End Sub
        Protected Overrides Sub OnDragOver(ByVal drgevent As System.Windows.Forms.DragEventArgs)
            Try
                Dim draggedData = drgevent.Data.GetData(GetType(Dimension))
                If draggedData Is Nothing Then
                    drgevent.Effect = DragDropEffects.None
                    Exit Sub
                End If
                If draggedData.GetType Is GetType(Dimension) Then
                    drgevent.Effect = DragDropEffects.Move
                Else
                    drgevent.Effect = DragDropEffects.None
                End If
            Catch Excep As System.Exception
                ClientHelper.HandleException(Excep)
            End Try
        End Sub
        ''' <summary>
        ''' A drop is accepted only when the dimension's owner is a Rows panel. Anything else,
        ''' including a drag within this panel, ends with None.
        ''' </summary>
        Protected Overrides Sub OnDragDrop(ByVal drgevent As System.Windows.Forms.DragEventArgs)
            Dim droppedDimension As Dimension
            Try
                Dim draggedData = drgevent.Data.GetData(GetType(Dimension))
                If draggedData Is Nothing Then
                    drgevent.Effect = DragDropEffects.None
                    Exit Sub
                End If
                If draggedData.GetType Is GetType(Dimension) Then
                    droppedDimension = CType(draggedData, Dimension)
                    If droppedDimension.Owner.GetType IsNot GetType(Rows) Then
                        drgevent.Effect = DragDropEffects.None
                    Else
                        Dim dimName As String = droppedDimension.d
                        Dim fromIndex As Integer = _
                          CType(droppedDimension.Owner.layoutmanager, LayoutManager).Rows.DimensionList.IndexOf(droppedDimension)
                        ' The target is the last existing slot, so with three column dimensions
                        ' toIndex is 2.
                        Dim toIndex As Integer = _dimensionList.Count - 1
                        CType(droppedDimension.Owner.layoutmanager, LayoutManager).MoveDimension(OLAP.Constants.OLAPConstants.Axis.Row, OLAP.Constants.OLAPConstants.Axis.Column, fromIndex, toIndex, False)
                    End If

                Else
                    drgevent.Effect = DragDropEffects.None
                End If
                ' Clears the drag flag on the owner's layout manager after any drop of the
                ' Dimension type, whether or not a move took place.
                CType(droppedDimension.Owner.layoutmanager, LayoutManager)._bMouseDown = False
            Catch Excep As System.Exception
                ClientHelper.HandleException(Excep)
            End Try
        End Sub
        ''' <summary>
        ''' Only a single right-click opens the menu; a double right-click has Clicks = 2 and is
        ''' ignored.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            Try
                If (e.Button = System.Windows.Forms.MouseButtons.Right And e.Clicks = 1) Then
                    _ctxMenu = ControlHelper.GetContextMenu(_layoutManager)
                    ' The first item from ControlHelper is held back and appended after a
                    ' separator at the end. Because this happens after the handler loop, neither
                    ' that item nor the separator gets mnuItem_Clicked.
                    Dim ctxItemFilter As CustomMenuItem = _ctxMenu.MenuItems(0)
                    _ctxMenu.MenuItems.RemoveAt(0)
                    RaiseEvent BeforeContextMenuIsShown(Me, New CustomMenuItemEventArgs(_ctxMenu))
                    For Each ctxItem As CustomMenuItem In _ctxMenu.MenuItems
                        AddHandler ctxItem.Click, AddressOf mnuItem_Clicked
                    Next
                    Dim ctxItemSeparator As CustomMenuItem
                    ctxItemSeparator = New CustomMenuItem("-", True)
                    _ctxMenu.MenuItems.Add(ctxItemSeparator)
                    _ctxMenu.MenuItems.Add(ctxItemFilter)
                    ' Items with two arguments, a dimension name and a level unique name, are
                    ' ticked when the layout manager already holds them; other items keep their
                    ' state.
                    For Each ctxItem As CustomMenuItem In _ctxMenu.MenuItems
                        If ctxItem.Args.Count = 2 Then ' Dimension
                            If _layoutManager.IsInLayoutManager(CStr(ctxItem.Args.Item(0)), CStr(ctxItem.Args.Item(1))) Then
                                ctxItem.Checked = True
                            Else
                                ctxItem.Checked = False
                            End If
                        End If
                    Next
                    _ctxMenu.Show(Me, New Point(e.X, e.Y))
                End If
            Catch Excep As System.Exception
                ClientHelper.HandleException(Excep)
            End Try
        End Sub
        ''' <summary>
        ''' The Checked state set when the menu opened decides the action. An unticked item adds the
        ''' dimension to the column axis. A ticked one is removed from both the column and the row
        ''' axis, so it leaves the layout wherever it sits.
        ''' </summary>
        Private Sub mnuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim currItem As CustomMenuItem = CType(sender, CustomMenuItem)
                Dim dimName As String
                Dim levUniqueName As String
                If currItem.Args.Count = 2 Then ' Dimension
                    dimName = CStr(currItem.Args.Item(0))
                    levUniqueName = CStr(currItem.Args.Item(1))

                End If

                If Not currItem.Checked Then
                    _layoutManager.AddDimension(OLAP.Constants.OLAPConstants.Axis.Column, dimName, levUniqueName)
                Else
                    _layoutManager.RemoveDimension(OLAP.Constants.OLAPConstants.Axis.Column, dimName, levUniqueName, MouseButtons.None)
                    _layoutManager.RemoveDimension(OLAP.Constants.OLAPConstants.Axis.Row, dimName, levUniqueName, MouseButtons.None)
                End If

            Catch Excep As System.Exception
                ClientHelper.HandleException(Excep)
            End Try
        End Sub
        ''' <summary>
        ''' Pins every added child at (13, 9) with a 1×1 size. The base OnControlAdded is not
        ''' called, so the ControlAdded event is not raised from here.
        ''' </summary>
        Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
            e.Control.Left = 13
            e.Control.Top = 9
            e.Control.Width = 1
            e.Control.Height = 1
            MyBase.Controls.Add(e.Control)
        End Sub
        ''' <summary>
        ''' Draws a light-gray border inset by one pixel so that its right and bottom edges fall
        ''' inside the panel, then a caption offset from the centre. For a 200×60 panel the text
        ''' starts at (75, 20). Convert.ToInt32 rounds halves to even, so a width of 201 gives 75.5
        ''' and the text is drawn at 76.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Dim myFont As New System.Drawing.Font("Arial", 10, FontStyle.Regular)
            Dim myBlackPen As Pen
            Try
                myBlackPen = New Pen(Color.Blue, 1)
                e.Graphics.DrawRectangle(Pens.LightGray, _
                New Rectangle(0, 0, Me.Width - 1, Me.Height - 1))
                e.Graphics.DrawString("Rows", myFont, Brushes.Gray, _
                    Convert.ToInt32(Me.Width / 2 - 25), _
                    Convert.ToInt32(Me.Height / 2 - 10))

            Catch Excep As System.Exception
                ClientHelper.HandleException(Excep)
            Finally
                myFont.Dispose()
                If myBlackPen IsNot Nothing Then myBlackPen.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Resets the form's cursor on every move over the panel. If the panel has no parent form,
        ''' FindForm returns Nothing and the resulting exception goes to
        ''' ClientHelper.HandleException.
        ''' </summary>
        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            Try
                Me.FindForm.Cursor = Cursors.Default
            Catch Excep As System.Exception
                ClientHelper.HandleException(Excep)
            End Try
        End Sub
#End Region
    End Class
End Namespace
