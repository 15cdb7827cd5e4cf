' Implements the row drop zone of the pivot layout, the counterpart of the column panel, as a
' white, scrolling, self-painted panel. Drops are accepted only from the column panel, and the
' move itself is done by the shared LayoutManager. A right-click rebuilds the context menu each
' time and lets BeforeContextMenuIsShown listeners edit it. The menu then ticks dimensions already
' in the layout, and a click either adds a dimension to the row axis or removes it from both axes.
Imports Brinolin.OLAP.Constants.OLAPConstants
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.Controls

#Region " Rows "
Namespace GUI.OLAPControls.Axes
    Public Class Rows
        Inherits Panel
        Private _sAxis As String = "Rows"
        ''' <summary>
        ''' Same LayoutManager instance the column panel uses; adding, removing and moving
        ''' dimensions all go through it.
        ''' </summary>
        Friend _layoutManager As LayoutManager
        Private _dimensionList As DimensionList
        Friend _bMouseEnter As Boolean
        ''' <summary>
        ''' Replaced on every right-click, so items or handlers from a previous menu are not reused.
        ''' </summary>
        Private _ctxMenu As ContextMenu 'ContextMenu
        Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs)

        ''' <summary>
        ''' Any failure while setting styles or fields is rethrown as a plain Exception carrying the
        ''' original message, with the original kept as InnerException.
        ''' </summary>
        Sub New(ByVal layoutManager As LayoutManager)
            Try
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
            Catch Excep As System.Exception
                Throw New Exception(Excep.Message, Excep)
            End Try

        End Sub
        ''' <summary>
        ''' Has no declared type, as does LayoutManager below, so both return Object to callers.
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
        ''' Sets Move only for data whose runtime type is exactly Dimension; missing data or any
        ''' other type shows None. OnDragOver applies the same test on every movement so the cursor
        ''' does not change mid-drag.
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
        ''' Moves a dimension from the column axis to the row axis; a dimension owned by anything
        ''' other than a Cols panel is refused with None.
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
                    If droppedDimension.Owner.GetType IsNot GetType(Cols) Then
                        drgevent.Effect = DragDropEffects.None
                    Else
                        Dim dimName As String = droppedDimension.d
                        ' Inserts at the last current row position; with no row dimensions toIndex
                        ' is -1, and with four it is 3.
                        Dim toIndex As Integer = _dimensionList.Count - 1
                        ' The source index comes from the column panel's list, reached through the
                        ' dragged dimension's own layout manager rather than this panel's field.
                        Dim fromIndex As Integer = _
                                   CType(droppedDimension.Owner.layoutmanager, LayoutManager).Cols.DimensionList.IndexOf(droppedDimension)
                        CType(droppedDimension.Owner.layoutmanager, LayoutManager).MoveDimension(OLAP.Constants.OLAPConstants.Axis.Column, OLAP.Constants.OLAPConstants.Axis.Row, fromIndex, toIndex, False)
                    End If

                Else
                    drgevent.Effect = DragDropEffects.None
                End If
                ' Clears the mouse-down flag on the source layout manager once the drop is
                ' handled, including drops that were refused.
                CType(droppedDimension.Owner.layoutmanager, LayoutManager)._bMouseDown = False
            Catch Excep As System.Exception
                ClientHelper.HandleException(Excep)
            End Try
        End Sub
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            Try
                ' Reacts only to a single right-click; Clicks must equal 1.
                If (e.Button = System.Windows.Forms.MouseButtons.Right And e.Clicks = 1) Then
                    _ctxMenu = ControlHelper.GetContextMenu(_layoutManager)
                    ' Keeps the first item aside so it can be moved to the end, below a new
                    ' separator. Both are added after the handlers are wired, so clicking them
                    ' does not reach mnuItem_Clicked.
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
                    ' The tick on a two-argument entry reflects IsInLayoutManager at the moment
                    ' the menu opens, and mnuItem_Clicked later relies on that tick.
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
        ''' Uses the tick as a toggle. An unticked entry is added to the row axis. A ticked entry is
        ''' removed from rows and then from columns, so it disappears from the layout whichever axis
        ''' held it.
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
                    _layoutManager.AddDimension(OLAP.Constants.OLAPConstants.Axis.Row, dimName, levUniqueName)
                Else
                    _layoutManager.RemoveDimension(OLAP.Constants.OLAPConstants.Axis.Row, dimName, levUniqueName, MouseButtons.None)
                    _layoutManager.RemoveDimension(OLAP.Constants.OLAPConstants.Axis.Column, dimName, levUniqueName, MouseButtons.None)
                End If
            Catch Excep As System.Exception
                ClientHelper.HandleException(Excep)
            End Try
        End Sub
        ''' <summary>
        ''' Every new child is placed at (13, 9) and shrunk to 1×1. Because the base method is not
        ''' called, the ControlAdded event is not raised here.
        ''' </summary>
        Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
            e.Control.Left = 13
            e.Control.Top = 9
            e.Control.Width = 1
            e.Control.Height = 1
            MyBase.Controls.Add(e.Control)
        End Sub
        ''' <summary>
        ''' Draws a one-pixel light-gray frame sized Width - 1 by Height - 1 so it stays visible,
        ''' and a caption about 25 px left and 10 px above centre. A 150×40 panel puts the text at
        ''' (50, 10).
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Dim myFont As New System.Drawing.Font("Arial", 10, FontStyle.Regular)
            Dim myBlackPen As Pen
            Try
                myBlackPen = New Pen(Color.Blue, 1)
                e.Graphics.DrawRectangle(Pens.LightGray, _
                New Rectangle(0, 0, Me.Width - 1, Me.Height - 1))
                e.Graphics.DrawString("Cols", myFont, Brushes.Gray, _
                    Convert.ToInt32(Me.Width / 2 - 25), _
                    Convert.ToInt32(Me.Height / 2 - 10))

            Catch Excep As System.Exception
                ClientHelper.HandleException(Excep)
            Finally
                ' Disposes the pen, when one was made, and the per-paint font even if drawing
                ' threw.
                If myBlackPen IsNot Nothing Then myBlackPen.Dispose()
                myFont.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Puts the form cursor back to the default on every mouse move. With no parent form, the
        ''' exception from FindForm returning Nothing is passed to ClientHelper.HandleException.
        ''' </summary>
        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            Try
                Me.FindForm.Cursor = Cursors.Default
            Catch Excep As System.Exception
                ClientHelper.HandleException(Excep)
            End Try
        End Sub
    End Class
End Namespace
#End Region
