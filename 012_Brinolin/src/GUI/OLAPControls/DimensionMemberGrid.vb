' Shows the members of one OLAP dimension hierarchy, plus search-result and named-set header rows,
' in an owner-drawn single-column tree grid, and turns mouse and key input into drill, expand and
' selection changes on the owning DimensionMemberContainer. Row content is not kept in grid cells:
' each paint and each click asks the container's GetValue for the row. A COM object is an ADOMD
' member, the text "Search Result" is a search header, and any other value is a named set. Row
' indexes map into the search-result and named-set lists by subtracting the member cellset's
' position count and then the search-result row count. Key handlers keep Ctrl and Shift flags, and
' MouseDown records the anchor row; the click and drag handlers read both, and after each change
' they call the container's SetRows or Refresh so the grid repaints from the updated container
' state.
Option Explicit On 

Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Constants
Imports Brinolin.General.Attributes
Imports C1.Win.C1FlexGrid
Imports Brinolin.XML.Helper
Imports System.Text

Namespace GUI.OLAPControls

    '''<exclude />
    Public Class DimensionMemberGrid
        Inherits C1.Win.C1FlexGrid.C1FlexGrid

#Region "Enums"
        ''' <summary>
        ''' Enum that denotes what type of data that will be displayed in the flexgrid control.
        ''' </summary>
        ''' <remarks>On property 'Type' the type of grid is set.</remarks>
        Public Enum GridType

            ''' <summary>
            ''' Level members
            ''' </summary>
            Level = 0

            ''' <summary>
            ''' Direct members
            ''' </summary>
            Member = 1
        End Enum


#End Region

#Region "Declarations"
        ''' <summary>
        ''' Container whose data backs every row; nearly every handler reads or changes selection,
        ''' drill and search state through it rather than through grid cells.
        ''' </summary>
        Private _Explorer As DimensionMemberContainer
        ''' <summary>
        ''' True while Ctrl is held, set by KeyDown and cleared by KeyUp and LostFocus; when true, a
        ''' click adds to the current selection instead of replacing it, and drag selection in
        ''' MouseMove is skipped.
        ''' </summary>
        Private _bCtrlPressed As Boolean
        Private _iRow As Int32
        Private _TreeImage As Image
        Private _FolderImage As Image
        Private _PropertiesImage As Image
        ''' <summary>
        ''' True while Shift is held, with the same lifetime as the Ctrl flag; when true, a left
        ''' click selects the whole row range between the previous selection row and the clicked
        ''' row.
        ''' </summary>
        Private _bShiftPressed As Boolean
        ''' <summary>
        ''' Row under the pointer at the last MouseDown; MouseMove uses it as the fixed end of a
        ''' drag selection, and values outside 0 to Rows.Count - 1 disable dragging.
        ''' </summary>
        Private iStartRow As Integer
        ''' <summary>
        ''' Dimension manager that supplies the highlight colours and the shared context menu, and
        ''' that is notified once scrolling settles.
        ''' </summary>
        Private _container As DimensionManager
#End Region

#Region "Initialize"
        ''' <summary>
        ''' Constructor of class.
        ''' </summary>
        ''' <param name="DimensionMemberContainer">A reference to the instance of the DimensionMemberContainerthat holds the flexgrid.</param>
        ''' <param name="container">A reference to the instance of the Dimension Manager-control.</param>
        ''' <param name="enmGridType">The type of grid in terms of the data to be displayed.</param>
        Sub New(ByVal DimensionMemberContainer As DimensionMemberContainer, ByVal container As DimensionManager, ByVal enmGridType As GridType)
            ' Sets up the look first and calls Init last, because Init reads the _Explorer field
            ' assigned here; any exception is rethrown with the same message and the original as
            ' inner exception.
            Try
                Me.InitializeComponent()

                Me._bShiftPressed = False
                _container = container

                'Setup default look of explorer-object
                Me.FocusRect = FocusRectEnum.None
                ' One column and no fixed rows or columns, so grid row n is also the row index
                ' passed to the container's GetValue, with no header offset.
                Me.Cols.Count = 1
                Me.Rows.Count = 0
                Me.Cols.Fixed = 0
                Me.Rows.Fixed = 0
                Me.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None


                'Initialize declarations
                _iRow = -1
                _bCtrlPressed = False
                _Explorer = DimensionMemberContainer

                'Set basic layout design
                Me.AllowEditing = False
                Me.Tree.Column = 0
                ' Owner drawing means OwnerDrawCell paints every cell itself; ExtendLastCol
                ' stretches the single column over the full width so highlight fills cover the
                ' whole row.
                Me.DrawMode = DrawModeEnum.OwnerDraw
                Me.ExtendLastCol = True
                Me.Dock = DockStyle.Fill

                ' Must stay after the field assignments above, since Init dereferences _Explorer
                ' and its data objects.
                Init(_Explorer, _container)
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Reloads the top level of the dimension. It fetches the level-0 members, clears the
        ''' dimension's sets in the OLAP data and adds one DrillDown set per member. It then sizes
        ''' the grid to the position count of the container's member cellset, rebuilt with
        ''' GetMemberCellSet(False). It works on the stored _Explorer field rather than on its
        ''' parameters.
        ''' </summary>
        Public Sub Init(ByVal expl As DimensionMemberContainer, ByVal cont As DimensionManager)
            Try
                Dim row As Integer = 0
                Dim cs As ADOMD.Cellset

                'Always clear grid before adding new members
                Me.Rows.Count = 0

                'Get members in level
                cs = MDXBuilder.GetMembersInLevel(Me._Explorer._container.OLAPData, Me._Explorer.Dimension, Me._Explorer.Hierarchy, 0)
                Dim dim1 As DimensionContainer = Me._Explorer._olapData.DimensionList.GetDimension(Me._Explorer.Dimension, Me._Explorer.Hierarchy)
                ' The dimension's sets are cleared before the loop, so the sets added below are
                ' the only ones this method puts in place for this dimension and hierarchy.
                Me._Explorer._olapData.ClearDimension(Me._Explorer.Dimension, Me._Explorer.Hierarchy)
                Dim r As Integer
                Dim p As ADOMD.Position
                Dim m As ADOMD.Member
                ' Each position on axis 0 holds one member at index 0; for example, 4 positions
                ' give 4 DrillDown sets at depth 0.
                For r = 0 To cs.Axes(0).Positions.Count - 1
                    p = cs.Axes(0).Positions.Item(r)
                    m = p.Members(0)
                    Me._Explorer._olapData.AddSet(Me._Explorer.Dimension, Me._Explorer.Hierarchy, m.UniqueName, m.UniqueName, OLAPData.DrillAction.DrillDown, 0)
                    ' Rows added here are only provisional, because the count is overwritten right
                    ' after the loop from the container's cellset.
                    Me.Rows.Add()
                Next
                'Get the result
                Me.Rows.Count = Me._Explorer.GetMemberCellSet(False).Axes(0).Positions.Count
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Returns the index of the nearest row above whose tree node level is exactly one less
        ''' than the given row's level, or -1 when none exists. With node levels 0,1,2,1 in rows 0
        ''' to 3, GetParent(3) looks for level 0, passes rows 2 and 1, and returns 0. A level-0 row,
        ''' or row 0, always gives -1.
        ''' </summary>
        Public Function GetParent(ByVal row As Integer) As Integer
            Try
                Dim exit_value As Boolean = False
                Dim I2 As Integer
                Dim curr_level As Integer
                curr_level = Me.Rows(row).Node.Level
                ' Scanning upward and stopping at the first match gives the closest ancestor, not
                ' an earlier row at the same level.
                For I1 As Integer = row - 1 To 0 Step -1
                    If Me.Rows(I1).Node.Level = curr_level - 1 Then
                        exit_value = True
                        I2 = I1
                        Exit For
                    End If
                Next
                If exit_value = True Then
                    Return I2
                Else
                    Return -1
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' Inserts one level-2 node keyed "Property" per string, each placed directly under the
        ''' given row.
        ''' </summary>
        Private Sub FillRows(ByVal row As Integer, ByVal properties As ArrayList)
            Try
                For Each s As String In properties
                    ' Every insert goes to row + 1 and pushes earlier ones down, so the list
                    ' appears reversed: for ["A","B"], A is inserted first, then B lands at row +
                    ' 1 and A moves to row + 2.
                    Me.Rows.Insert(row + 1)
                    Me.Rows(row + 1).IsNode = True
                    Me.Rows(row + 1).Node.Level = 2
                    Me.Rows(row + 1).Node.Key = "Property"
                    SetData(row + 1, 0, s)
                Next
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ''' <summary>
        ''' For each member on axis 0 it adds a pair of rows under the given row. The first is a
        ''' collapsed node one level deeper, with the member caption as text and the unique name as
        ''' key. The second is a node two levels deeper keyed "PlaceHolder".
        ''' </summary>
        Private Sub FillRows(ByVal row As Integer, ByVal cellSet As ADOMD.Cellset)
            'Method that adds one row per member in the cellSet ColumnSet
            Try
                ' Redraw is off while rows are inserted and turned back on after the loop, so the
                ' grid repaints once for the whole batch.
                Me.Redraw = False
                'keep track of where we are inthe grid
                Dim row_counter As Integer = row
                ' The parent level is read once, so every member gets level + 1 and every
                ' placeholder gets level + 2.
                Dim level As Integer = Me.Rows(row).Node.Level
                ' row_counter advances by 2 per member, so each pair follows the previous one:
                ' with row 5 at level 0 and two members, the rows become 6 (member, level 1), 7
                ' (placeholder, level 2), 8 (member), 9 (placeholder).
                For r As Integer = 0 To cellSet.Axes(0).Positions.Count - 1
                    ' When the insertion point is the grid's last row, the pair is appended and
                    ' addressed from the end (Count - 2 is the member and Count - 1 the
                    ' placeholder); otherwise the pair is inserted below row_counter.
                    If row_counter = Me.Rows.Count - 1 Then
                        'if inserting at end of grid, add rows
                        Me.Rows.Add()
                        Me.Rows.Add()
                        Me.Rows(Me.Rows.Count - 1).IsNode = True
                        Me.Rows(Me.Rows.Count - 1).Node.Level = level + 2
                        Me.Rows(Me.Rows.Count - 1).Node.Key = "PlaceHolder"
                        Me.Rows(Me.Rows.Count - 2).IsNode = True
                        Me.Rows(Me.Rows.Count - 2).Node.Level = level + 1
                        Me.SetData(Me.Rows.Count - 2, 0, cellSet.Axes(0).Positions(r).Members(0).Caption)
                        Me.Rows(Me.Rows.Count - 2).Node.Key = cellSet.Axes(0).Positions(r).Members(0).UniqueName
                        Me.Rows(Me.Rows.Count - 2).Node.Collapsed = True
                    Else
                        ' Insert two empty rows below current row
                        Me.Rows.Insert(row_counter + 1)
                        Me.Rows.Insert(row_counter + 2)
                        'Row 1 - Add visible row
                        Me.Rows(row_counter + 1).IsNode = True
                        Me.Rows(row_counter + 1).Node.Level = level + 1
                        Me.SetData(row_counter + 1, 0, cellSet.Axes(0).Positions(r).Members(0).Caption)
                        Me.Rows(row_counter + 1).Node.Key = cellSet.Axes(0).Positions(r).Members(0).UniqueName
                        'Row 2 - Add hidden dummy row
                        Me.Rows(row_counter + 2).IsNode = True
                        Me.Rows(row_counter + 2).Node.Key = "PlaceHolder"
                        Me.Rows(row_counter + 2).Node.Level = level + 2
                        'Collapse new added rows
                        Me.Rows(row_counter + 1).Node.Collapsed = True

                    End If
                    'Increment counter
                    row_counter += 2
                Next
                Me.Redraw = True
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub
#End Region

#Region "Private methods"
        ''' <summary>
        ''' Returns the 8x8 box where the expand glyph sits, using the same geometry as
        ''' OwnerDrawCell, so a click test matches what was drawn. The indent is 18 + depth * 13,
        ''' and the box starts 16 pixels left of it, vertically centred at top + height / 2 - 4.
        ''' With depth 0 the box starts at cell X + 2, which matches the fixed box drawn for search
        ''' and named-set headers.
        ''' </summary>
        Friend Function GetPlusRectangle(ByVal row As Integer, ByVal levelDepth As Integer) As System.Drawing.Rectangle
            Try
                'Returns minus/plus rectangle inside of cell
                'Taking level depth into consideration
                levelDepth = 18 + (levelDepth * 13)
                ' The cell is taken in the grid's current column; the grid has only one column.
                Dim r As System.Drawing.Rectangle
                'Get rectangle of current row and column
                r = Me.GetCellRect(row, Me.Col)
                'Add rectangle
                Dim R2 As New System.Drawing.Rectangle((r.X + levelDepth) - 16, Convert.ToInt32((r.Top + r.Height / 2) - 4), 8, 8)
                ' Example: depth 1, cell X 0, Top 40, Height 20 gives indent 31, so the box is
                ' (15, 46, 8, 8).
                Return R2
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try

        End Function


        ''' <summary>
        ''' Method that checks if current row corresponds to a member in a named set
        ''' </summary>
        ''' <param name="row">Row to check if member</param>
        ''' <returns>True if row corresponds to a member in a named set</returns>
        '''<exclude />
        Private Function IsNamedSetMember(ByVal row As Long)
            ' Returns True only if named sets exist, the row lies past a computed boundary, and
            ' the row's value is an ADOMD member. The function has no declared type, so if an
            ' exception is handled here it returns Nothing, which callers' CBool turns into False.
            Try
                Dim b As Boolean
                Dim currentRow As Integer
                'Check first if there are no named sets
                If Me._Explorer._namedSetList.Count = 0 Then
                    b = False
                Else
                    ' The boundary is the first named set's row from GetRow plus the member
                    ' cellset's position count; for example, GetRow 3 and 10 positions give 13, so
                    ' row 14 can qualify and row 13 cannot.
                    currentRow = CType(Me._Explorer._namedSetList.GetRow(CType(Me._Explorer._namedSetList.Item(0), NamedSet)) + Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count(), Int32)
                    If currentRow < row Then
                        'row is below the named set rows, i.e. it might be a member row
                        Dim obj As Object = Me._Explorer.GetValue(CType(row, Integer))
                        ' A runtime type name of "__ComObject" marks a COM object that came back
                        ' unwrapped; throughout the class this test is what tells ADOMD member
                        ' rows apart from text rows.
                        If obj.GetType().Name = "__ComObject" Then
                            b = True
                        Else
                            b = False
                        End If
                    Else
                        b = False
                    End If
                End If
                Return b
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Function

#End Region

#Region "Event declarations"

        ''' <summary>
        ''' Event that is thrown when the mouse moves over the grid.
        ''' </summary>
        ''' <param name="sender">The object that raised the event.</param>
        ''' <param name="e">An instance of <see cref="EventArgs">EventArgs</see>.</param>
        Public Event MouseUpEvent(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' Event that is thrown when a member is clicked in the grid.
        ''' </summary>
        ''' <param name="sender">The object that raised the event.</param>
        ''' <param name="e">An instance of <see cref="MemberClickedEventArgs">MemberClickedEventArgs</see>
        ''' containing what member the end-user clicked on.</param>
        Public Event MemberClicked(ByVal sender As System.Object, ByVal e As MemberClickedEventArgs)

        ''' <summary>
        ''' Event that is thrown just before the contextmenu is displayed to the end-user.
        ''' </summary>
        ''' <param name="sender">The object that raised the event.</param>
        ''' <param name="e">An instance of <see cref="ActionEventArgs">ActionEventArgs</see>
        ''' which contains information about what object that of type ActionEventArgs.ActionObject was clicked.</param>
        ''' <remarks>This event enables you as a developer to add custom menuobjects
        ''' to the already existing collection of menu items.
        ''' On this class the following type of object can be clicked by the end-user:</remarks>
        Public Event ActionContextMenuBeforeDisplayed(ByVal sender As Object, ByVal e As ActionEventArgs)


        ''' <summary>
        ''' Event that is thrown when a Named Set is clicked on.
        ''' </summary>
        ''' <param name="sender">The object that raised the event.</param>
        Public Event NamedSetClicked(ByVal sender As System.Object, ByVal e As NamedSetEventArgs)

        ''' <summary>
        ''' Event that is thrown just before the contextmenu is displayed to the end-user.
        ''' </summary>
        ''' <param name="sender">The object that raised the event.</param>
        '''<exclude />
        Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs)

        ''' <summary>
        ''' Delegate that declares the signature of the intelliselect event.
        ''' </summary>
        ''' <param name="sender">The object that raised the event.</param>
        ''' <param name="e">An instance of <see cref="EventArgs">EventArgs</see>.</param>
        Public Delegate Sub IntelliSelectEventHandler(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' Event that is thrown when the mouse is released on the grid. In that case the intelli-select
        ''' is enabled.
        ''' </summary>
        ''' <param name="sender">The object that raised the event.</param>
        ''' <param name="e">An instance of <see cref="EventArgs">EventArgs</see>.</param>
        Public Event IntelliSelect As IntelliSelectEventHandler


        ''' <summary>
        ''' Paints each cell itself and sets Handled, choosing one of three layouts from the
        ''' container's value for the row. Member rows are indented by 18 + depth * 13, drawn with a
        ''' background that depends on slicer, filter and selection state, an expand glyph, image 24
        ''' and the caption with its child count. Search headers and named-set headers use a fixed
        ''' glyph at X + 2 and images 22 and 25. Any exception hides the grid.
        ''' </summary>
        Private Sub ExplorerGrid_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles Me.OwnerDrawCell
            Try
                Dim sb As New StringBuilder
                ' Brush in the manager's selected-member colour, reused for slicer members and for
                ' selected named sets.
                Dim clr As Color = Me._container.ColorMemberSelected
                Dim br As New SolidBrush(clr)

                Dim iLevelDepth As Integer
                Dim x As Integer

                Dim img As Image
                Dim member As ADOMD.Member

                Dim namedSet As NamedSet

                Dim rcFocus As New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                Dim namedSetMember As Boolean

                Dim isSlicer As Boolean
                Dim isFilter As Boolean

                Dim result As SearchResult

                Dim text As String
                Dim nodeCaption As String
                Dim strNodeName As String
                Dim a As Object
                a = _Explorer.GetValue(e.Row)
                ' Same classification as the click handlers: a COM object is a member; otherwise
                ' the text "Search Result" picks the search branch and anything else the named-set
                ' branch.
                If a.GetType().Name = "__ComObject" Then
                    namedSetMember = CBool(IsNamedSetMember(e.Row))
                    member = CType(a, ADOMD.Member)
                    iLevelDepth = member.LevelDepth
                    ' Must match GetPlusRectangle's formula, so the glyph drawn here is the area
                    ' that BeforeMouseDown treats as the expand button; for example, depth 2 gives
                    ' x = 44 and a box starting at X + 28.
                    x = 18 + (iLevelDepth * 13)

                    nodeCaption = member.Caption
                    sb.Append(nodeCaption)
                    ' The child count is shown only when nonzero, so a caption with 5 children is
                    ' drawn as "Caption (5)" and a leaf shows its plain caption.
                    If member.ChildCount() <> 0 Then
                        sb.Append(" (")
                        sb.Append(member.ChildCount.ToString)
                        sb.Append(")")
                    End If

                    strNodeName = nodeCaption

                    isSlicer = Me._Explorer.IsSlicer(member.UniqueName)
                    isFilter = Me._Explorer.IsFilter(member.UniqueName)


                    'only apply custom highlight in case mouse is outside client
                    If Not (Me._Explorer Is Me._Explorer._container.ActiveExplorer) Then
                        ' This branch runs when this explorer is not the container's active one:
                        ' filter members get the ColorMemberWithData fill here, a highlight the
                        ' active-explorer branch below never applies.
                        If isSlicer Then
                            'Fill background brush if member is active in explorer
                            e.Graphics.FillRectangle(br, rcFocus)
                        ElseIf isFilter Then
                            e.Graphics.FillRectangle(New SolidBrush(Me._container.ColorMemberWithData), rcFocus)
                        ElseIf (Me.RowSel >= 0) And (Me.RowSel = e.Row) Then
                            e.Graphics.FillRectangle(Brushes.LightGray, rcFocus)
                        Else
                            e.Graphics.FillRectangle(Brushes.White, rcFocus)
                        End If
                    Else
                        ' In the active explorer, only slicer state and the selection row change
                        ' the background; all other rows are filled white.
                        If isSlicer Then
                            'Fill background brush if member is active in explorer
                            e.Graphics.FillRectangle(br, rcFocus)
                        ElseIf (Me.RowSel >= 0) And (Me.RowSel = e.Row) Then
                            e.Graphics.FillRectangle(Brushes.LightGray, rcFocus)
                        Else
                            e.Graphics.FillRectangle(Brushes.White, rcFocus)
                        End If
                    End If
                    ' The glyph is drawn only for members with children that are not named-set
                    ' members, which matches the drill conditions used on click.
                    If Not (member.ChildCount() = 0) And Not (namedSetMember) Then
                        'Add 'plus' if member can be expanded
                        'and does not belong to a named set
                        'Add rectangle
                        e.Graphics.DrawRectangle(Pens.Black, (e.Bounds.X + x) - 16, Convert.ToInt32((e.Bounds.Y + (e.Bounds.Height / 2)) - 4), 8, 8)

                        Dim hSize As Int32 = (e.Bounds.X + x) - 14
                        Dim V1 As Int32 = e.Bounds.Y
                        ' vSize is the middle of the 8-pixel box: with Y 40 and Height 20 the box
                        ' top is 46 and vSize is 50. Convert.ToInt32 rounds halves to even, so
                        ' with Height 21 the value 46.5 becomes a box top of 46.
                        Dim vSize As Int32 = (Convert.ToInt32((V1 + (e.Bounds.Height / 2)) - 4) + 4)
                        ' Drilled-down members show a minus sign (horizontal stroke only);
                        ' collapsed ones add a vertical stroke through hSize + 2 to form a plus.
                        If member.DrilledDown Then
                            e.Graphics.DrawLine(Pens.Black, hSize, vSize, hSize + 4, vSize)
                        Else
                            e.Graphics.DrawLine(Pens.Black, hSize, vSize, hSize + 4, vSize)
                            'Draw vertical line for plus
                            e.Graphics.DrawLine(Pens.Black, hSize + 2, vSize - 2, hSize + 2, vSize + 2)
                        End If
                    End If

                    'Draw image
                    img = Me.imgList.Images(24)
                    ' The image sits at the indent x, and the text starts right after the image's
                    ' width, vertically centred using MeasureString on the same string.
                    e.Graphics.DrawImage(img, x + e.Bounds.X, Convert.ToInt32(e.Bounds.Y + (e.Bounds.Height - img.Height) / 2))


                    'Draw text
                    If isSlicer Then
                        ' White text is used on slicer rows because their background is the
                        ' selected-member fill.
                        e.Graphics.DrawString(sb.ToString, Me.Font, System.Drawing.Brushes.White, img.Width + x + e.Bounds.X, e.Bounds.Y + (e.Bounds.Height - e.Graphics.MeasureString(sb.ToString, Me.Font).Height) / 2)
                    Else
                        e.Graphics.DrawString(sb.ToString, Me.Font, System.Drawing.Brushes.Black, img.Width + x + e.Bounds.X, e.Bounds.Y + (e.Bounds.Height - e.Graphics.MeasureString(sb.ToString, Me.Font).Height) / 2)
                    End If

                ElseIf a = "Search Result" Then
                    ' Search rows follow the member rows, so the search-result index is the row
                    ' minus the member position count; for example, with 12 positions, row 12 is
                    ' search result 0.
                    result = Me._Explorer._searchResultList.GetSearchResult(e.Row - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count())
                    'Highlight active cell
                    If Me.RowSel = e.Row() Then
                        e.Graphics.FillRectangle(Brushes.LightGray, rcFocus)
                    End If
                    'Draw rectangle of expand/colapse node
                    e.Graphics.DrawRectangle(Pens.Black, e.Bounds.X + 2, Convert.ToInt32((e.Bounds.Y + (e.Bounds.Height / 2)) - 4), 8, 8)

                    Dim hSize As Int32 = e.Bounds.X + 4
                    Dim V1 As Int32 = e.Bounds.Y
                    Dim vSize As Int32 = (Convert.ToInt32((V1 + (e.Bounds.Height / 2)) - 4) + 4)
                    ' The minus or plus glyph follows the search result's Expanded flag, which
                    ' BeforeMouseDown toggles.
                    If result.Expanded Then

                        e.Graphics.DrawLine(Pens.Black, hSize, vSize, hSize + 4, vSize)

                    Else
                        e.Graphics.DrawLine(Pens.Black, hSize, vSize, hSize + 4, vSize)
                        'Draw vertical line for plus                    
                        e.Graphics.DrawLine(Pens.Black, hSize + 2, vSize - 2, hSize + 2, vSize + 2)

                    End If
                    'Draw image
                    img = imgList.Images(22)
                    text = CStr(a)

                    e.Graphics.DrawImage(img, 14 + e.Bounds.X, e.Bounds.Y + 1)
                    e.Graphics.DrawString(text, Me.Font, System.Drawing.Brushes.Black, 16 + img.Width + e.Bounds.X, e.Bounds.Y + (e.Bounds.Height - e.Graphics.MeasureString(text, Me.Font).Height) / 2)

                Else
                    ' Named-set rows follow the members and then the search rows: with 12 member
                    ' positions and 3 search rows, row 16 maps to named set 1.
                    namedSet = Me._Explorer.NamedSetList().GetNamedSet(e.Row - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count() - Me._Explorer.SearchResultList.GetRows())
                    ' A selected named set is filled with the selected-member brush whatever the
                    ' selection row; otherwise only the selection row gets light grey and other
                    ' rows keep their existing background.
                    Dim somethingSelected As Boolean = CBool(Me._Explorer.IsNamedSetSelected(namedSet.Name))
                    If Not somethingSelected Then
                        If Me.RowSel = e.Row() Then
                            e.Graphics.FillRectangle(Brushes.LightGray, rcFocus)
                        End If
                    Else
                        e.Graphics.FillRectangle(br, rcFocus)
                    End If
                    ' Only client-located named sets get an expand glyph, which matches
                    ' BeforeMouseDown toggling IsExpanded only for them.
                    If namedSet.Location = NamedSet.NamedSetLocation.Client Then
                        'Draw rectangle of expand/colapse node
                        e.Graphics.DrawRectangle(Pens.Black, e.Bounds.X + 2, Convert.ToInt32((e.Bounds.Y + (e.Bounds.Height / 2)) - 4), 8, 8)

                        Dim hSize As Int32 = e.Bounds.X + 4
                        Dim V1 As Int32 = e.Bounds.Y
                        Dim vSize As Int32 = (Convert.ToInt32((V1 + (e.Bounds.Height / 2)) - 4) + 4)

                        If namedSet.IsExpanded Then

                            e.Graphics.DrawLine(Pens.Black, hSize, vSize, hSize + 4, vSize)
                        Else
                            e.Graphics.DrawLine(Pens.Black, hSize, vSize, hSize + 4, vSize)
                            'Draw vertical line for plus                    
                            e.Graphics.DrawLine(Pens.Black, hSize + 2, vSize - 2, hSize + 2, vSize + 2)

                        End If
                    End If

                    'Draw image
                    img = Me.imgList.Images(25)
                    text = CStr(a)

                    e.Graphics.DrawImage(img, 14 + e.Bounds.X, e.Bounds.Y + 1)
                    e.Graphics.DrawString(text, Me.Font, System.Drawing.Brushes.Black, 16 + img.Width + e.Bounds.X, e.Bounds.Y + (e.Bounds.Height - e.Graphics.MeasureString(text, Me.Font).Height) / 2)

                End If

                ' Goes with the Catch below, which hides the grid when painting throws; a paint
                ' that completes while the grid is hidden refreshes it and makes it visible again.
                If Not Me.Visible Then
                    Me.Refresh()
                    Me.Visible = True
                End If
                ' Handled tells the grid not to draw its default content over what was painted
                ' here.
                e.Handled = True
            Catch ex As System.Exception
                ' Errors while painting are not reported; the grid is hidden instead, and the
                ' check above shows it again after a later successful paint.
                Me.Visible = False
                Exit Sub

            End Try
        End Sub

        <History("Jane Doe", "2002-05-22", _
            "First version")> _
            <Objective("Set global variable marking that the Ctrl key has been pressed")> _
            Private Sub ExplorerGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
            ' Clears the modifier flag for a released Ctrl or Shift. After every key release it
            ' enables and starts the container's search timer and refreshes the container. Because
            ' KeyPress disables the same timer, the timer's countdown restarts with each typed key
            ' and can only run out after typing pauses.
            Try
                'Check if current sent KeyCode is Shift
                If (e.KeyCode = Keys.ShiftKey) Then
                    _bShiftPressed = False
                End If
                'Check if current sent KeyCode is Ctrl
                If (e.KeyCode = Keys.ControlKey) Then
                    'Set boolean flag for mouse if Ctrl is pressed
                    _bCtrlPressed = False
                End If
                Me._Explorer._tmrSearch.Enabled = True
                Me._Explorer._tmrSearch.Start()
                Me._Explorer.Refresh()
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Appends each typed character to the container's SearchText, so typing "a" then "b" adds
        ''' "ab". The search timer is stopped first so that it cannot tick between keystrokes; KeyUp
        ''' starts it again.
        ''' </summary>
        Private Sub DimensionMemberGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
            Try
                Me._Explorer._tmrSearch.Enabled = False
                Me._Explorer.SearchText &= e.KeyChar
                Me._Explorer.Refresh()
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

        <History("Jane Doe", "2002-05-22", _
          "First version")> _
            <Objective("Set global variable marking that the Ctrl key has been pressed")> _
        Private Sub ExplorerGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            ' Tracks only the Ctrl and Shift keys themselves; the flags are read at click and drag
            ' time by BeforeMouseDown and MouseMove.
            Try
                'Check if current sent KeyCode is Shift
                If (e.KeyCode = Keys.ShiftKey) Then
                    'Set boolean flag for mouse if Shift is pressed
                    _bShiftPressed = True
                End If
                If (e.KeyCode = Keys.ControlKey) Then
                    'Set boolean flag for mouse if Ctrl is pressed
                    _bCtrlPressed = True
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            Finally
            End Try
        End Sub


#End Region

#Region "ToBeRemoved"
        ''' <summary>
        ''' Leaves _Explorer and _container unset, while the paint, key and mouse handlers in this
        ''' class dereference both.
        ''' </summary>
        Sub New()
            Me.InitializeComponent()
            Me.FocusRect = FocusRectEnum.None
        End Sub
#End Region


#Region "Events"

        ''' <summary>
        ''' Handles clicks before the grid's own mouse-down processing. A double left click on a
        ''' member drills it down or up, and on a search or client named-set header it toggles
        ''' expansion. A single left click inside the glyph box does the same; for members it then
        ''' stops. Otherwise a single left click changes the selection: plain clicks replace it,
        ''' Ctrl adds or toggles, and Shift selects every row between the previous selection row and
        ''' the clicked row. The Finally always restores the cursor.
        ''' </summary>
        Private Sub ExplorerGrid_BeforeMouseDown(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles Me.BeforeMouseDown
            Dim d As String
            Dim c As String
            Dim t As Integer
            Dim r As Rectangle

            Try
                Dim bFound As Boolean = False
                Dim bNamedSet As Boolean = False
                Dim currentRow, iTempRow As Integer
                Dim bCtrlWasPressed As Boolean
                Dim bShiftWasPressed As Boolean
                Dim bIsNamedSetMember As Boolean
                Dim m As ADOMD.Member
                Dim namedSet As NamedSet
                Dim searchResult As SearchResult

                Try
                    'initialize helper values
                    bIsNamedSetMember = False
                    bFound = False
                    Me.Cursor = Cursors.WaitCursor
                    ' The modifier flags are copied before the ActiveExplorer assignment and
                    ' written back after it, so they keep the values held at the moment of the
                    ' click whatever that assignment triggers.
                    bShiftWasPressed = _bShiftPressed
                    bCtrlWasPressed = Me._bCtrlPressed
                    Me._Explorer._container.ActiveExplorer = Me._Explorer
                    Me._bCtrlPressed = bCtrlWasPressed
                    Me._bShiftPressed = bShiftWasPressed
                    ' iTempRow below holds RowSel as it is when this handler runs; it is the
                    ' anchor for Shift ranges, and a negative value ends the handler.
                    currentRow = Me.HitTest(e.X, e.Y).Row

                    iTempRow = Me.RowSel
                    If iTempRow < 0 Then
                        Exit Sub
                    End If

                    If (currentRow < 0) Then Exit Sub
                    ' Computed once for the clicked row; members of named sets are never drilled
                    ' by a double click.
                    bIsNamedSetMember = CBool(Me.IsNamedSetMember(currentRow))

                    Dim tempEmailAddress As Object
                    tempEmailAddress = Me._Explorer.GetValue(currentRow)

                    ' tempEmailAddress holds the clicked row's value; m is set only for member
                    ' rows and c only for text rows, so exactly one of them is non-Nothing
                    ' afterwards.
                    If tempEmailAddress.GetType().Name = "__ComObject" Then
                        m = CType(tempEmailAddress, ADOMD.Member)
                        t = m.LevelDepth
                        d = m.UniqueName

                        ' Raised for any button and click count as soon as a member row is hit,
                        ' before any drill or selection change.
                        RaiseEvent MemberClicked(Me, New MemberClickedEventArgs(Me._Explorer.Dimension, Me._Explorer.Hierarchy, m.Caption, m.UniqueName))
                    
                    Else
                        c = CType(tempEmailAddress, String)

                    End If

                    If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 2 Then
                        'Get the state for the current member



                        If Not (m Is Nothing) Then
                            ' Empty-row and empty-column removal is switched off before each
                            ' drill. A collapsed member with no children is left alone, and an
                            ' expanded one is drilled up. Each drill rebuilds the member cellset
                            ' with GetMemberCellSet(False) and then the rows with SetRows.
                            If Not bIsNamedSetMember Then


                                Me._Explorer._olapData.RemoveEmptyCols = False
                                Me._Explorer._olapData.RemoveEmptyRows = False
                                If Not m.DrilledDown Then
                                    'If the child count of this member is 0, tell explorer methods
                                    'not to redraw the rows
                                    If m.ChildCount() <> 0 Then
                                        Me._Explorer._olapData.DrillDown(Me._Explorer.Dimension, Me._Explorer.Hierarchy, d, t)
                                        'Adding members
                                        Me._Explorer.GetMemberCellSet(False)
                                        Me._Explorer.SetRows()
                                    End If
                                Else

                                    Me._Explorer._olapData.DrillUp(Me._Explorer.Dimension, Me._Explorer.Hierarchy, d, t)
                                    'Adding members
                                    Me._Explorer.GetMemberCellSet(False)
                                    Me._Explorer.SetRows()

                                End If
                            End If
                        ElseIf c = "Search Result" Then
                            ' Same index mapping as the paint handler: the row minus the member
                            ' position count gives the search result.
                            searchResult = CType(Me._Explorer._searchResultList.GetSearchResult(currentRow - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count()), SearchResult)
                            If Not searchResult Is Nothing Then
                                searchResult.Expanded = Not searchResult.Expanded
                                Me._Explorer.SetRows()
                            End If
                        Else

                            ' Named-set index is the row minus member positions minus search rows,
                            ' as in the paint handler.
                            namedSet = Me._Explorer.NamedSetList.GetNamedSet(currentRow - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count() - _Explorer.SearchResultList.GetRows())
                            If namedSet.Location = NamedSet.NamedSetLocation.Client Then
                                If Not namedSet Is Nothing Then
                                    namedSet.IsExpanded = Not namedSet.IsExpanded
                                    Me._Explorer.SetRows()
                                End If
                            End If

                        End If


                    ElseIf e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
                        'Get the state for the current member

                        If Not (m Is Nothing) Then

                            Me._Explorer._olapData.RemoveEmptyCols = False
                            Me._Explorer._olapData.RemoveEmptyRows = False
                            'Check if clicked inside rectangle
                            r = GetPlusRectangle(currentRow, t)
                            ' Uses GetPlusRectangle with the member's depth, so only a click
                            ' inside the drawn glyph drills; clicking the caption falls through to
                            ' selection.
                            If r.Contains(e.X, e.Y) Then
                                If Not m.DrilledDown Then
                                    'If the child count of this member is 0, tell explorer methods
                                    'not to redraw the rows
                                    If m.ChildCount() <> 0 Then
                                        Me._Explorer._olapData.DrillDown(Me._Explorer.Dimension, Me._Explorer.Hierarchy, d, t)
                                        'Adding members
                                        Me._Explorer.GetMemberCellSet(False)
                                        Me._Explorer.SetRows()
                                    End If
                                Else

                                    Me._Explorer._olapData.DrillUp(Me._Explorer.Dimension, Me._Explorer.Hierarchy, d, t)
                                    'Adding members
                                    Me._Explorer.GetMemberCellSet(False)
                                    Me._Explorer.SetRows()

                                End If
                                ' A glyph click on a member only drills and leaves the selection
                                ' unchanged, because the selection block below is skipped.
                                Exit Sub
                            End If
                        ElseIf c = "Search Result" Then
                            'Check if clicked inside rectangle
                            r = GetPlusRectangle(currentRow, 0)
                            ' Header glyphs are tested with depth 0, which puts the box at X + 2,
                            ' where the paint handler draws it; unlike members, the handler then
                            ' goes on to the selection block.
                            If r.Contains(e.X, e.Y) Then
                                searchResult = CType(Me._Explorer._searchResultList.GetSearchResult(currentRow - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count()), SearchResult)
                                If Not searchResult Is Nothing Then
                                    searchResult.Expanded = Not searchResult.Expanded
                                    Me._Explorer.SetRows()
                                End If
                            End If

                        Else

                            'Check if clicked inside rectangle
                            r = GetPlusRectangle(currentRow, 0)
                            If r.Contains(e.X, e.Y) Then
                                ' The named set is looked up only after the glyph hit test
                                ' succeeds, and only client-located sets toggle.
                                namedSet = Me._Explorer.NamedSetList.GetNamedSet(currentRow - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count() - _Explorer.SearchResultList.GetRows())

                                If Not namedSet Is Nothing Then
                                    If namedSet.Location = NamedSet.NamedSetLocation.Client Then
                                        namedSet.IsExpanded = Not namedSet.IsExpanded
                                        Me._Explorer.SetRows()
                                    End If
                                End If
                            End If


                        End If

                    End If


                    ' The selection pass runs for every single left click that did not drill a
                    ' member through its glyph, including clicks on header rows.
                    If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then

                        If Not (m Is Nothing) Then
                            Me._Explorer.IsDirty = True

                            'Get the state for the current member
                            bFound = Me._Explorer.ExistsMember(d)


                            ' Without Ctrl, both the selected members and the selected named sets
                            ' are cleared first, so the click replaces the selection rather than
                            ' extending it.
                            If Not Me._bCtrlPressed Then
                                Me._Explorer.RemoveMembers()
                                Me._Explorer.NamedSetsSelected.Clear()
                            End If

                            ' Without Shift the clicked member toggles: it is removed if
                            ' ExistsMember finds it, otherwise it is added as a NoDrill set with
                            ' its depth.
                            If Not _bShiftPressed Then

                                If bFound Then
                                    Me._Explorer.RemoveMember(d, t)
                                Else
                                    'Add sets to explorer-object
                                    Me._Explorer.AddMember(New MDXSet(d, d, OLAPConstants.DrillAction.NoDrill, t))
                                End If
                            Else
                                'Shift was depressed
                                Me._Explorer.RemoveMembers()
                                Me._Explorer.NamedSetsSelected.Clear()
                                Dim ar As New ArrayList

                                ' Range rows are visited in ascending order between the anchor and
                                ' the clicked row, inclusive: anchor 3 and clicked 6 visit rows 3
                                ' to 6. Member rows become NoDrill sets and rows whose text starts
                                ' with "Named Set" are added to NamedSetsSelected; when both rows
                                ' are equal neither loop runs and the cleared selection stays
                                ' empty.
                                If currentRow > iTempRow Then
                                    Dim ii As Int32
                                    For ii = iTempRow To currentRow
                                        tempEmailAddress = Me._Explorer.GetValue(ii)
                                        If tempEmailAddress.GetType().Name = "__ComObject" Then
                                            m = CType(Me._Explorer.GetValue(ii), ADOMD.Member)
                                            d = m.UniqueName
                                            t = m.LevelDepth
                                            Dim set1 As MDXSet = New MDXSet(d, d, OLAPConstants.DrillAction.NoDrill, t)
                                            ar.Add(set1)
                                        ElseIf (Convert.ToString(tempEmailAddress)).StartsWith("Named Set") Then
                                            namedSet = Me._Explorer.NamedSetList().GetNamedSet(ii - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count() - _Explorer.SearchResultList.GetRows())
                                            Me._Explorer.NamedSetsSelected.Add(namedSet)
                                        End If
                                    Next
                                ElseIf iTempRow > currentRow Then
                                    Dim ii As Int32
                                    For ii = currentRow To iTempRow
                                        tempEmailAddress = Me._Explorer.GetValue(ii)
                                        If tempEmailAddress.GetType().Name = "__ComObject" Then
                                            m = CType(Me._Explorer.GetValue(ii), ADOMD.Member)
                                            d = m.UniqueName
                                            t = m.LevelDepth
                                            Dim set1 As MDXSet = New MDXSet(d, d, OLAPConstants.DrillAction.NoDrill, t)
                                            ar.Add(set1)
                                        ElseIf (Convert.ToString(tempEmailAddress)).StartsWith("Named Set") Then
                                            namedSet = Me._Explorer.NamedSetList().GetNamedSet(ii - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count() - _Explorer.SearchResultList.GetRows())
                                            Me._Explorer.NamedSetsSelected.Add(namedSet)
                                        End If
                                    Next

                                End If

                                ' All range members are handed over in one AddMembers call, after
                                ' the loops have filled the list.
                                Me._Explorer.AddMembers(ar)

                            End If

                        ElseIf c.StartsWith("Named Set") Then
                            ' A named-set header row changes the selection; search headers match
                            ' neither branch and only trigger the final refresh.
                            Me._Explorer.IsDirty = True

                            bFound = False

                            namedSet = Me._Explorer.NamedSetList.GetNamedSet(currentRow - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count() - _Explorer.SearchResultList.GetRows())

                            If Not _bShiftPressed Then

                                ' Without Shift the named set toggles. If it is already selected,
                                ' a plain click clears the whole selection, while Ctrl removes
                                ' just this set. If it is not selected, a plain click clears
                                ' everything and Ctrl keeps the rest, and then the set is added.
                                bFound = Me._Explorer.NamedSetsSelected.Contains(namedSet)


                                If bFound Then
                                    If Not Me._bCtrlPressed Then
                                        Me._Explorer.RemoveMembers()
                                        Me._Explorer.NamedSetsSelected.Clear()

                                    Else
                                        Me._Explorer.NamedSetsSelected.Remove(namedSet)
                                    End If
                                Else
                                    If Not Me._bCtrlPressed Then
                                        Me._Explorer.RemoveMembers()
                                        Me._Explorer.NamedSetsSelected.Clear()
                                    End If

                                    Me._Explorer.NamedSetsSelected.Add(namedSet)

                                End If
                            Else
                                'Shift was depressed
                                Me._Explorer.RemoveMembers()
                                ' Shift on a named set replaces the selection with the same
                                ' inclusive row range as for members, so the range may mix members
                                ' and named sets.
                                Me._Explorer.NamedSetsSelected.Clear()
                                Dim ar As New ArrayList

                                If currentRow > iTempRow Then
                                    Dim ii As Int32
                                    For ii = iTempRow To currentRow
                                        tempEmailAddress = Me._Explorer.GetValue(ii)
                                        If tempEmailAddress.GetType().Name = "__ComObject" Then
                                            m = CType(Me._Explorer.GetValue(ii), ADOMD.Member)
                                            d = m.UniqueName
                                            t = m.LevelDepth
                                            Dim set1 As MDXSet = New MDXSet(d, d, OLAPConstants.DrillAction.NoDrill, t)
                                            ar.Add(set1)
                                        ElseIf (Convert.ToString(tempEmailAddress)).StartsWith("Named Set") Then
                                            namedSet = Me._Explorer.NamedSetList().GetNamedSet(ii - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count() - _Explorer.SearchResultList.GetRows())
                                            Me._Explorer.NamedSetsSelected.Add(namedSet)
                                        End If
                                    Next
                                ElseIf iTempRow > currentRow Then
                                    Dim ii As Int32
                                    For ii = currentRow To iTempRow
                                        tempEmailAddress = Me._Explorer.GetValue(ii)
                                        If tempEmailAddress.GetType().Name = "__ComObject" Then
                                            m = CType(Me._Explorer.GetValue(ii), ADOMD.Member)
                                            d = m.UniqueName
                                            t = m.LevelDepth
                                            Dim set1 As MDXSet = New MDXSet(d, d, OLAPConstants.DrillAction.NoDrill, t)
                                            ar.Add(set1)
                                        ElseIf (Convert.ToString(tempEmailAddress)).StartsWith("Named Set") Then
                                            namedSet = Me._Explorer.NamedSetList().GetNamedSet(ii - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count() - _Explorer.SearchResultList.GetRows())
                                            Me._Explorer.NamedSetsSelected.Add(namedSet)
                                        End If
                                    Next

                                End If

                                Me._Explorer.AddMembers(ar)

                            End If

                        End If

                        ' Refreshes the container so the paint handler redraws rows with the new
                        ' slicer and selection state.
                        Me._Explorer.Refresh()

                    End If
                Catch ex As Exception
                    ClientHelper.HandleException(ex)
                End Try
            Finally
                ' Runs also when the handler leaves early on a negative row or after a glyph
                ' drill, so the wait cursor set above never stays on.
                Me.Cursor = Cursors.Default
            End Try

        End Sub

        ''' <summary>
        ''' Records the pressed row as the drag anchor iStartRow, moves RowSel there when it is a
        ''' valid row, makes this explorer the active one and takes focus so key events reach the
        ''' grid. For a named-set row it raises NamedSetClicked. A single right click shows the
        ''' manager's shared context menu at the pointer.
        ''' </summary>
        Private Sub ExplorerGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
            Dim strMember As String = String.Empty
            Dim aot As ActionEventArgs.ActionObject
            Dim bFirePropertyEvent As Boolean = False
            Dim Member As ADOMD.Member

            Dim namedSet As NamedSet
            Dim obj As Object

            Try
                'Get the current row
                iStartRow = CType(Me.HitTest(e.X, e.Y).Row(), Int32)
                'Check if cursor was positioned within flexrows
                If iStartRow >= 0 And iStartRow < Me.Rows.Count Then
                    Me.RowSel = iStartRow
                End If
                'Set active object
                Me._Explorer._container.ActiveExplorer = Me._Explorer
                Me.Focus()

                'Assign actionobject for use in possible menuclick event
                'delegate declaration

                If e.Button = System.Windows.Forms.MouseButtons.Left _
                Or e.Button = Windows.Forms.MouseButtons.Right Then

                    ' GetValue can return Nothing, which is checked before the row is classified.
                    obj = Me._Explorer.GetValue(Me.RowSel)
                    If Not (obj Is Nothing) Then
                        If obj.GetType().Name = "__ComObject" Then
                            Member = CType(obj, ADOMD.Member)
                            strMember = Member.UniqueName()
                            aot = ActionEventArgs.ActionObject.Cell
                            bFirePropertyEvent = True
                        ElseIf obj.GetType() Is GetType(System.String) Then
                            ' Named-set rows are found here by the text containing "Named Set",
                            ' and the index subtracts the position count of
                            ' GetMemberCellSet(False) and the search rows.
                            If (CType(obj, String)).IndexOf("Named Set") >= 0 Then
                                'Index of action object is larger than axis count which means
                                'that a named set was clicked
                                namedSet = Me._Explorer._namedSetList.GetNamedSet(Me.RowSel - Me._Explorer.GetMemberCellSet(False).Axes(0).Positions.Count() - _Explorer.SearchResultList.GetRows())
                                ' NamedSetClicked is raised for every named set found, while only
                                ' server-located sets are tagged as named-set action objects.
                                If (Not (namedSet Is Nothing)) Then
                                    If namedSet.Location = NamedSet.NamedSetLocation.Server Then
                                        strMember = namedSet.Name
                                        aot = ActionEventArgs.ActionObject.NamedSet
                                        bFirePropertyEvent = True

                                    End If
                                    RaiseEvent NamedSetClicked(Me, New NamedSetEventArgs(namedSet.Name, Me._Explorer.Dimension, Me._Explorer.Hierarchy, namedSet.MDX, namedSet.Location))
                                End If

                            End If
                        End If

                    End If


                End If
                'Display context menu
                If e.Button = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then
                    ' The menu is built once, from the control three parents up, and kept on the
                    ' manager; BeforeContextMenuIsShown is raised only at that moment, so handlers
                    ' get one chance to add items and later right clicks reuse the same menu.
                    If Me._container._ctxMenu Is Nothing Then
                        Me._container._ctxMenu = ControlHelper.GetContextMenu(Me.Parent.Parent.Parent)
                        RaiseEvent BeforeContextMenuIsShown(Me, New CustomMenuItemEventArgs(Me._container._ctxMenu))
                    End If

                    Me._container._ctxMenu.Show(Me, New Point(e.X, e.Y))
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' A modifier released while another control has focus sends its KeyUp there, so all Ctrl
        ''' and Shift state, including the container's own Ctrl flag, is cleared when focus leaves.
        ''' </summary>
        Private Sub ExplorerGrid_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
            Me._bCtrlPressed = False
            Me._bShiftPressed = False
            Me._Explorer._bCtrlKeyDown = False

        End Sub

        ''' <summary>
        ''' Scroll handling works as a debounce: BeforeScroll disables the timer and AfterScroll
        ''' enables it again, so during continuous scrolling the countdown keeps restarting and the
        ''' tick comes only after scrolling pauses.
        ''' </summary>
        Private Sub ExplorerGrid_AfterScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles Me.AfterScroll
            Try
                Me.tmrScroll.Enabled = True
            Catch ex As Exception

            End Try
        End Sub

        Private Sub ExplorerGrid_BeforeScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles Me.BeforeScroll
            Me.tmrScroll.Enabled = False
        End Sub

        ''' <summary>
        ''' Stops the timer so the manager is notified once per scroll pause, then reports the
        ''' dimension and hierarchy as changed; exceptions are ignored.
        ''' </summary>
        Private Sub tmrScroll_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrScroll.Tick
            Try
                Me.tmrScroll.Stop()
                Me.tmrScroll.Enabled = False
                Me._container.OLAPDataChangedImpl(Me._Explorer.Dimension, Me._Explorer.Hierarchy)
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' A single Boolean argument calls Control.Invalidate(Boolean), which marks the whole
        ''' control for repaint; the comparisons only choose whether child controls are included.
        ''' The full repaint lets the paint handler move the light-grey selection highlight.
        ''' </summary>
        Private Sub ExplorerGrid_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles Me.AfterSelChange
            'Redraw rows
            Me.Invalidate(e.OldRange.r1 <> 0)
            Me.Invalidate(e.NewRange.r1 <> 0)
        End Sub


        Private Sub ExplorerGrid_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
            Me.Cursor = Cursors.Default
        End Sub

        ''' <summary>
        ''' Implements drag selection. While the left button is held without Ctrl or Shift and the
        ''' anchor iStartRow is valid, every move clears the selection and rebuilds it from all rows
        ''' between the anchor and the hovered row, inclusive; for example, pressing on row 4 and
        ''' dragging to row 2 selects rows 2, 3 and 4. MouseUpEvent is raised on every mouse move,
        ''' with or without a button held.
        ''' </summary>
        Private Sub ExplorerGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
            'Holds all selected dimension members
            Dim lstHasHelper As New ArrayList
            Dim iTempRow As Integer = iStartRow
            Dim LoopCounter As Integer
            Dim iLevelDepth As Integer
            Dim dimm As MDXSet
            Dim m As ADOMD.Member
            Dim NamedSet As NamedSet
            Dim CurrentRow As Integer
            Dim UniqueName As String
            Dim obj As Object

            Try

                'Control that startrow has startlevel and row is within range
                If (iStartRow >= 0) And (iStartRow < Me.Rows.Count) Then
                    'If ctrl and mouse down the assign action object for explorer
                    'thus enabling multiselect with ctrl possible
                    If (Not (Me._bCtrlPressed Or _bShiftPressed)) And e.Button = Windows.Forms.MouseButtons.Left Then
                        ' Moves outside the rows change nothing, and the selection from the last
                        ' valid position stays in place.
                        CurrentRow = Me.HitTest(e.X, e.Y).Row()
                        'Check if cursor was positioned within flexrows
                        If CurrentRow >= 0 And CurrentRow < Me.Rows.Count Then

                            'Remove all dimensions members from explorer-object
                            Me._Explorer.RemoveMembers()
                            Me._Explorer.NamedSetsSelected.Clear()

                            'Holds ArrayList of selected dimension objects
                            lstHasHelper = New ArrayList
                            'If clicked inside same row, there is nothing to parse
                            If CurrentRow = iStartRow Then
                                ' When the pointer is still on the anchor row, only that row is
                                ' selected: a member becomes a NoDrill set and a named-set header
                                ' is added to NamedSetsSelected.
                                LoopCounter = iStartRow


                                obj = Me._Explorer.GetValue(LoopCounter)
                                If obj.GetType().Name = "__ComObject" Then
                                    m = CType(Me._Explorer.GetValue(LoopCounter), ADOMD.Member)
                                    UniqueName = m.UniqueName
                                    iLevelDepth = m.LevelDepth()
                                    dimm = New MDXSet(UniqueName, UniqueName, OLAPConstants.DrillAction.NoDrill, iLevelDepth)
                                    'Add set to explr-object
                                    lstHasHelper.Add(dimm)
                                ElseIf (Convert.ToString(obj)).StartsWith("Named Set") Then
                                    NamedSet = Me._Explorer.NamedSetList().GetNamedSet(LoopCounter - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count() - _Explorer.SearchResultList.GetRows())
                                    Me._Explorer.NamedSetsSelected.Add(NamedSet)
                                End If

                            ElseIf CurrentRow > iStartRow Then
                                'Mouse selection was made from top to bottom (normal orientation)
                                For LoopCounter = iStartRow To CType(CurrentRow, Integer)
                                    obj = Me._Explorer.GetValue(LoopCounter)
                                    If obj.GetType().Name = "__ComObject" Then
                                        m = CType(Me._Explorer.GetValue(LoopCounter), ADOMD.Member)
                                        UniqueName = m.UniqueName
                                        iLevelDepth = m.LevelDepth()
                                        dimm = New MDXSet(UniqueName, UniqueName, OLAPConstants.DrillAction.NoDrill, iLevelDepth)
                                        'Add set to explr-object
                                        lstHasHelper.Add(dimm)
                                    ElseIf (Convert.ToString(obj)).StartsWith("Named Set") Then
                                        NamedSet = Me._Explorer.NamedSetList().GetNamedSet(LoopCounter - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count() - _Explorer.SearchResultList.GetRows())
                                        Me._Explorer.NamedSetsSelected.Add(NamedSet)
                                    End If
                                Next
                            ElseIf iStartRow > CurrentRow Then
                                'Mouse selection was made from bottom to top (reverse orientation)
                                For LoopCounter = CType(CurrentRow, Integer) To CType(iStartRow, Integer)
                                    'Get member name
                                    obj = Me._Explorer.GetValue(LoopCounter)
                                    If obj.GetType().Name = "__ComObject" Then
                                        m = CType(Me._Explorer.GetValue(LoopCounter), ADOMD.Member)
                                        UniqueName = m.UniqueName
                                        iLevelDepth = m.LevelDepth()
                                        dimm = New MDXSet(UniqueName, UniqueName, OLAPConstants.DrillAction.NoDrill, iLevelDepth)
                                        'Add set to explr-object
                                        lstHasHelper.Add(dimm)
                                    ElseIf (Convert.ToString(obj)).StartsWith("Named Set") Then
                                        NamedSet = Me._Explorer.NamedSetList().GetNamedSet(LoopCounter - Me._Explorer.GetMemberCellSet(True).Axes(0).Positions.Count() - _Explorer.SearchResultList.GetRows())
                                        Me._Explorer.NamedSetsSelected.Add(NamedSet)
                                    End If
                                Next
                            End If

                            'Add sets to explorer-object
                            Me._Explorer.AddMembers(lstHasHelper)
                            ' Repaints immediately so the highlighted range follows the pointer
                            ' while dragging.
                            MyBase.Refresh()
                        End If
                    End If
                End If
                'Pass along mouse up event
                RaiseEvent MouseUpEvent(Me, New EventArgs)
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Each mouse release raises IntelliSelect; what it selects is decided by its subscribers.
        ''' </summary>
        Private Sub DimensionMemberGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
            Try
                'Adding members
                RaiseEvent IntelliSelect(Me, New EventArgs)
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub
#End Region

    End Class

End Namespace
