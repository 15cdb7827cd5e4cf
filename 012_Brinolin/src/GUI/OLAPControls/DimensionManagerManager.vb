' Defines the event data for dimension changes and moves, and a grid that lists dimensions so the
' user can toggle their visibility. DimensionChangedEventArgs has two constructors: one describes
' a single member (unique name, MDX, level depth), the other describes a whole set through an
' ArrayList. Whichever constructor is used, the fields of the other form keep their defaults.
' DimensionManagerManager lays out its columns once in Init, appends one row per AddDimension
' call, and allows edits only in the Visible checkbox column.
Imports C1.Win
Imports Brinolin.GUI.Controls
Namespace GUI.OLAPControls
    Public Class DimensionChangedEventArgs
        Inherits EventArgs
        Private _sDimension As String
        Private _sHierarchy As String
        Private _sUniqueName As String
        Private _enmAction As DimensionChangedAction
        Private _sMDX As String
        Private _iLevelDepth As Integer
        Private _list As ArrayList
        ''' <summary>
        ''' The values are numbered explicitly, so each action keeps a fixed integer value when it
        ''' is converted to or from Integer.
        ''' </summary>
        Public Enum DimensionChangedAction
            AllMembersRemoved = 0
            MemberAdded = 1
            MemberRemoved = 2
            MembersAdded = 3
        End Enum
        ''' <summary>
        ''' Builds the single-member form. SetList stays Nothing.
        ''' </summary>
        Public Sub New(ByVal dimension As String, _
                       ByVal hierarchy As String, _
                       ByVal action As DimensionChangedAction, _
                       ByVal uniqueName As String, _
                       ByVal mdx As String, _
                       ByVal levelDepth As Integer)
            Try
                _sDimension = dimension
                _sHierarchy = hierarchy
                _enmAction = action
                _sUniqueName = uniqueName
                _sMDX = mdx
                _iLevelDepth = levelDepth
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub
        ''' <summary>
        ''' Builds the set form. UniqueName and MDX stay Nothing, and LevelDepth stays 0.
        ''' </summary>
        Public Sub New(ByVal dimension As String, _
             ByVal hierarchy As String, _
             ByVal action As DimensionChangedAction, _
             ByVal setList As ArrayList)
            _sDimension = dimension
            _sHierarchy = hierarchy
            _list = setList
            _enmAction = action
        End Sub
        Public ReadOnly Property Dimension() As String
            Get
                Return _sDimension
            End Get
        End Property
        Public ReadOnly Property Hierarchy() As String
            Get
                Return _sHierarchy
            End Get
        End Property
        Public ReadOnly Property UniqueName() As String
            Get
                Return _sUniqueName
            End Get
        End Property
        Public ReadOnly Property Action() As DimensionChangedAction
            Get
                Return _enmAction
            End Get
        End Property
        Public ReadOnly Property SetList() As ArrayList
            Get
                Return _list
            End Get
        End Property
        Public ReadOnly Property MDX() As String
            Get
                Return _sMDX
            End Get
        End Property
        Public ReadOnly Property LevelDepth() As Integer
            Get
                Return _iLevelDepth
            End Get
        End Property
    End Class
    Public Class DimensionMovingEventArgs
        Inherits EventArgs

        Private _explorer As DimensionMemberContainer
        Public Sub New(ByVal DimensionMemberContainer As DimensionMemberContainer)
            _explorer = DimensionMemberContainer
        End Sub
        Public ReadOnly Property DimensionMemberContainer() As DimensionMemberContainer
            Get
                Return _explorer
            End Get
        End Property
    End Class
    Public Class DimensionManagerManager
        Inherits C1.Win.C1FlexGrid.C1FlexGrid

        Public Sub New()
            MyBase.New()
            Init()
        End Sub
        ''' <summary>
        ''' The grid has one fixed header row and five columns. Columns 0–2 are shown to the user.
        ''' The hidden columns 3 and 4 hold the raw dimension and hierarchy, so they can be read
        ''' back without splitting the combined text in column 2.
        ''' </summary>
        Private Sub Init()
            Try
                Rows.Count = 1
                Cols.Count = 5
                Rows.Fixed = 1
                Cols.Fixed = 0
                Cols(3).Visible = False
                Cols(4).Visible = False
                AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
                AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
                ExtendLastCol = True
                SetData(0, 0, "Visible")
                SetData(0, 1, "Dimension Group")
                SetData(0, 2, "Dimension")
                ' Typing column 0 as Boolean lets it hold the true/false value written by
                ' AddDimension.
                Cols(0).DataType = GetType(System.Boolean)
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub
        ''' <summary>
        ''' Rows.Add appends at the bottom, so Rows.Count - 1 is the index of the new row.
        ''' </summary>
        Public Sub AddDimension(ByVal dimensionGroup As String, ByVal dimension As String, ByVal hierarchy As String, ByVal visible As Boolean)
            Try
                Rows.Add()
                Dim row As Integer = Rows.Count - 1
                SetData(row, 0, visible)
                SetData(row, 1, dimensionGroup)
                ' The display text appends the hierarchy only when it is non-empty: "Time" with
                ' "Fiscal" gives "Time Fiscal", and "Time" with "" gives "Time". A Nothing
                ' hierarchy throws on Length, and the Catch below rethrows that error wrapped.
                SetData(row, 2, dimension & IIf(hierarchy.Length = 0, String.Empty, " " & hierarchy))
                SetData(row, 3, dimension)
                SetData(row, 4, hierarchy)
                ' Column widths are recomputed after each row so that longer names stay fully
                ' visible.
                AutoSizeCols()
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub
        ''' <summary>
        ''' Only the Visible column (0) may be edited, and any edit attempt in another column is
        ''' cancelled. Errors are passed to ClientHelper.HandleException rather than rethrown from
        ''' this event handler.
        ''' </summary>
        Private Sub DimensionManagerManager_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles MyBase.BeforeEdit
            Try
                If e.Col = 0 Then
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub
    End Class
End Namespace
