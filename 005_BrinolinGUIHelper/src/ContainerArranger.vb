' Positions the child controls of a container and keeps an ordering among children of one exact
' runtime type, read and written through a late-bound Index property, which Option Strict Off
' allows. An item's offset is the start distance plus the sizes and gaps of all items with a lower
' Index, so ArrangeItem, GetPositionForItem and ScrollBarIsVisible all look children up by Index
' and need the indexes to run without gaps from zero. MoveItem, RemoveItem and MoveItems shift the
' Index of the other items so the sequence stays contiguous after a move or removal. SetLayoutMode
' is separate: it places an ArrayList of ILayoutControl controls in a Panel, either as a row or as
' a wrapping table. Type matching always uses GetType Is type, so derived types never match.
Option Strict Off
Option Explicit On 


Imports system.Windows.Forms


'+++ VERSION    : 2.00.0000
'+++ HISTORY    : 02.03.2005
'+++              First release was 02.03.2005 - changes to vb .net 2003
'******************************************************************************
'*** DESCRIPTION : Contains a method to compute the
'***               new position of a object (e.g. associated)
'*** Class Name : ContainerArranger
'*** Functions  : GetPositionForItem
'***                 computes the new position of an item, based upon an other item
'***                 [if horizontal]
'***                   left = left(lastitem) + width(lastitem) + ITEMSPACE
'***                 [if not horizontal]
'***                   top = top(lastitem) + height(lastitem) + ITEMSPACE
'***             ArrangeItems
'***                 arranges a set of items in a container
'***                   [horizontal]
'***                     from left to right `and / or setting of the width
'***                     the height can could be changed
'***                   [not horizontal]
'***                     from top to bottom `and / or setting of the height
'***                     the width can could be changed
'***                 [note]
'***                   if a vertical / horizontal scrollbar is visible, a 
'***                   bar width / height of 16 pixel is ignored
'***                 [example]
'***                   arrange all tabpages of a tabcontrol with anchoring all
'***                   (Right,Left,Bottom,Top):
'***                   ArrangeItems(tc1,GetType(TabPage)
'***                   to arrange with on control from the each other only vertical:
'***                   ArrangeItems(tc1,GetType(TabPage),true,false)
'*** created    : 28.05.2005
'*** changes    : 02.03.2005, changes to vb .net 2003
'*** SOURCE     : $HeaderDir + "/Classes/Container/ContainerArranger.vb"
'*** $Revision: 1 $
'*** date       : $modtime: 9.08.06 0:44 $
'*********************************************************************

Public Class ContainerArranger


#Region "ENUM, PUBLIC"

    ''' <summary>
    ''' Only Row and Table have a branch in SetLayoutMode; with CanBeMoved the placement loop
    ''' changes no control.
    ''' </summary>
    Public Enum LayoutMode
        Row = 0
        Table = 1
        CanBeMoved = 2
    End Enum

#End Region

#Region "CONST, PRIVATE"

    ''' <summary>
    ''' Pixel gap that SetLayoutMode leaves between neighbouring controls; ArrangeItem takes its gap
    ''' from its itemDistance argument instead.
    ''' </summary>
    Private Const COL_ITEMSPACE As Integer = 2

#End Region

#Region "METHODS, PUBLIC"

    ''' <summary>
    ''' In Row mode, maximized controls go side by side and are stretched to the panel height, while
    ''' the other controls are stacked in a column at the left edge. In Table mode, controls flow
    ''' left to right and wrap onto a new row. A control that reports Dragging keeps its position
    ''' but still uses up its space, so the controls after it do not slide into its slot.
    ''' AutoScrollPosition is added to every coordinate so that positions stay fixed relative to the
    ''' scrolled content.
    ''' </summary>
    Public Shared Sub SetLayoutMode(ByVal container As Panel, ByVal controls As ArrayList, ByVal height As Integer, ByVal layout As LayoutMode)

        Dim control, selectedControl As Control
        Dim y As Integer = 0
        Dim x As Integer = 0
        Dim topDistanceFirstChild As Integer
        Dim rowTop As Integer
        Dim leftDistanceFirstChild As Integer
        Dim itemTop As Integer
        Dim recalculateChildPositions As Boolean = False
        Dim verticalScrollbarVisible As Boolean = False

        Try

            ' Paired with ResumeLayout in the Finally block, so layout resumes even when a cast
            ' fails partway through the loop.
            container.SuspendLayout()

            ' keep current left and top value -> modes with maximized controls
            x = 2
            ' y is the running left edge for maximized controls in Row mode, and x is the running
            ' left edge in Table mode.
            y = 2

            topDistanceFirstChild = 2
            ' rowTop is the top of the current table row, and also the top margin for maximized
            ' controls in Row mode.
            rowTop = 2
            leftDistanceFirstChild = 2
            ' Running top of the next control in the stacked left column in Row mode.
            itemTop = 2

            ' The scan stops at the first visible control that is not maximized. A DirectCast to
            ' ILayoutControl throws if a control does not implement it, and the Catch block wraps
            ' that exception.
            If layout = LayoutMode.Row Then
                For Each control In controls
                    If control.Visible = True Then
                        If DirectCast(control, ILayoutControl).Maximized = False Then
                            verticalScrollbarVisible = True
                            Exit For
                        End If
                    End If
                Next
                ' When a stacked column exists, maximized controls start 198 pixels further to the
                ' right than they would otherwise, leaving room for that column.
                If verticalScrollbarVisible = True Then
                    y += 198
                End If
            End If


            ' GetFirstVisibleControl returns the last visible control in the list. Example: Left
            ' 500, AutoScrollPosition.X -100 and Width 300 give 700, which is more than a panel
            ' width of 650, so maximized controls lose 16 pixels of height.
            If controls.Count <> 0 Then
                selectedControl = GetFirstVisibleControl(controls)
                ' check if right bound of last child is outside the container width
                If selectedControl.Left + container.AutoScrollPosition.X + selectedControl.Width > container.Width Then
                    recalculateChildPositions = True
                End If
            End If


            ' Hidden controls are skipped and take no space, so the controls after them close up.
            For Each control In controls
                If control.Visible Then
                    If layout = LayoutMode.Row Then
                        ' Example: a panel height of 400 with rowTop 2 gives a height of 396, or
                        ' 380 when the overflow check is true.
                        If DirectCast(control, ILayoutControl).Maximized Then
                            If DirectCast(control, ILayoutControl).Dragging = False Then
                                control.Left = y + container.AutoScrollPosition.X
                                control.Top = rowTop + container.AutoScrollPosition.Y
                                ' heigh einstellen
                                control.Height = container.Height - rowTop * 2 - IIf(recalculateChildPositions, 16, 0)
                            End If
                            ' The position advances even for a control being dragged, so the next
                            ' maximized control keeps its own slot.
                            y += control.Width + COL_ITEMSPACE
                        Else
                            If DirectCast(control, ILayoutControl).Dragging = False Then
                                control.Left = 2 + container.AutoScrollPosition.X
                                control.Top = itemTop + container.AutoScrollPosition.Y
                            End If
                            ' Example: heights of 50 and 30 give tops of 2, 54 and 86 for the
                            ' first three stacked controls.
                            itemTop += control.Height + COL_ITEMSPACE
                        End If
                    ElseIf layout = LayoutMode.Table Then
                        ' A row break adds the height of the control that does not fit, so rows
                        ' assume equal heights. Example: with a panel width of 300, x at 202 and a
                        ' control width of 100, the sum 302 wraps the control to x 2. A control
                        ' wider than the panel also moves down even when it is first in the list.
                        If x + control.Width >= container.Width Then
                            ' zeilenumbruch
                            rowTop += control.Height + COL_ITEMSPACE
                            x = 2
                        End If
                        If DirectCast(control, ILayoutControl).Dragging = False Then
                            control.Left = x + container.AutoScrollPosition.X
                            control.Top = rowTop + container.AutoScrollPosition.Y
                        End If
                        ' A height of -1 leaves each control's own height unchanged.
                        If height <> -1 Then
                            control.Height = height
                        End If
                        x += control.Width + COL_ITEMSPACE
                    End If
                End If
            Next


        Catch ex As Exception
            ' The exception is rewrapped with the same message, and the original is kept as
            ' InnerException; every method here follows this pattern.
            Throw New Exception(ex.Message, ex)
        Finally
            ' Passing True makes any layout that was held back during the loop run now.
            container.ResumeLayout(True)
        End Try

    End Sub


    ''' <summary>
    ''' Passes the caller's margins and gap through to ArrangeItem.
    ''' </summary>
    Public Shared Sub ArrangeItems(ByVal Container As Object, ByVal type As Type, ByVal horizontal As Boolean, ByVal setWidth As Boolean, ByVal setHeight As Boolean, ByVal topDistance As Integer, ByVal leftDistance As Integer, ByVal itemDistance As Integer)

        Try

            ArrangeItem(Container, type, horizontal, setWidth, setHeight, topDistance, leftDistance, itemDistance)

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Uses a top margin, left margin and item gap of 2 pixels each.
    ''' </summary>
    Public Shared Sub ArrangeItems(ByVal Container As Object, ByVal type As Type, ByVal horizontal As Boolean, ByVal setWidth As Boolean, ByVal setHeight As Boolean)

        Try

            ArrangeItem(Container, type, horizontal, setWidth, setHeight, 2, 2, 2)

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Returns -1 when no child matches, so loops that count down from the result to zero do not
    ''' run at all.
    ''' </summary>
    Public Shared Function GetMaxIndex(ByVal Container As Object, ByVal type As Type) As Integer

        Dim maxIndex As Integer

        Try

            maxIndex = -1

            For Each c As Object In Container.controls
                If c.GetType Is type Then
                    If c.Index > maxIndex Then
                        maxIndex = c.Index
                    End If
                End If
            Next

            Return maxIndex

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Function


    ''' <summary>
    ''' Unique means no child of the type has Text equal to Name; the control's Name property is not
    ''' consulted.
    ''' </summary>
    Public Shared Function IsNameUnique(ByVal container As Object, ByVal type As Type, ByVal Name As String) As Boolean

        Dim retVal As Boolean
        Dim item As Object

        Try

            retVal = False

            item = GetItemByName(container, type, Name)

            If item Is Nothing Then
                retVal = True
            Else
                retVal = False
            End If

            Return retVal

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        Finally


        End Try


    End Function


    ''' <summary>
    ''' Counts only children whose runtime type is exactly type.
    ''' </summary>
    Public Shared Function GetCount(ByVal container As Object, ByVal type As Type) As Integer


        Dim nrOfItem As Integer

        Try

            nrOfItem = 0

            For Each control As Object In CType(container, Object).Controls
                If control.GetType Is type Then
                    nrOfItem += 1
                End If
            Next

            Return nrOfItem

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try


    End Function


#End Region

#Region "METHODS, PUBLIC, SHARED"

    ''' <summary>
    ''' isFound is needed because the loop variable still holds the last child when the loop ends
    ''' without a match; without the flag, that child would be returned instead of Nothing.
    ''' </summary>
    Public Shared Function GetItemByName(ByVal container As Object, ByVal type As Type, ByVal Text As String) As Object

        Dim isFound As Boolean
        Dim control As Object

        Try
            isFound = False


            For Each control In CType(container, Object).Controls


                If control.GetType Is type Then
                    If control.Text = Text Then
                        isFound = True
                        Exit For
                    End If
                End If
            Next

            If isFound = True Then
                Return control
            Else
                Return Nothing
            End If


        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try


    End Function


    ''' <summary>
    ''' If two matching children share an Index, the first one in Controls order is returned.
    ''' Nothing is returned when the index is absent.
    ''' </summary>
    Public Shared Function GetItemByIndex(ByVal Container As Object, ByVal Index As Integer, ByVal type As Type) As Object

        Dim isFound As Boolean
        Dim m As Object


        Try

            isFound = False

            For Each m In Container.Controls
                If m.GetType Is type Then
                    If m.Index = Index Then
                        isFound = True
                        Exit For
                    End If
                End If
            Next

            If isFound = True Then
                Return m
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Function

#End Region

#Region "SHARED, PRIVATE"

    ''' <summary>
    ''' recursive
    ''' </summary>
    ''' <param name="Container"></param>
    ''' <param name="type"></param>
    ''' <param name="horizontal"></param>
    ''' <param name="setWidth"></param>
    ''' <param name="setHeight"></param>
    ''' <param name="topDistance"></param>
    ''' <param name="leftDistance"></param>
    ''' <param name="itemDistance"></param>
    ''' <remarks></remarks>
    ''' <history>added itemDistance, 13.05.2005</history>
    Private Shared Sub ArrangeItem(ByVal Container As Object, ByVal type As Type, ByVal horizontal As Boolean, ByVal setWidth As Boolean, ByVal setHeight As Boolean, ByVal topDistance As Integer, ByVal leftDistance As Integer, ByVal itemDistance As Integer)


        ' Each item is placed at the sum of the sizes of its lower-indexed siblings. Example:
        ' widths of 100, 80 and 120 with distances of 2 give left edges of 2, 104 and 186. A gap
        ' in the indexes makes GetItemByIndex return Nothing, and the late-bound call on it
        ' throws.
        Dim index As Integer
        Dim maxIndex As Integer
        Dim item As Object
        Dim leftTemp As Integer
        Dim topTemp As Integer


        Try

            maxIndex = GetMaxIndex(Container, type)

            ' The highest index is handled first, so its new position has already been set when
            ' ScrollBarIsVisible later measures that same item.
            For index = maxIndex To 0 Step -1

                item = GetItemByIndex(Container, index, type)

                If item.GetType Is type Then

                    If horizontal Then
                        leftTemp = GetPosition(Container, item, type, horizontal, leftDistance, itemDistance)
                        item.left = leftTemp
                        item.top = topDistance

                        If setHeight = True Then
                            ' Height fills the container minus the top margin twice; 16 more is
                            ' subtracted when the highest-indexed item runs past the container's
                            ' right edge.
                            If ScrollBarIsVisible(Container, type, horizontal) = True Then
                                ' height of scrollbar = 16
                                item.height = Container.height - 16 - (topDistance * 2)
                            Else
                                item.height = Container.height - (topDistance * 2)
                            End If
                        End If

                        If setWidth = True Then
                            item.width = Container.height - (topDistance * 2)
                        End If

                    ElseIf Not horizontal Then
                        topTemp = GetPosition(Container, item, type, horizontal, topDistance, itemDistance)
                        item.left = leftDistance
                        item.top = topTemp

                        If setWidth Then
                            ' Width fills the container minus the left margin twice; 16 more is
                            ' subtracted when the highest-indexed item runs past the bottom.
                            If ScrollBarIsVisible(Container, type, horizontal) Then
                                ' set width without width of scrollbar = 16
                                item.width = Container.width - 16 - (leftDistance * 2)
                            Else
                                item.width = Container.width - (leftDistance * 2)
                            End If
                        End If

                        If setHeight Then
                            item.height = Container.width - (leftDistance * 2)
                        End If
                    End If

                End If

            Next

        Catch ex As Exception

            Throw New Exception(ex.Message, ex)

        Finally

        End Try


    End Sub


    ''' <summary>
    ''' Scans backwards and returns the last visible control in the list. If none is visible, it
    ''' returns the control at position zero. The caller only calls it for a non-empty list.
    ''' </summary>
    Private Shared Function GetFirstVisibleControl(ByVal controls As ArrayList) As Control

        Dim selectedControl As Control

        Try

            For i As Integer = controls.Count - 1 To 0 Step -1
                selectedControl = DirectCast(controls(i), Control)
                If selectedControl.Visible Then
                    Exit For
                End If
            Next

            Return selectedControl

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try


    End Function


    ''' <remarks>does not exist in .net control organisation (just in the old property schema)</remarks>
    ''' <param name="Container"></param>
    ''' <param name="type"></param>
    ''' <param name="item"></param>
    ''' <param name="horizontal"></param>
    ''' <param name="initDistance"></param>
    ''' <param name="itemDistance"></param>
    ''' <returns></returns>
    ''' <history>added itemDistance, 13.05.2005</history>
    Private Shared Function GetPosition(ByVal Container As Object, ByVal item As Object, ByVal type As Type, ByVal horizontal As Boolean, ByVal initDistance As Integer, ByVal itemDistance As Integer) As Integer

        ' Thin wrapper that forwards its distances to GetPositionForItem unchanged.
        Dim position As Integer


        Try

            position = GetPositionForItem(Container, item, type, horizontal, initDistance, itemDistance)

            Return position

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Function


    Private Shared Function GetPosition(ByVal Container As Object, ByVal item As Object, ByVal type As Type, ByVal horizontal As Boolean) As Integer

        ' Same as the other overload, with a start distance and gap of 2.
        Dim position As Integer

        Try

            position = GetPositionForItem(Container, item, type, horizontal, 2, 2)

            Return position

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Function

#End Region

#Region "METHODS, PUBLIC, SHARED"

    ''' <remarks>
    ''' if any item is resizeable and dragndrop able, the index of a parent depends on the index of the child
    ''' once move event (of leftright, top, left) just check if any controls is overlapp 
    ''' container.childcontrols & compare control.index to parentcontrol.index (defined with c# child must be alway first)
    ''' Ersatzweise Bestimmung der Position per Property "Index" und "Name"</remarks>
    ''' <param name="Container"></param>
    ''' <param name="item"></param>
    ''' <param name="type"></param>
    ''' <param name="horizontal"></param>
    ''' <returns></returns>
    ''' <history>added params initDistance and itemDistance</history>
    Public Shared Function GetPositionForItem(ByVal Container As Object, ByVal item As Object, ByVal type As Type, ByVal horizontal As Boolean, ByVal initDistance As Integer, ByVal itemDistance As Integer) As Integer

        ' The offset accumulates from the start distance through every item with a lower Index;
        ' widths are used when horizontal and heights otherwise. Example: a vertical item at Index
        ' 2 above items of heights 40 and 60, with distances of 2, gets 2 + 42 + 62 = 106. Any
        ' missing lower index makes dw Nothing, and the call throws.
        Dim index As Integer
        Dim NewLeft As Integer
        Dim dw As Object

        Try

            NewLeft = initDistance

            ' For Index 0 no sibling is consulted; a negative Index also yields initDistance,
            ' because the countdown loop never runs.
            If Not item.index = 0 Then
                For index = item.Index - 1 To 0 Step -1
                    dw = GetItemByIndex(Container, index, type)

                    If horizontal Then
                        NewLeft = NewLeft + (dw.width + itemDistance)
                    ElseIf Not horizontal Then
                        NewLeft = NewLeft + (dw.height + itemDistance)
                    End If
                Next
            Else
                NewLeft = initDistance
            End If

            Return NewLeft

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        Finally

        End Try


    End Function


    ''' <summary>
    ''' Both controls are found by Text. If either name matches nothing, Nothing reaches MoveItems,
    ''' and its late-bound access throws.
    ''' </summary>
    Public Shared Sub MoveItem(ByVal container As Object, ByVal itemBase As String, ByVal itemMove As String, ByVal before As Boolean, ByVal type As Type)

        Dim itm_BaseControl As Object
        Dim itm_MoveControl As Object

        Try

            itm_BaseControl = GetItemByName(container, type, itemBase)
            itm_MoveControl = GetItemByName(container, type, itemMove)

            MoveItems(container, itm_BaseControl, itm_MoveControl, before, type)

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' The control is looked up before any renumbering, because afterwards the next control would
    ''' carry the same Index. Controls above it move down by one, so indexes 0 to 4 with index 2
    ''' removed leave indexes 0 to 3.
    ''' </summary>
    Public Shared Sub RemoveItem(ByVal container As Object, ByVal type As Type, ByVal index As Integer)

        Dim mcControl As Object
        Dim ctrl As Object

        Try

            mcControl = GetItemByIndex(container, index, type)

            ' eine stelle nach vorne
            For Each c As Object In CType(container, Object).controls
                If c.GetType Is type Then
                    If c.index > index Then
                        ctrl = c
                        ctrl.index = ctrl.index - 1
                    End If
                End If
            Next

            ' Disposing a Windows Forms control also removes it from its parent's Controls
            ' collection.
            mcControl.dispose()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Sub

#End Region

#Region "METHODS, PUBLIC, SHARED"

    ''' <summary>
    ''' The control to move is whatever GetCtrlFromProperty, called late-bound on the container with
    ''' "Selected" and True, returns; the named control serves as the base.
    ''' </summary>
    Public Shared Sub MoveItem(ByVal container As Object, ByVal itemMove As String, ByVal Before As Boolean, ByVal type As Type)

        Dim itm_BaseControl As Object
        Dim selectedControl As Object

        Try

            itm_BaseControl = GetItemByName(container, type, itemMove)

            selectedControl = container.GetCtrlFromProperty(container, type, "Selected", True)

            MoveItems(container, itm_BaseControl, selectedControl, Before, type)

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Text is the key that GetItemByName and IsNameUnique compare against, and the new text is not
    ''' checked for uniqueness here.
    ''' </summary>
    Public Shared Sub RenameItem(ByVal container As Object, ByVal type As Type, ByVal index As Integer, ByVal text As String)

        Dim selectedControl As Object

        Try

            selectedControl = GetItemByIndex(container, index, type)
            ' rename teile.
            selectedControl.text = text

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' The control at indexTo acts as the base, and the control at indexFrom is the one that moves.
    ''' </summary>
    Public Shared Sub MoveItem(ByVal container As Object, ByVal type As Type, ByVal indexFrom As Integer, ByVal indexTo As Integer, ByVal before As Boolean)

        Dim itm_BaseControl As Object
        Dim selectedControl As Object

        Try

            If indexFrom = indexTo Then Exit Sub

            itm_BaseControl = GetItemByIndex(container, indexFrom, type)

            selectedControl = GetItemByIndex(container, indexTo, type)

            MoveItems(container, selectedControl, itm_BaseControl, before, type)

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Items between the two positions shift by one toward the vacated slot, then the moved item is
    ''' placed next to the base. Example: with indexes 0 to 5, moving 1 after 4 turns 2, 3 and 4
    ''' into 1, 2 and 3, and the moved item becomes 4. The moved item is skipped in the loop, so its
    ''' old Index stays fixed as the comparison point.
    ''' </summary>
    Private Shared Sub MoveItems(ByVal container As Object, ByVal itemBase As Object, ByVal itemToMove As Object, ByVal Before As Boolean, ByVal type As Type)

        Dim controlLoop As Object

        Try

            For Each controlLoop In CType(container, Object).controls

                If controlLoop.GetType Is type Then
                    If controlLoop IsNot itemToMove Then

                        If itemToMove.Index < itemBase.Index Then
                            '  1  2  3  4  5  6  7  8  9 10 11 12
                            ' 12  1  2  3  4  6  7 11  9 10  5  8 
                            ' 12     1    3  4  6  7 11  9     2     10 > < 5     8  
                            If Before Then
                                '   12  1  3  4  6  7  9  2 11 10  5  8
                                If controlLoop.index < itemBase.index And controlLoop.index > itemToMove.index Then
                                    controlLoop.index = controlLoop.index - 1
                                End If
                            ElseIf Not Before Then
                                If controlLoop.index <= itemBase.index And controlLoop.index > itemToMove.index Then
                                    controlLoop.index = controlLoop.index - 1
                                End If
                            End If

                        ElseIf itemToMove.index > itemBase.index Then
                            '  1  2  3  4  5  6  7  8  9 10 11 12
                            '  1 10  2  3  4  6  7 11  9  5  8 12
                            '  <     1    3  4  6  7 11  9     2     10 > < 5     8   12 
                            If Before Then
                                'check index from = index to
                                '  1  2  3  4  5  6  7  8  9 10 11 12
                                '  1 10  3  4  6  7 11  9  2  5  8 12
                                ' < 10   3  4  6  7 11  9  2    5  8 > 12
                                If controlLoop.index >= itemBase.index And controlLoop.index < itemToMove.index Then
                                    controlLoop.index = controlLoop.index + 1
                                End If
                            ElseIf Not Before Then
                                '  1  2  3  4  5  6  7  8  9 10 11 12
                                '  1  2  3 10  4  6  7 11  9  5  8 12
                                '  1  2  3 < 10  4  6  7 11  9 >  5  8 12
                                If controlLoop.index > itemBase.index And controlLoop.index < itemToMove.index Then
                                    controlLoop.index = controlLoop.index + 1
                                End If
                            End If
                        End If

                    End If
                End If

            Next

            ' This runs after the loop, because the base's own Index may just have been shifted,
            ' and the moved item must sit next to the base's final position.
            If Before Then
                itemToMove.index = itemBase.index - 1
            ElseIf Not Before Then
                itemToMove.index = itemBase.index + 1
            End If


        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        Finally


        End Try

    End Sub

#End Region


#Region "METHODS, PUBLIC, SHARED"

    ''' <summary>
    ''' Returns the matching control objects themselves, in Controls order, so changes made through
    ''' the list affect the live controls.
    ''' </summary>
    Public Shared Function GetItemsByRef(ByVal container As Object, ByVal type As Type) As ArrayList

        Dim item As Object
        Dim itemList As ArrayList

        Try

            itemList = New ArrayList

            For Each item In container.controls
                If item.GetType Is type Then
                    itemList.Add(item)
                End If
            Next

            Return itemList


        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        Finally

        End Try

    End Function


    ''' <summary>
    ''' Returns only the Text of each matching control, in Controls order.
    ''' </summary>
    Public Shared Function GetItems(ByVal container As Object, ByVal type As Type) As ArrayList

        Dim item As Object
        Dim itemList As ArrayList

        Try

            itemList = New ArrayList

            For Each item In CType(container, Object).controls
                If item.GetType Is type Then
                    itemList.Add(item.Text)
                End If
            Next

            Return itemList


        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Function

#End Region

#Region "SHARED, PRIVATE"

    ''' <summary>
    ''' created: 13.05.2005
    ''' </summary>
    ''' <param name="container"></param>
    ''' <param name="type"></param>
    ''' <param name="horizontal"></param>
    ''' <returns>true, if a vertical / horizontal scrollbar is visible</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function ScrollBarIsVisible(ByVal container As Object, ByVal type As Type, ByVal horizontal As Boolean) As Boolean

        ' Only the item with the highest Index is measured, using its right edge when horizontal
        ' and its bottom edge otherwise. Example: left 600 plus width 100 exceeds a container
        ' width of 650, so the result is True. The result is False when no item of the type
        ' exists.
        Dim visible As Boolean
        Dim index As Integer
        Dim lastitem As Object

        Try

            visible = False

            ' get index of leftmost / highest item
            index = GetMaxIndex(container, type)
            ' get left item
            lastitem = GetItemByIndex(container, index, type)
            'In beiden Fällen wird geprüft, ob die Summe aus linkem bzw. oberem Rand und der Höhe/Breite größer ist als die Höhe/Breite der Maske.

            If Not lastitem Is Nothing Then
                If horizontal Then
                    If lastitem.left + lastitem.width > container.width Then
                        visible = True
                    Else
                        visible = False
                    End If
                Else
                    If lastitem.top + lastitem.height > container.height Then
                        visible = True
                    Else
                        visible = False
                    End If
                End If
            End If

            Return visible

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        Finally

        End Try


    End Function


#End Region

End Class
