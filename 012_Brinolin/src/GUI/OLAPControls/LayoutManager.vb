' Keeps the OLAP layout as two side-by-side panels, a column axis and a row axis, each holding an
' ordered list of Dimension controls that mirrors the order of its child controls. Add, remove,
' move and switch operations change that list and the panel's controls together, then call
' ArrangeDimensions to restack the controls and raise the matching event. SuppressEvents silences
' the after-the-fact events, but MoveDimension clears it when it finishes, so a suppression lasts
' only until the next move. Resizing the panel recomputes both axis bounds, which in turn restacks
' the dimensions.
Imports Brinolin.OLAP.Constants
Imports Brinolin.General.Attributes

Namespace GUI.OLAPControls
Public Class LayoutManager
    Inherits Panel
    Implements GUI.OLAPControls.ILayoutManager
    ''' <summary>
    ''' Consumers hear about layout changes through these events; the Before events carry a Cancel
    ''' flag that stops the operation before anything changes.
    ''' </summary>
    Public Event DimensionMouseDown(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DimensionAdded(ByVal sender As Object, ByVal e As LayoutManagerEventArgs)
    Public Event DimensionBeforeAdded(ByVal sender As Object, ByVal e As LayoutManagerEventArgs)
    Public Event DimensionMoved(ByVal sender As Object, ByVal e As LayoutManagerEventArgs)
    Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As GUI.Controls.CustomMenuItemEventArgs)
    Public Event DimensionRemoved(ByVal sender As Object, ByVal e As LayoutManagerEventArgs)
    Public Event BeforeSwitchDimensions(ByVal sender As Object, ByVal e As GUI.OLAPControls.SwitchDimensionsEventArgs)
    Public Event DimensionMoving(ByVal sender As Object, ByVal e As LayoutManagerEventArgs)

    ''' <summary>
    ''' Declared WithEvents so that assigning DimensionActive moves the DimensionMoving handler
    ''' below to the newly assigned dimension.
    ''' </summary>
    Friend WithEvents _dimensionActive As GUI.OLAPControls.Dimension
    Friend WithEvents _pnlRows As Brinolin.GUI.OLAPControls.Axes.Rows
    Friend WithEvents _pnlCols As Brinolin.GUI.OLAPControls.Axes.Cols
    Friend WithEvents _splitter As System.Windows.Forms.Splitter

    'private members
    Private _sServer As String
    Private _sDatabase As String
    Private _sCube As String
    ''' <summary>
    ''' Checked before raising DimensionAdded, DimensionRemoved and DimensionMoved; the Before
    ''' events ignore it.
    ''' </summary>
    Private _bSuppressEvents As Boolean
    Private _bDimensionsCanBeMoved As Boolean

    Public Sub New()
        Try
            Initialize()
        Catch e As Exception
            ' Unlike the other wrappers in this class, the parameterless constructor rethrows
            ' initialization failures as ApplicationException.
            Throw New ApplicationException(e.Message, e)
        End Try
    End Sub

    Public Sub New(ByVal olapBrowser As OLAPBrowser, _
                   ByVal server As String, _
                   ByVal database As String, _
                   ByVal cube As String)
        Try
            ' Server, database and cube are stored before Initialize runs, so they are already
            ' readable while the panels are built.
            _sServer = server
            _sDatabase = database
            _sCube = cube
            Initialize()
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Sub

    Public Sub Reset()
        Try
            RemoveDimensions()
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Sub

    ''' <summary>
    ''' The axis panels are created with this manager as their argument before they are added to
    ''' Controls. The splitter is added last and docked left, and SetAxesLocation then sizes both
    ''' panels from the current Width and Height.
    ''' </summary>
    Private Sub Initialize()
        Try
            _pnlRows = New GUI.OLAPControls.Axes.Rows(Me)
            _pnlCols = New GUI.OLAPControls.Axes.Cols(Me)
            _splitter = New Splitter()
            _splitter.ForeColor = Color.Blue
            _bMouseDown = False
            _bSuppressEvents = False
            _bDimensionsCanBeMoved = True
            Me.Controls.Add(_pnlRows)
            Me.Controls.Add(_pnlCols)
            Me.Controls.Add(_splitter)
            _splitter.Dock = DockStyle.Left
            SetAxesLocation()
            Me.AllowDrop = True
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Sub

    ''' <summary>
    ''' Empties both axes without raising DimensionRemoved, whatever SuppressEvents holds. Each list
    ''' and its panel's controls are cleared together so that they stay in step.
    ''' </summary>
    Public Sub RemoveDimensions()
        Try
            Rows.DimensionList.Clear()
            Cols.DimensionList.Clear()
            Rows.Controls.Clear()
            Cols.Controls.Clear()
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the width in half with a 2-pixel gap on each side of the middle. For Width 400, Cols
    ''' spans left 1 and width 198, and Rows starts at 202 with width 198. Both panels take the full
    ''' Height, and the dimensions are then restacked to the new widths.
    ''' </summary>
    Private Sub SetAxesLocation()

        Try
            Cols.Top = 1
            Cols.Left = 1
            Cols.Width = Width / 2 - 2
            Cols.Height = Height
            Rows.Top = 1
            Rows.Left = Width / 2 + 2
            Rows.Width = Width / 2 - 2
            Rows.Height = Height
            ArrangeDimensions()

        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Sub

#Region "Properties"
    Public Property DimensionsCanBeMoved() As Boolean
        Get
            Return _bDimensionsCanBeMoved
        End Get
        Set(ByVal val As Boolean)
            _bDimensionsCanBeMoved = val
        End Set
    End Property

    Public ReadOnly Property Rows() As Axes.Rows
        Get
            Return _pnlRows
        End Get
    End Property

    Public ReadOnly Property Cols() As Axes.Cols
        Get
            Return _pnlCols
        End Get
    End Property

    Public Property DimensionActive() As Dimension
        Get
            Return _dimensionActive
        End Get
        Set(ByVal val As Dimension)
            _dimensionActive = val
        End Set
    End Property
#End Region

#Region "Dimension handling"
    ''' <summary>
    ''' Raises DimensionBeforeAdded first, even when the dimension turns out to exist already. A
    ''' dimension and hierarchy pair already present on either axis is left where it is, and no
    ''' DimensionAdded is raised, so each pair appears at most once in the layout. New dimensions
    ''' are appended, so the reported index is the last position on their axis.
    ''' </summary>
    Public Sub AddDimension(ByVal axis As OLAPConstants.Axis, _
                            ByVal dimension As String, _
                            ByVal hierarchy As String)
        Dim e As LayoutManagerEventArgs
        Dim index As Integer

        Try
            e = New LayoutManagerEventArgs(axis, dimension, MouseButtons.None)
            RaiseEvent DimensionBeforeAdded(Me, e)
            If e.Cancel Then Exit Sub

            Dim dim_ As GUI.OLAPControls.Dimension = FindDimension(dimension, hierarchy)
            If dim_ Is Nothing Then
                If axis = OLAPConstants.Axis.Column Then 'Create dimension in columns
                    dim_ = New GUI.OLAPControls.Dimension(Cols, dimension, hierarchy)
                    Cols.Controls.Add(dim_)
                    Cols.DimensionList.Add(dim_)
                    index = Cols.DimensionList.IndexOf(dim_)
                ElseIf axis = OLAPConstants.Axis.Row Then
                    dim_ = New GUI.OLAPControls.Dimension(Rows, dimension, hierarchy)
                    Rows.Controls.Add(dim_)
                    Rows.DimensionList.Add(dim_)
                    index = Rows.DimensionList.IndexOf(dim_)
                End If
                ArrangeDimensions()
                If Not _bSuppressEvents Then RaiseEvent DimensionAdded(Me, New LayoutManagerEventArgs(axis, dim_.d, dim_.Hierarchy, index, MouseButtons.None))
            End If 'If dimension was null
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Set it to true just before a MoveDimension call to skip that call's DimensionMoved event.
    ''' MoveDimension resets it in its Finally block, but Add and Remove do not.
    ''' </summary>
    Public Property SuppressEvents() As Boolean
        Get
            Return _bSuppressEvents
        End Get
        Set(ByVal val As Boolean)
            _bSuppressEvents = val
        End Set
    End Property

    ''' <summary>
    ''' Searches the column list first and then the row list. Only entries whose runtime type is
    ''' exactly Dimension are compared, so subclasses never match.
    ''' </summary>
    Public Function IsInLayoutManager(ByVal dimension As String, ByVal hierarchy As String) As Boolean
        Dim isFound As Boolean
        Dim ctl As Control

        Try
            isFound = False
            For Each ctl In Cols.DimensionList
                If ctl.GetType() Is GetType(Dimension) Then
                    If CType(ctl, Dimension).d = dimension And CType(ctl, Dimension).Hierarchy = hierarchy Then
                        isFound = True : Exit For
                    End If
                End If
            Next

            If Not isFound Then
                For Each ctl In Rows.DimensionList
                    If ctl.GetType() Is GetType(Dimension) Then
                        If CType(ctl, Dimension).d = dimension And CType(ctl, Dimension).Hierarchy = hierarchy Then
                            isFound = True : Exit For
                        End If
                    End If
                Next
            End If
            Return isFound
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Function

    ''' <summary>
    ''' Any axis value other than Column is counted as the row axis.
    ''' </summary>
    Public Function GetDimensionCount(ByVal axis As OLAPConstants.Axis) As Integer
        Dim count As Integer

        Try
            If axis = OLAPConstants.Axis.Column Then
                count = Cols.DimensionList.Count
            Else
                count = Rows.DimensionList.Count
            End If
            Return count
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Function

    ''' <summary>
    ''' The dimensions are hidden while the lists are rebuilt, so the intermediate layouts are not
    ''' seen.
    ''' </summary>
    <ObjectiveAttribute("To switch dimensions in layout manager"), _
    GUI.Controls.CustomMenuItemAttribute("Switch Dimensions", 0), _
    HistoryAttribute("Alex Berg", "2003-11-17", "First version")> _
    Public Sub SwitchDimensions()
        Dim d_ As GUI.OLAPControls.Dimension
        Dim j As Integer
        Dim nRows As Integer
        Dim nCols As Integer
        Dim k As Integer
        Dim e As SwitchDimensionsEventArgs

        Try
            Try
                e = New SwitchDimensionsEventArgs(False)
                RaiseEvent BeforeSwitchDimensions(Me, e)
                If e.Cancel Then Exit Sub

                For Each d_ In Cols.DimensionList 'Hide cols
                    d_.Visible = False
                Next
                For Each d_ In Rows.DimensionList 'Hide rows
                    d_.Visible = False
                Next
                nCols = GetDimensionCount(OLAPConstants.Axis.Column)
                nRows = GetDimensionCount(OLAPConstants.Axis.Row)
                ' Each column is taken from index 0 and appended after the existing rows. The
                ' original rows stay at the front of the row list, so the second loop can take
                ' them from index 0 as well. For example, cols [A,B] and rows [X] become rows
                ' [X,A,B] and then cols [X] and rows [A,B].
                k = nRows
                For j = 0 To nCols - 1 'Move cols to rows
                    ' Every MoveDimension call raises DimensionMoved unless SuppressEvents is set.
                    ' Because each call resets SuppressEvents, setting it beforehand silences only
                    ' the first of these moves.
                    MoveDimension(OLAPConstants.Axis.Column, OLAPConstants.Axis.Row, 0, k, True)
                    k += 1
                Next
                k = 0
                For j = 0 To nRows - 1 'Move rows to cols
                    MoveDimension(OLAPConstants.Axis.Row, OLAPConstants.Axis.Column, 0, k, True)
                    k += 1
                Next
                For Each d_ In Cols.DimensionList 'Show cols
                    d_.Visible = True
                Next
                For Each d_ In Rows.DimensionList 'Show rows
                    d_.Visible = True
                Next
                ArrangeDimensions()
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        Catch ex As Exception
            For Each d_ In Cols.DimensionList 'Show cols
                d_.Visible = True
            Next
            For Each d_ In Rows.DimensionList 'Show rows
                d_.Visible = True
            Next
            Throw New Exception(ex.Message, ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Stacks each axis's dimensions from top 8 in list order, each 25 pixels high with a 2-pixel
    ''' gap, giving tops 8, 35, 62 and so on. A dimension that is being dragged keeps its position
    ''' and size but still takes up a slot of its current height, so the ones below it leave room
    ''' for it. Layout is suspended throughout and resumed in Finally, even when an error occurs.
    ''' </summary>
    Public Sub ArrangeDimensions()
        Dim nextTop As Integer = 8
        Dim space As Integer = 0
        Dim d_ As GUI.OLAPControls.Dimension

        Try
            SuspendLayout()
            If Cols.DimensionList.Count <> 0 Then
                d_ = CType(Cols.DimensionList(Cols.DimensionList.Count - 1), GUI.OLAPControls.Dimension)
                If d_.Top + d_.Height + Cols.AutoScrollPosition.Y >= Cols.Height Then space = 4
            End If
            For Each d_ In Cols.DimensionList
                If Not d_.Dragging Then
                    d_.Left = 20
                    d_.Top = nextTop
                    d_.Width = Cols.Width - 40
                    d_.Height = 25
                End If
                nextTop += d_.Height + 2
            Next

            'Rows
            nextTop = 8
            space = 0
            If Cols.DimensionList.Count <> 0 Then
                If d_.Top + d_.Height + Cols.AutoScrollPosition.Y >= Cols.Height Then space = 4
            End If
            ' Row dimensions get the same left offset and a width derived from the Cols panel;
            ' while SetAxesLocation keeps the two panels the same width, this matches the row
            ' panel.
            For Each d_ In Rows.DimensionList
                If Not d_.Dragging Then
                    d_.Left = 20
                    d_.Top = nextTop
                    d_.Width = Cols.Width - 40
                    d_.Height = 25
                End If
                nextTop += d_.Height + 2
            Next
        Catch e As Exception
            Throw New Exception(e.Message, e)
        Finally
            ResumeLayout(True)
        End Try
    End Sub

    ''' <summary>
    ''' Looks only on the given axis, and a missing dimension is a silent no-op. The event reports
    ''' the index the dimension held before it was removed, together with the mouse buttons passed
    ''' in.
    ''' </summary>
    Public Sub RemoveDimension(ByVal axis As OLAPConstants.Axis, _
                               ByVal dimension As String, _
                               ByVal hierarchy As String, _
                               ByVal mouseBtns As System.Windows.Forms.MouseButtons)
        Dim dimension_ As GUI.OLAPControls.Dimension
        Dim index As Integer

        Try
            dimension_ = FindDimension(axis, dimension, hierarchy)
            If dimension_ Is Nothing Then Exit Sub
            If axis = OLAPConstants.Axis.Column Then
                index = Cols.DimensionList.IndexOf(dimension_)
                Cols.DimensionList.Remove(dimension_)
                Cols.Controls.Remove(dimension_)
            ElseIf axis = OLAPConstants.Axis.Row Then
                index = Rows.DimensionList.IndexOf(dimension_)
                Rows.DimensionList.Remove(dimension_)
                Rows.Controls.Remove(dimension_)
            End If
            ' The control is disposed after it leaves both the list and the panel, and the event
            ' afterwards reads its name and hierarchy from the disposed instance.
            dimension_.Dispose()
            ArrangeDimensions()
            If Not _bSuppressEvents Then RaiseEvent DimensionRemoved(Me, New LayoutManagerEventArgs(axis, dimension_.d, dimension_.Hierarchy, index, mouseBtns))
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the dimension at indexFrom to position indexTo on the target axis; indexTo counts
    ''' positions after the removal. When add is False, only the list changes and the control stays
    ''' in its original panel's Controls. An out-of-range index surfaces as the wrapped exception
    ''' thrown by FindDimension or by the Insert call.
    ''' </summary>
    Public Sub MoveDimension(ByVal axisFrom As OLAPConstants.Axis, _
                             ByVal axisTo As OLAPConstants.Axis, _
                             ByVal indexFrom As Integer, _
                             ByVal indexTo As Integer, _
                             Optional ByVal add As Boolean = True)
        Dim index As Integer
        Dim d_ As Dimension
        Try
            index = indexTo
            d_ = FindDimension(axisFrom, indexFrom)
            If axisFrom = OLAPConstants.Axis.Column Then
                Cols.DimensionList.Remove(d_)
                If add Then Cols.Controls.Remove(d_)
            ElseIf axisFrom = OLAPConstants.Axis.Row Then
                Rows.DimensionList.Remove(d_)
                If add Then Rows.Controls.Remove(d_)
            End If
            If axisTo = OLAPConstants.Axis.Column Then
                Cols.DimensionList.Insert(indexTo, d_)
                If add Then Cols.Controls.Add(d_)
            ElseIf axisTo = OLAPConstants.Axis.Row Then
                Rows.DimensionList.Insert(indexTo, d_)
                If add Then Rows.Controls.Add(d_)
            End If
            ArrangeDimensions()
            If Not _bSuppressEvents Then RaiseEvent DimensionMoved(Me, New LayoutManagerEventArgs(axisFrom, axisTo, indexFrom, index, MouseButtons.None))
        Catch e As Exception
            Throw New Exception(e.Message, e)
        Finally
            ' Runs on success and on failure, so any suppression applies to this single move only.
            _bSuppressEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Uses a late-bound Object so that one loop serves both panel types through their
    ''' DimensionList. Returns a new list that holds only the entries whose type is exactly
    ''' Dimension.
    ''' </summary>
    Public Function FindDimensions(ByVal axis As OLAPConstants.Axis) As ArrayList Implements GUI.OLAPControls.ILayoutManager.FindDimensions
        Dim al As ArrayList
        Dim ctl As Control
        Dim o_ As Object
        Try
            al = New ArrayList()
            If axis = OLAPConstants.Axis.Column Then
                o_ = Cols
            ElseIf axis = OLAPConstants.Axis.Row Then
                o_ = Rows
            End If
            For Each ctl In o_.DimensionList
                If ctl.GetType Is GetType(Dimension) Then
                    al.Add(ctl)
                End If
            Next
            Return al

        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Function

    ''' <summary>
    ''' Looks up by position, with no name matching.
    ''' </summary>
    Public Function FindDimension(ByVal axis As OLAPConstants.Axis, ByVal index As Integer) As GUI.OLAPControls.Dimension
        Dim d_ As Dimension
        Try
            If axis = OLAPConstants.Axis.Column Then
                d_ = Cols.DimensionList.Item(index)
            ElseIf axis = OLAPConstants.Axis.Row Then
                d_ = Rows.DimensionList.Item(index)
            End If
            Return d_

        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Function

    ''' <summary>
    ''' A layout is valid only when both axes hold at least one dimension. Either count being zero
    ''' makes it False.
    ''' </summary>
    Public Function IsValid() As Boolean
        Try
            IsValid = True
            If GetDimensionCount(OLAPConstants.Axis.Column) = 0 Then IsValid = False
            If GetDimensionCount(OLAPConstants.Axis.Row) = 0 Then IsValid = False
        Catch e As Exception
            Throw New Exception(e.Message, e)
        End Try
    End Function

    ''' <summary>
    ''' Searches columns and then rows and returns the first match. When nothing matches, the
    ''' function ends without Return and yields Nothing, which AddDimension relies on to decide
    ''' whether to create a new dimension.
    ''' </summary>
    Public Function FindDimension(ByVal dimension As String, ByVal hierarchy As String) As GUI.OLAPControls.Dimension
        Dim IsFound As Boolean
        Dim d_ As Dimension

        Try
            IsFound = False
            For Each ctl As Control In Cols.DimensionList
                If ctl.GetType Is GetType(Dimension) Then
                    d_ = CType(ctl, Dimension)
                    If (d_.d = dimension And d_.Hierarchy = hierarchy) Then
                        IsFound = True : Exit For
                    End If
                End If
            Next
            If Not IsFound Then
                For Each ctl As Control In Rows.DimensionList
                    If ctl.GetType Is GetType(Dimension) Then
                        d_ = CType(ctl, Dimension)
                        If d_.d = dimension And d_.Hierarchy = hierarchy Then
                            IsFound = True : Exit For
                        End If
                    End If
                Next
            End If
            If (IsFound) Then Return d_

        Catch e As Exception
            Throw New Exception(e.Message, e)

        End Try
    End Function

    ''' <summary>
    ''' The same match rule as above, restricted to one axis and reached through a late-bound panel
    ''' reference. It yields Nothing when there is no match.
    ''' </summary>
    Public Function FindDimension(ByVal axis As OLAPConstants.Axis, _
                                  ByVal dimension As String, _
                                  ByVal hierarchy As String) As GUI.OLAPControls.Dimension
        Dim IsFound As Boolean
        Dim d_ As Dimension
        Dim o_ As Object

        Try
            IsFound = False
            If axis = OLAPConstants.Axis.Column Then
                o_ = Cols
            ElseIf axis = OLAPConstants.Axis.Row Then
                o_ = Rows
            End If
            For Each ctl As Control In o_.dimensionList
                If ctl.GetType Is GetType(Dimension) Then
                    d_ = CType(ctl, Dimension)
                    If d_.d = dimension And d_.Hierarchy = hierarchy Then
                        IsFound = True : Exit For
                    End If
                End If
            Next
            If IsFound Then Return d_

        Catch e As Exception
            Throw New Exception(e.Message, e)

        End Try
    End Function
#End Region


#Region "Event procedures"
    ''' <summary>
    ''' Errors during resize are swallowed, so a failed relayout leaves the previous bounds in place
    ''' and does not raise an exception from the Resize event.
    ''' </summary>
    Private Sub LayoutManager_Resize(ByVal sender As Object, _
                                     ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            SetAxesLocation()
        Catch
        End Try
    End Sub

#End Region 'Event procedures

#Region "Properties read only"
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
#End Region

    Friend _bMouseDown As Boolean

    ''' <summary>
    ''' Forwards the active dimension's move notification with the original sender and with Nothing
    ''' in place of event arguments.
    ''' </summary>
    Private Sub _dimensionActive_DimensionMoving(ByVal sender As Object, ByVal e As EventArgs) Handles _dimensionActive.DimensionMoving
        RaiseEvent DimensionMoving(sender, Nothing)
    End Sub

    ''' <summary>
    ''' One handler serves both axis panels, and the original sender tells listeners which axis the
    ''' menu belongs to.
    ''' </summary>
    Private Sub _pnlCols_BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As GUI.Controls.CustomMenuItemEventArgs) Handles _pnlCols.BeforeContextMenuIsShown, _pnlRows.BeforeContextMenuIsShown
        RaiseEvent BeforeContextMenuIsShown(sender, e)
    End Sub


End Class
End Namespace
