' Turns a C1FlexGrid into a spreadsheet for an OLAP query held in an OLAPData object. MDXBuilder
' runs the query into an ADOMD Cellset: axis 0 positions become grid rows, axis 1 positions become
' grid columns, member captions fill the fixed header area and cell values fill the data area.
' Only the first 50 positions of each axis are written at once; scrolling arms a timer that fills
' the newly visible range from the same cellset, which the CellSet property reloads after the
' cleanup timer has released it. Mouse, keyboard and context-menu handlers select members, drill,
' isolate or eliminate them, feed tuples to the filter, sort and formula editors, and run
' drill-through queries. Query edits set a dirty flag and keep a snapshot of the last executed
' query, and a writeback mode queues typed or pasted numbers until they are committed or dropped.
Imports Brinolin.GUI.Controls
Imports Brinolin.General.Attributes
Imports C1.Win.C1FlexGrid
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Helper
Imports ADOMD
Imports System.Text
Imports System.Globalization

Namespace GUI.OLAPControls

    <Serializable()> _
    <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
    <OLAPDataConsumerAttribute(True)> _
    <ObjectiveAttribute("Create spreadsheet which supports drilling etc")> _
    Partial Public Class OLAPGrid
        Inherits C1FlexGrid
        Implements IOLAPDataConsumer

#Region " Class Variables "
        'local variables
        Private oCellContent As Object
        Private OperatorList(4) As Char
        Public _lNow As Long
        Private _iMaxPosition As Long
        Private _iRefRow, _iRefCol, _iPrevMouseRow, _iPrevMouseCol, _iMouseRow, _iMouseCol As Integer
        Private _iDivideByNumber As Integer
        ''' <summary>
        ''' _iRow and _iCol hold the cell hit by the last MouseDown. OLAPGrid_MouseUp compares the
        ''' release cell with them to detect a drag along one header row or one header column, then
        ''' sets both to -1. DisplayData also sets them to the first data cell after each rebuild.
        ''' </summary>
        Public _iCol, _iRow As Integer
        Private _iCenterPoint As Integer
        Private _iNoOfDecimals As Integer
        Private _iTtpCol, _iTtpRow As Integer
        Private _iLevelDepth As Integer
        Private _iColCounter As Integer
        Private _iRowCounter As Integer
        Private _iClickedRow As Integer
        Private _iClickedCol As Integer
        Private _sLayoutManagerMDX As String
        Private _sExpandedMember As String
        Private _sMemberUniqueName As String
        Private _sConditionalFormatter As String
        Private _sCustomizedFormatting As String
        Private _sHeadline As String
        Private sCellFormula As String
        Private _bDrawFromSlider As Boolean
        Private _bShiftPressed As Boolean
        Private _bDrilling As Boolean
        Private _bDrillAllowed As Boolean
        Private _bbrowsemembers As Boolean
        Private _bDivideByEnabled As Boolean
        Private _bDrawFormulaText As Boolean
        Private _bShowChart As Boolean
        Private _bCustomizedFormattingEnabled As Boolean
        Private _bKeepExpandedMembers As Boolean
        Private _bShowGrid As Boolean
        Private _bShowOnlyLastDimension As Boolean
        Private _bColorUnEvenRows As Boolean
        Private _bRefreshGrid As Boolean
        Private _bDrawBarChart As Boolean
        Private _bDrawChartPlaceHolder As Boolean
        Private _bCtrlPressed As Boolean
        Private _bUserMDX As Boolean
        Private _bExpand As Boolean
        Private _bDrill As Boolean
        Private _bdrawPercentageFigures As Boolean
        Private _bMouseDown As Boolean
        Private _bScrollAllowed As Boolean
        ''' <summary>
        ''' Set True by DisplayData once a non-empty cellset has been laid out, and set False on
        ''' each empty or failed retrieval in this file. DrillThrough refuses to run while it is
        ''' False.
        ''' </summary>
        Friend _bDataFetched As Boolean
        Private _bCanFinishEditing As Boolean
        Private _bAutoExecute As Boolean
        ''' <summary>
        ''' True from BeginWriteback until EndWriteback. Paste and OLAPGrid_AfterEdit queue values
        ''' only while it is set, and an OLAPDataChanged event ends the mode without committing.
        ''' </summary>
        Private _bBeginWriteback As Boolean
        ''' <summary>
        ''' Tells the CellSet getter whether the stored cellset was already rebuilt from
        ''' _olapDataOld during the current dirty period, so that a dirty grid reloads from the
        ''' snapshot once rather than on every read.
        ''' </summary>
        Private _bDataRetrievedFromOld As Boolean
        ''' <summary>
        ''' Label centred by OLAPGrid_Resize. GetOLAPData shows it with "Retrieving data..." and
        ''' hides it again in Finally, and DisplayData hides it too.
        ''' </summary>
        Private _info As Information
        ''' <summary>
        ''' Range that was visible after the last scroll. OLAPGrid_AfterScroll records it and
        ''' tmrScroll_Tick passes it to DisplayData(CellRange) once scrolling pauses.
        ''' </summary>
        Private _r As CellRange
        ''' <summary>
        ''' Widths the user set by dragging column borders, recorded in OLAPGrid_AfterResizeColumn.
        ''' Drilling removes entries through Remove(True), and ResetColumnWidths empties the list.
        ''' </summary>
        Private _colWidths As ColWidthList
        ''' <summary>
        ''' Queue of (row, col, value) entries from Paste and AfterEdit. Writeback sends it, and it
        ''' is cleared on every end of writeback mode and on every full grid rebuild.
        ''' </summary>
        Private _writebackValue As WritebackValueList
        ''' <summary>
        ''' Copies of the imgList images made by CreateImageCache at construction.
        ''' </summary>
        Private _imageCache() As Image
        Private _bResizeCols As Boolean
        ''' <summary>
        ''' Shared by the ConditionalColorer and Slider properties, which read and write this same
        ''' field.
        ''' </summary>
        Private _slider As IConditionalColoring
        Private _bOverrideColWidth As Boolean
        ''' <summary>
        ''' Copy of the query whose result the grid currently shows. DisplayData takes it after
        ''' every full rebuild, and BeforeOLAPDataChanged retakes it only while the query is clean.
        ''' While the query is dirty the CellSet getter builds its cellset from this copy.
        ''' </summary>
        Private _olapDataOld As OLAPData

        ' events
        Public Event BeforeDataRetrieved(ByVal sender As Object, ByVal e As EventArgs) Implements IOLAPDataConsumer.BeforeDataRetrieved
        ''' <summary>
        ''' Raised on a left single click on a header member, with that member's dimension,
        ''' hierarchy, caption and unique name.
        ''' </summary>
        Public Event MemberSelected(ByVal sender As Object, ByVal e As MemberSelectedEventArgs)
        ''' <summary>
        ''' Raised by OLAPGrid_MouseUp after a drag along one header row or column, carrying the
        ''' dragged members as an MDX set text such as "{a,b,c}".
        ''' </summary>
        Public Event NamedSetClicked(ByVal sender As Object, ByVal e As NamedSetEventArgs)
        Public Event DataRetrieved(ByVal sender As Object, ByVal e As EventArgs) Implements IOLAPDataConsumer.DataRetrieved
        Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs) Implements IOLAPDataConsumer.BeforeContextMenuIsShown
        Public Event OLAPDataConsumerCreated(ByVal sender As Object, ByVal e As OLAPDataConsumerEventArgs) Implements IOLAPDataConsumer.OLAPDataConsumerCreated
        ''' <summary>
        ''' Raised at the start of every MouseDown, passing the parent control and this grid.
        ''' </summary>
        Private Event OLAPDataConsumerselected(ByVal sender As Object, ByVal e As OLAPDataConsumerEventArgs) Implements IOLAPDataConsumer.OLAPDataConsumerSelected

        'variabler hoorende bij de chart
        Private oGraphics As Graphics
        Private pnlColor As Color

        Friend mCellStyleFixed As CellStyle
        Private _enmDrillStyle As Constant.DrillStyle
        Private _enmDrillAction As OLAPConstants.DrillAction
        ''' <summary>
        ''' Backing field of CellSet. The cleanup timer closes it and sets it to Nothing, and the
        ''' getter rebuilds it lazily, so code should read it through the property.
        ''' </summary>
        Private _CellSet As Cellset
        Private _enmFilter As OLAPConstants.FilterMode
        Private _enmDataSource As Constant.DataSource
        Private _iBarChartRow As ArrayList
        Private _iBarChartCol As ArrayList
        Private _linkedReports As ArrayList
        ''' <summary>
        ''' Members picked in the header area. AddSelectedMember keeps them within one dimension and
        ''' hierarchy, so the context-menu actions can take the dimension from any entry.
        ''' </summary>
        Private _selectedMembers As SelectedMemberList
        ''' <summary>
        ''' Exposed by MembersSelected and emptied by Reset.
        ''' </summary>
        Public _MembersSel As ArrayList
        Private _ColorSelectedMember1, _ColorSelectedMember2, _colorSelectedMemberFG, _ColorAlternate1Color1 As Color
        Private _ColorAlternate1Color2, _ColorAlternate2Color1, _ColorAlternate2Color2 As Color
        Private _ColorAlternate1FGColor, _ColorAlternate2FGColor As Color
        Private _ColorSelection1, _ColorSelection2, _ColorSelectionFG As Color
        Private _ColorMember1, _ColorMember2, _ColorMemberFG As Color
        Private _cmbBarColor1, _cmbBarColor2, _ColorBarFG As Color
        Private _colorDirty As Color
        Private _oHatchBrush As Drawing2D.HatchBrush
        Private _oLinearBrush As Drawing2D.LinearGradientBrush
        Private _Selections As ArrayList
        Public _DirtyDimensions As ArrayList
        Friend _Formulas As ArrayList
        ''' <summary>
        ''' Formula being assembled in the in-grid editor. MouseDown adds a FormulaVariable for each
        ''' member clicked while the editor is open, and _Editor_EndEditing hands the formula to
        ''' frmAddFormula.
        ''' </summary>
        Friend _FormulaEdit As Formula
        Private _formatters As ArrayList
        Friend _ConditionalFormatters As ArrayList
        Private _oldCellRange As CellRange
        Private _newCellRange As CellRange
        Private _bUpdateLinkedReports As Boolean
        Private _selection As CellRange
        ''' <summary>
        ''' Built by ControlHelper.GetContextMenu on the first right-click in a non-sort area and
        ''' reused on later ones.
        ''' </summary>
        Private _ctxMenu As ContextMenu
        Friend _frmCopy As frmCopy
        Private m_oLinearBrush As Drawing2D.LinearGradientBrush

        ''' <summary>
        ''' Declared WithEvents so BeforeOLAPDataChanged and OLAPDataChanged reach the handlers near
        ''' the end of this file. Assigning a new object through the OLAPData property moves those
        ''' handlers to the new object.
        ''' </summary>
        Private WithEvents _olapData As OLAPData
        Friend WithEvents _Editor As GridEditor
        ''' <summary>
        ''' The form fields are WithEvents so each form's Closed handler can set its field back to
        ''' Nothing. ShowFilter, ShowSort, ShowFormatting, DrillThrough and MouseDown test these
        ''' fields to decide whether a form is open.
        ''' </summary>
        Friend WithEvents _frmCellProperties As frmCellProperties
        Friend WithEvents _frmDrillThrough As frmDrillThrough
        Friend WithEvents _frmFilter As frmFilter
        Friend WithEvents _frmFormatting As frmFormatting
        Friend WithEvents _frmSort As frmSort

#End Region

#Region " Context Menu Actions "

        ''' <summary>
        ''' Drills down on the first selected member only, with OLAPData.Expand forced to False for
        ''' that drill. A dirty query or a manual MDX query is dealt with first, as in the other
        ''' context-menu actions.
        ''' </summary>
        <CustomMenuItemAttribute("Drill Down", 0)> _
        Public Sub DrillDown()
            Dim bExpand As Boolean
            Try
                ' Captured before any early exit, so the Finally block, which also runs on the
                ' Exit Sub paths, writes back the Expand value found on entry.
                bExpand = _olapData.Expand
                ' A pending query change means the grid no longer matches OLAPData. The user may
                ' refresh, but the drill is abandoned either way and must be repeated on the new
                ' grid.
                If _olapData.DirtyFlag Then
                    Dim er As DialogResult = MessageBox.Show("You must refresh the spreadsheet before performing the required action." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to refresh the spreadsheet?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If er = DialogResult.Yes Then
                        GetOLAPData()
                    End If
                    Exit Sub
                End If
                ' A hand-written MDX query cannot be drilled. General.ConvertManualQuery decides
                ' whether it may be replaced by a generated query; if so the grid is re-queried
                ' before drilling, otherwise the action ends.
                If _olapData.UserMDX Then
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If
                ' With nothing selected the action does nothing.
                If _selectedMembers.Count <> 0 Then
                    Dim oSelectedMember As SelectedMember = CType(_selectedMembers(0), SelectedMember)
                    bExpand = _olapData.Expand
                    _olapData.Expand = False
                    DrillDown(oSelectedMember.Dimension, oSelectedMember.Hierarchy, oSelectedMember.Caption, oSelectedMember.UniqueName, oSelectedMember.LevelDepth, oSelectedMember.ChildCount)
                End If
            Catch e As Exception
                ' Rethrows with the same message, keeping the original exception as InnerException
                ' for the menu caller.
                Throw New Exception(e.Message, e)
            Finally
                _olapData.Expand = bExpand
            End Try
        End Sub

        <CustomMenuItemAttribute("Drill Up", 1)> _
        Public Sub DrillUp()
            Dim bExpand As Boolean
            Try
                bExpand = _olapData.Expand
                If _olapData.DirtyFlag Then
                    Dim er As DialogResult = MessageBox.Show("You must refresh the spreadsheet before performing the required action." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to refresh the spreadsheet?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If er = DialogResult.Yes Then
                        GetOLAPData()
                    End If
                    Exit Sub
                End If
                If _olapData.UserMDX Then
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If
                If _selectedMembers.Count <> 0 Then
                    Dim oSelectedMember As SelectedMember = CType(_selectedMembers(0), SelectedMember)
                    bExpand = _olapData.Expand
                    _olapData.Expand = False
                    DrillUp(oSelectedMember.Dimension, oSelectedMember.Hierarchy, oSelectedMember.Caption, oSelectedMember.UniqueName, oSelectedMember.LevelDepth)
                End If
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
                _olapData.Expand = bExpand
            End Try
        End Sub

        ''' <summary>
        ''' Drills up every selected member in turn with OLAPData.Expand forced to True. By
        ''' contrast, the Drill Up action uses only the first member with Expand off.
        ''' </summary>
        <CustomMenuItemAttribute("Contract", 2)> _
        Public Sub Contract()
            Dim bExpand As Boolean
            Dim er As DialogResult
            Dim oSelectedMember As SelectedMember
            Try
                bExpand = _olapData.Expand
                If _olapData.DirtyFlag Then
                    er = MessageBox.Show("You must refresh the spreadsheet before performing the required action." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to refresh the spreadsheet?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If er = DialogResult.Yes Then
                        GetOLAPData()
                    End If
                    Exit Sub
                End If
                If _olapData.UserMDX Then
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If
                bExpand = _olapData.Expand
                _olapData.Expand = True
                ' Each DrillUp call re-queries and rebuilds the grid, so n selected members cause
                ' n queries.
                For Each oSelectedMember In _selectedMembers
                    DrillUp(oSelectedMember.Dimension, oSelectedMember.Hierarchy, oSelectedMember.Caption, oSelectedMember.UniqueName, oSelectedMember.LevelDepth)
                Next
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
                _olapData.Expand = bExpand
            End Try
        End Sub

        ''' <summary>
        ''' Drills down every selected member in turn with Expand forced to True. The private
        ''' DrillDown returns at once for members without children.
        ''' </summary>
        <CustomMenuItemAttribute("Expand", 3, True)> _
        Public Sub Expand()
            Dim bExpand As Boolean
            Dim er As DialogResult
            Dim oSelectedMember As SelectedMember
            Try
                bExpand = _olapData.Expand
                If _olapData.DirtyFlag Then
                    er = MessageBox.Show("You must refresh the spreadsheet before performing the required action." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to refresh the spreadsheet?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If er = DialogResult.Yes Then
                        GetOLAPData()
                    End If
                    Exit Sub
                End If
                If _olapData.UserMDX Then
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If
                bExpand = _olapData.Expand
                _olapData.Expand = True
                For Each oSelectedMember In _selectedMembers
                    DrillDown(oSelectedMember.Dimension, oSelectedMember.Hierarchy, oSelectedMember.Caption, oSelectedMember.UniqueName, oSelectedMember.LevelDepth, oSelectedMember.ChildCount)
                Next
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
                _olapData.Expand = bExpand
            End Try
        End Sub

        ''' <summary>
        ''' Replaces the member list of the selected members' dimension with exactly those members,
        ''' clears that dimension's named sets and re-runs the query.
        ''' </summary>
        <CustomMenuItemAttribute("Isolate", 4)> _
        Public Sub Isolate()
            Dim er As DialogResult
            Dim iCount As Integer = 0
            Dim oMDXSet As MDXSet
            Dim oSelectedMember As SelectedMember
            Dim sDimension As String
            Dim oSets As ArrayList
            Dim sHierarchy As String
            Try
                If _olapData.DirtyFlag Then
                    er = MessageBox.Show("You must refresh the spreadsheet before performing the required action." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to refresh the spreadsheet?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If er = DialogResult.Yes Then
                        GetOLAPData()
                    End If
                    Exit Sub
                End If
                If _olapData.UserMDX Then
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If
                oSets = New ArrayList
                For Each oSelectedMember In _selectedMembers
                    ' AddSelectedMember keeps the selection within one dimension, so the first
                    ' member decides which dimension and hierarchy are cleared.
                    If iCount = 0 Then
                        _olapData.ClearDimension(oSelectedMember.Dimension, oSelectedMember.Hierarchy)
                        sDimension = oSelectedMember.Dimension
                        sHierarchy = oSelectedMember.Hierarchy
                    End If
                    ' Members found by unique name in FormulaList or PropertyList are not added as
                    ' member sets.
                    If Not _olapData.FormulaList.ExistsByUniqueName(oSelectedMember.UniqueName) And Not _olapData.PropertyList.ExistsByUniqueName(oSelectedMember.UniqueName) Then
                        oMDXSet = New MDXSet(oSelectedMember.UniqueName, oSelectedMember.UniqueName, OLAPConstants.DrillAction.NoDrill, oSelectedMember.LevelDepth)
                        oSets.Add(oMDXSet)
                    End If
                    iCount += 1
                Next
                ' sDimension stays Nothing when nothing is selected, so named sets are cleared
                ' only after at least one member was visited.
                If Not sDimension Is Nothing Then
                    _olapData.NamedSetList.Clear(sDimension, sHierarchy)
                End If
                ' If every selected member was a formula or property, the dimension has already
                ' been cleared but no sets are added and no query runs.
                If oSets.Count <> 0 Then
                    _olapData.DirtyFlag = True
                    ' oSelectedMember still refers to the last member visited by the loop. Because
                    ' all members share one dimension, its dimension and hierarchy match those of
                    ' the first.
                    _olapData.AddSets(oSelectedMember.Dimension, oSelectedMember.Hierarchy, oSets)
                    GetOLAPData()
                End If
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

        ''' <summary>
        ''' Adds the selected members as except sets of their dimension, so they leave the result
        ''' while other members stay, then re-queries. Unlike Isolate it neither filters out formula
        ''' or property members nor clears named sets.
        ''' </summary>
        <CustomMenuItemAttribute("Eliminate", 5, True)> _
        Public Sub Eliminate()
            Dim er As DialogResult
            Dim iCount As Integer = 0
            Dim oMDXSet As MDXSet
            Dim oSelectedMember As SelectedMember
            Dim sDimension As String
            Dim oSets As ArrayList
            Dim sHierarchy As String
            Try
                If _olapData.DirtyFlag Then
                    er = MessageBox.Show("You must refresh the spreadsheet before performing the required action." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to refresh the spreadsheet?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If er = DialogResult.Yes Then
                        GetOLAPData()
                    End If
                    Exit Sub
                End If
                If _olapData.UserMDX Then
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If
                oSets = New ArrayList
                For Each oSelectedMember In _selectedMembers
                    If iCount = 0 Then
                        sDimension = oSelectedMember.Dimension
                        sHierarchy = oSelectedMember.Hierarchy
                    End If
                    oMDXSet = New MDXSet(oSelectedMember.UniqueName, oSelectedMember.UniqueName, OLAPConstants.DrillAction.NoDrill, oSelectedMember.LevelDepth)
                    oSets.Add(oMDXSet)
                    iCount += 1
                Next
                If oSets.Count <> 0 Then
                    _olapData.DirtyFlag = True
                    _olapData.AddExceptSets(oSelectedMember.Dimension, oSelectedMember.Hierarchy, oSets)
                    GetOLAPData()
                End If
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

        ''' <summary>
        ''' Runs the current query and rebuilds the grid. At least one dimension must exist in each
        ''' of the Row and Col groups (CanGetData), and the result must have two non-empty axes.
        ''' Otherwise the grid is hidden and the parent OLAPDataContainer shows a message.
        ''' </summary>
        <CustomMenuItemAttribute("Retrieve Data", 6, True)> _
        Public Sub GetOLAPData()
            Try
                If CanGetData() Then
                    RaiseEvent BeforeDataRetrieved(Me, New EventArgs)
                    _info.Text = "Retrieving data..."
                    _info.Visible = True
                    _info.Refresh()
                    ' SelectedMember entries store grid rows and columns of the old layout, so
                    ' they are cleared before the grid is rebuilt.
                    _selectedMembers.Clear(Me)
                    Dim oCellSet As Cellset = MDXBuilder.GETOLAPData(OLAPData, False)
                    ' The cellset is stored before it is checked, so CellSet holds even an empty
                    ' or one-axis result.
                    CellSet = oCellSet
                    ' Only a two-axis result can be shown as rows and columns. Any other count
                    ' hides the grid with a non-error message.
                    If oCellSet.Axes.Count <> 2 Then
                        Me.Visible = False
                        _bDataFetched = False
                        CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"
                        CType(Me.Parent, OLAPDataContainer).IsError = False
                        Exit Sub
                    End If
                    If oCellSet.Axes(0).Positions.Count = 0 Or oCellSet.Axes(1).Positions.Count = 0 Then
                        Me.Visible = False
                        _bDataFetched = False
                        CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"
                        CType(Me.Parent, OLAPDataContainer).IsError = False
                        Exit Sub
                    End If
                    Me.Visible = True
                    ' DirtyFlag must be cleared before DisplayData. DisplayData reads the cellset
                    ' through the CellSet getter, which, while the query is dirty, would replace
                    ' it with one built from _olapDataOld.
                    _olapData.DirtyFlag = False
                    DisplayData(oCellSet)
                    DataFetched = True
                Else
                    Me.Visible = False
                    _bDataFetched = False
                    CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"
                End If
                CType(Me.Parent, OLAPDataContainer).IsError = False
            Catch e As Exception
                Me.Visible = False
                CType(Me.Parent, OLAPDataContainer).IsError = True
                CType(Me.Parent, OLAPDataContainer).Message = e.GetBaseException().Message
                _CellSet = Nothing
                _bDataFetched = False
            Finally
                _info.Visible = False
                ' The info label is hidden and the control repainted on every path, including the
                ' early exits.
                MyBase.Invalidate()
            End Try
        End Sub

        Public Property UpdateLinkedReports() As Boolean
            Get
                Return _bUpdateLinkedReports
            End Get
            Set(ByVal Value As Boolean)
                _bUpdateLinkedReports = Value
            End Set
        End Property

        ''' <summary>
        ''' Copies the current selection as the grid's Clip text. SetCellValues stores values in the
        ''' data cells, so copied data cells carry numbers alongside the header captions.
        ''' </summary>
        <CustomMenuItemAttribute("Copy", 7)> _
        Public Sub Copy()
            Try
                Clipboard.SetDataObject(MyBase.Clip)
            Catch e As Exception
                ClientHelper.HandleException(e)
            End Try
        End Sub

        ''' <summary>
        ''' Queues numbers from clipboard text as writeback values, starting at the current cell.
        ''' Writeback mode is required and may be switched on from here.
        ''' </summary>
        <CustomMenuItemAttribute("Paste", 8, True)> _
        Public Sub Paste()
            Dim sCells() As String
            Dim oDataObject As IDataObject
            Dim er As DialogResult
            Dim iCol, iRow As Integer
            Dim sLines() As String
            Dim sLine, sText, sCell As String
            Dim dValue As Double
            Try
                oDataObject = Clipboard.GetDataObject()
                ' BeginWriteback may be declined or fail inside. Either way _bBeginWriteback stays
                ' False and the paste ends.
                If Not _bBeginWriteback Then
                    er = MessageBox.Show("You cannot paste data now since you have not enabled write-back." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to enable write-back?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If er = DialogResult.Yes Then
                        BeginWriteback()
                        If Not _bBeginWriteback Then
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End If
                If oDataObject.GetDataPresent(DataFormats.Text) Then
                    iRow = MyBase.Row
                    iCol = MyBase.Col
                    sText = CStr(oDataObject.GetData(DataFormats.Text))
                    MyBase.Select(MyBase.Row, MyBase.Col, MyBase.Rows.Count - 1, MyBase.Cols.Count - 1, False)
                    ' Lines are split on CR only, so with CRLF text every later line starts with
                    ' an LF. That LF stays in the line's first cell, and IsNumberValid decides
                    ' whether the cell is accepted.
                    sLines = sText.Split(ControlChars.Cr)
                    ' Example: pasting "1<TAB>x<TAB>3" at cell (5,2) queues 1 at (5,2) and 3 at
                    ' (5,4). The non-number x is skipped but still moves the column on, and the
                    ' next line starts again at column 2 of row 6.
                    For Each sLine In sLines
                        sCells = sLine.Split(ControlChars.Tab)
                        For Each sCell In sCells
                            If ClientHelper.IsNumberValid(NumberStyles.Float, sCell, dValue) Then
                                _writebackValue.Add(iRow, iCol, dValue)
                            End If
                            iCol += 1
                        Next
                        iCol = MyBase.Col
                        iRow += 1
                    Next
                    ' The selection shrinks back to the anchor cell and the grid repaints.
                    MyBase.Select(MyBase.Row, MyBase.Col)
                    Me.Refresh()
                End If
            Catch e As Exception
                ClientHelper.HandleException(e)
            End Try
        End Sub

        ''' <summary>
        ''' Switches the grid into writeback mode. A manual query must first be converted, and a
        ''' dirty query re-run, so queued cells refer to the query the grid shows.
        ''' </summary>
        <CustomMenuItemAttribute("Begin Writeback", 9)> _
        Public Sub BeginWriteback()
            Try
                If _olapData.UserMDX Then
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If
                ' Unlike the drill actions, answering Yes here refreshes and then carries on into
                ' writeback. No leaves writeback off.
                If _olapData.DirtyFlag Then
                    Dim er As DialogResult = MessageBox.Show("Report is not updated." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to update report?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If er = DialogResult.No Then
                        Exit Sub
                    End If
                    GetOLAPData()
                End If
                _bBeginWriteback = True
                ' Any stale queue is dropped before editing is allowed.
                _writebackValue.Clear()
                Me.AllowEditing = True
                Me.Refresh()
            Catch e As Exception
                ClientHelper.HandleException(e)
            End Try
        End Sub

        ''' <summary>
        ''' Sends the queued values through EndWriteback(True). The queue is cleared again in
        ''' Finally even when writing throws.
        ''' </summary>
        <CustomMenuItemAttribute("Commit Writeback", 10)> _
        Public Sub CommitWriteback()
            Try
                EndWriteback(True)
            Catch e As Exception
                ClientHelper.HandleException(e)
            Finally
                _writebackValue.Clear()
            End Try
        End Sub

        ''' <summary>
        ''' Cancel Writeback menu action. It calls EndWriteback(False), so queued values are
        ''' discarded without being written.
        ''' </summary>
        <CustomMenuItemAttribute("Cancel Writeback", 11)> _
        Public Sub EndWritebackInternal()
            Try
                EndWriteback(False)
            Catch e As Exception
                ClientHelper.HandleException(e)
            Finally
                _writebackValue.Clear()
            End Try
        End Sub

        ''' <summary>
        ''' Removes any queued writeback value in each cell of the selection and repaints the
        ''' selection. Cells without a queued value are passed to RemoveWriteback as well.
        ''' </summary>
        <CustomMenuItemAttribute("Revert To Original Value", 12, True)> _
        Public Sub RevertToOriginalValue()
            Dim iCol, iRow As Integer
            Try
                For iRow = Me.Selection.r1 To Me.Selection.r2
                    For iCol = Me.Selection.c1 To Me.Selection.c2
                        _writebackValue.RemoveWriteback(iRow, iCol)
                    Next
                Next
                Invalidate(Me.Selection)
            Catch e As Exception
                ClientHelper.HandleException(e)
            End Try
        End Sub

        ''' <summary>
        ''' Leaves writeback mode, writing the queue when writeback is True or discarding it
        ''' otherwise. The grid is re-queried in both cases and editing is switched off in Finally.
        ''' </summary>
        Public Sub EndWriteback(ByVal writeback As Boolean)
            Try
                ' The flag is cleared first, so AfterEdit and Paste stop queuing even if writing
                ' or re-querying throws.
                _bBeginWriteback = False
                If writeback Then
                    Me.Cursor = Cursors.WaitCursor
                    ' WritebackValueList.Writeback receives the grid itself. The queue is cleared
                    ' in Finally whatever happens.
                    _writebackValue.Writeback(Me)
                    Me.Refresh()
                Else
                    _writebackValue.Clear()
                    Me.Refresh()
                End If
                ' Both branches re-query, so written values are read back from the data source and
                ' discarded ones vanish. Reset therefore also runs a query through this call.
                GetOLAPData()
            Catch e As Exception
                ClientHelper.HandleException(e)
            Finally
                _writebackValue.Clear()
                Me.AllowEditing = False
                Me.Cursor = Cursors.Default
            End Try
        End Sub

#End Region

#Region " Get Is Begin Writeback "

        Public ReadOnly Property GetBeginWriteback() As Boolean
            Get
                Return _bBeginWriteback
            End Get
        End Property

#End Region

#Region " Drill Up / Drill Down "

        ''' <summary>
        ''' Drills into one member and rebuilds the grid from a fresh cellset without GetOLAPData,
        ''' so BeforeDataRetrieved is not raised and the info label is not shown. A member with zero
        ''' children returns at once.
        ''' </summary>
        Private Sub DrillDown(ByVal dimension As String, ByVal hierarchy As String, ByVal caption As String, ByVal uniquename As String, ByVal levelDepth As Integer, ByVal childCount As Integer)
            Try
                If childCount = 0 Then Return

                ' Stored column widths are dropped through Remove(True) and _bOverrideColWidth is
                ' set before the layout changes.
                Me._bOverrideColWidth = True
                Me._colWidths.Remove(True)

                ' DirtyFlag is set before OLAPData.DrillDown. If that call raises
                ' BeforeOLAPDataChanged, the handler here skips a new _olapDataOld snapshot, and
                ' the OLAPDataChanged handler skips its repaint.
                Me._olapData.DirtyFlag = True

                Me._olapData.DrillDown(dimension, hierarchy, uniquename, levelDepth)
                ' A Nothing cellset leaves the grid as it was. Errors are rethrown after the
                ' Finally repaint.
                Dim cellset As Cellset = MDXBuilder.GETOLAPData(Me._olapData, False)
                If Not cellset Is Nothing Then
                    Me.DisplayData(cellset)
                End If

            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
                Me.Invalidate()
            End Try
        End Sub

        ''' <summary>
        ''' Same steps as the private DrillDown, but it calls OLAPData.DrillUp and has no
        ''' child-count test.
        ''' </summary>
        Private Sub DrillUp(ByVal dimension As String, ByVal hierarchy As String, ByVal caption As String, ByVal uniqueName As String, ByVal levelDepth As Integer)
            Try
                Me._colWidths.Remove(True)
                Me._bOverrideColWidth = True

                Me._olapData.DirtyFlag = True

                Me._olapData.DrillUp(dimension, hierarchy, uniqueName, levelDepth)
                Dim cellset As Cellset = MDXBuilder.GETOLAPData(Me._olapData, False)
                If Not cellset Is Nothing Then
                    Me.DisplayData(cellset)
                End If

            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
                Me.Invalidate()
            End Try
        End Sub
#End Region

#Region " Drill Type "
        Public ReadOnly Property DrillType() As OLAPConstants.DrillAction
            Get
                Return _enmDrillAction
            End Get
        End Property

        ''' <summary>
        ''' The grid itself is the selected item handed to IOLAPDataConsumer callers.
        ''' </summary>
        Public ReadOnly Property SelectedItem() As Object Implements IOLAPDataConsumer.SelectedItem
            Get
                Return Me
            End Get
        End Property
#End Region

#Region " Click Properties "

        Public ReadOnly Property ClickedRow() As Integer
            Get
                Return _iClickedRow
            End Get
        End Property

        Public ReadOnly Property ClickedCol() As Integer
            Get
                Return _iClickedCol
            End Get
        End Property
#End Region

#Region " ConditionalColoring "

        ''' <summary>
        ''' Shares _slider with the Slider property, so setting either changes both.
        ''' </summary>
        Public Property ConditionalColorer() As IConditionalColoring
            Get
                Return _slider
            End Get
            Set(ByVal Value As IConditionalColoring)
                _slider = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' First of several colour properties that simply read or write one field, each marked with
        ''' SaveAttribute under the name it gives. SetDefaultFormatting writes most of these fields
        ''' directly, bypassing the setters.
        ''' </summary>
        <SaveAttribute("ColorSelectedMemberFG", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorSelectedMemberFG() As Color
            Get
                Try
                    Return _colorSelectedMemberFG
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _colorSelectedMemberFG = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorSelectionFG", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorSelectionFG() As Color
            Get
                Try
                    Return _ColorSelectionFG
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorSelectionFG = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorBarFG", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorBarFG() As Color
            Get
                Try
                    Return _ColorBarFG
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorBarFG = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorMemberFG", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorMemberFG() As Color
            Get
                Try
                    Return _ColorMemberFG
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorMemberFG = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

#Region " FontChanges "

        ''' <summary>
        ''' Font objects are immutable. Each of these setters therefore creates a new Font that
        ''' keeps the other two of name, size and style.
        ''' </summary>
        <SaveAttribute("FontName", True, SaveAttribute.ElementType.Node)> _
        Public Property FontName() As String
            Get
                Return Me.Font.Name
            End Get
            Set(ByVal Value As String)
                Me.Font = New Drawing.Font(Value, Me.Font.Size, Me.Font.Style)
            End Set
        End Property

        <SaveAttribute("FontSize", True, SaveAttribute.ElementType.Node)> _
        Public Property FontSize() As Single
            Get
                Return Me.Font.Size
            End Get
            Set(ByVal Value As Single)
                Me.Font = New Drawing.Font(Me.Font.Name, Value, Me.Font.Style)
            End Set
        End Property

        <SaveAttribute("FontStyle", True, SaveAttribute.ElementType.Node)> _
        Public Property FontStyle() As String
            Get
                Return Me.Font.Style.ToString
            End Get
            Set(ByVal Value As String)
                ' Value must be a FontStyle name or a comma-separated list of names such as "Bold,
                ' Italic", which parses to both flags. Enum.Parse throws ArgumentException for
                ' anything else.
                Me.Font = New Drawing.Font(Me.Font.Name, Me.Font.Size, CType([Enum].Parse(GetType(System.Drawing.FontStyle), Value), System.Drawing.FontStyle))
            End Set
        End Property

#End Region

        <SaveAttribute("ColorUnevenRows", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorUnevenRows() As Boolean
            Get
                Try
                    Return _bColorUnEvenRows
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Boolean)
                Try
                    _bColorUnEvenRows = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorMember1", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorMember1() As Color
            Get
                Try
                    Return _ColorMember1
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorMember1 = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorMember2", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorMember2() As Color
            Get
                Try
                    Return _ColorMember2
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorMember2 = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

#Region " Save to Image "

        ''' <summary>
        ''' Renders the grid with CreateImage and saves it to the given path. The Using block
        ''' disposes the image even if Save throws.
        ''' </summary>
        Public Sub SaveAsImage(ByVal file As String)
            Try
                Using image As Image = Me.CreateImage()
                    image.Save(file)
                End Using
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

#End Region

        <SaveAttribute("ColorBar1", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorBar1() As Color
            Get
                Try
                    Return _cmbBarColor1
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _cmbBarColor1 = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorBar2", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorBar2() As Color
            Get
                Try
                    Return _cmbBarColor2
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _cmbBarColor2 = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorSelection1", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorSelection1() As Color
            Get
                Try
                    Return _ColorSelection1
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorSelection1 = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorSelection2", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorSelection2() As Color
            Get
                Try
                    Return _ColorSelection2
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorSelection2 = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

#Region " MembersSelected "

        ''' <summary>
        ''' Returns the live list, not a copy, so callers see and cause later changes.
        ''' </summary>
        <ObjectiveAttribute("Get members selected by user")> _
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        <System.ComponentModel.BrowsableAttribute(False)> _
        Public ReadOnly Property MembersSelected() As ArrayList
            Get
                Try
                    Return _MembersSel
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
        End Property

#End Region

        <SaveAttribute("ColorAlternate1FG", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorAlternate1FG() As Color
            Get
                Try
                    Return _ColorAlternate1FGColor
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorAlternate1FGColor = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorAlternate2FG", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorAlternate2FG() As Color
            Get
                Try
                    Return _ColorAlternate2FGColor
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorAlternate2FGColor = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

#Region " GridProperties "

        ''' <summary>
        ''' DisplayData sets this back to False after each full layout.
        ''' </summary>
        Public Property RefreshGrid() As Boolean
            Get
                Try
                    Return _bRefreshGrid
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Boolean)
                Try
                    _bRefreshGrid = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property
#End Region

        <SaveAttribute("ColorSelectedMember1", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorSelectedMember1() As Color
            Get
                Try
                    Return _ColorSelectedMember1
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorSelectedMember1 = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorSelectedMember2", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorSelectedMember2() As Color
            Get
                Try
                    Return _ColorSelectedMember2
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorSelectedMember2 = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorAlternate1Color1", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorAlternate1Color1() As Color
            Get
                Try
                    Return _ColorAlternate1Color1
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorAlternate1Color1 = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorAlternate1Color2", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorAlternate1Color2() As Color
            Get
                Try
                    Return _ColorAlternate1Color2
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorAlternate1Color2 = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorAlternate2Color1", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorAlternate2Color1() As Color
            Get
                Try
                    Return _ColorAlternate2Color1
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorAlternate2Color1 = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        <SaveAttribute("ColorAlternate2Color2", True, SaveAttribute.ElementType.Node)> _
        Public Property ColorAlternate2Color2() As Color
            Get
                Try
                    Return _ColorAlternate2Color2
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Color)
                Try
                    _ColorAlternate2Color2 = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Live list of user column widths, also changed by drilling and ResetColumnWidths.
        ''' </summary>
        Public ReadOnly Property ColWidthList() As ColWidthList
            Get
                Return _colWidths
            End Get
        End Property

        ''' <summary>
        ''' Lazily loaded cellset that matches the grid's layout. Reads may run a query: after the
        ''' cleanup timer has released the cellset, or the first time it is read while the query is
        ''' dirty.
        ''' </summary>
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        <ObjectiveAttribute("Get and set the cellset which is held in memory once it is retrieved")> _
        <System.ComponentModel.BrowsableAttribute(False)> _
        Public Property CellSet() As Cellset
            Get
                Try
                    ' While dirty, the grid still shows the layout of the last executed query. The
                    ' cellset is therefore built from _olapDataOld, so GetMember and other lookups
                    ' keep matching the header cells.
                    If OLAPData.DirtyFlag Then
                        ' The first read in a dirty period always replaces _CellSet, which until
                        ' then belongs to the clean query. Later reads reload only when the
                        ' cleanup timer has dropped it.
                        If Not _bDataRetrievedFromOld Then
                            _CellSet = MDXBuilder.GETOLAPData(_olapDataOld, True)
                            _bDataRetrievedFromOld = True
                        ElseIf _CellSet Is Nothing Then
                            _CellSet = MDXBuilder.GETOLAPData(_olapDataOld, True)
                            _bDataRetrievedFromOld = True
                        End If
                    Else
                        ' Clean state: reuse the stored cellset, or rebuild it from the current
                        ' query after the cleanup timer has dropped it. The old-snapshot flag is
                        ' reset for the next dirty period.
                        If _CellSet Is Nothing Then
                            _CellSet = MDXBuilder.GETOLAPData(Me._olapData, True)
                        End If
                        _bDataRetrievedFromOld = False
                    End If
                    Return _CellSet
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Cellset)
                ' Stores without checking. GetOLAPData and DisplayData assign the cellset before
                ' testing its axes.
                Try
                    _CellSet = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        Public Property OLAPData() As OLAPData Implements IOLAPDataConsumer.OLAPData
            Get
                Return _olapData
            End Get
            Set(ByVal Value As OLAPData)
                _olapData = Value
            End Set
        End Property

#Region " Initialize Components "

        ''' <summary>
        ''' InitializeComponent must run first, because Initialize reads imgList and starts
        ''' tmrCleanup, which are created there. AfterEdit is attached with AddHandler rather than a
        ''' Handles clause.
        ''' </summary>
        <ObjectiveAttribute("Constructor")> _
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        Public Sub New()
            MyBase.New()
            Try
                InitializeComponent()
                Initialize()
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
            End Try
            AddHandler MyBase.AfterEdit, AddressOf OLAPGrid_AfterEdit
        End Sub
#End Region

        Public Property DrawFormulaText() As Boolean
            Get
                Return _bDrawFormulaText
            End Get
            Set(ByVal Value As Boolean)
                _bDrawFormulaText = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds the empty grid. It has no rows or columns, editing stays off until
        ''' BeginWriteback, merging applies to fixed cells only, sorting is off, cells are
        ''' owner-drawn, selection is a cell range, and column widths range from 80 to 300. All
        ''' lists and helper objects are created here, and the cleanup timer starts.
        ''' </summary>
        Private Sub Initialize()
            Try
                CreateImageCache()
                _bDrawFromSlider = False
                _bBeginWriteback = False
                _bDataRetrievedFromOld = False
                _bOverrideColWidth = False
                tmrCleanup.Start()
                _bMouseDown = False
                _bDrawFormulaText = True
                _bUpdateLinkedReports = True
                _linkedReports = New ArrayList
                _selectedMembers = New SelectedMemberList
                _colWidths = New ColWidthList
                _writebackValue = New WritebackValueList
                ' The formula editor is bound to this grid. MouseDown and _Editor_EndEditing react
                ' to its state.
                _Editor = New GridEditor(Me)
                _formatters = New ArrayList
                _info = New Information("No data to display.")
                ' The info label is a child control of the grid, which lets OLAPGrid_Resize centre
                ' it over the grid area.
                Me.Controls.Add(_info)

                Me.AllowEditing = False
                Me.Cols.Fixed = 0
                Me.Cols.Count = 0
                Me.Rows.Count = 0
                Me.Rows.Fixed = 0
                Me.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
                Me.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                Me.AllowDrop = True
                Me.DropMode = CType(2, C1.Win.C1FlexGrid.DropModeEnum)
                Me.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
                Me.Cols.DefaultSize = 80
                Me.Cols.MinSize = 80
                Me.Cols.MaxSize = 300
                _bDrawBarChart = False
                _enmFilter = OLAPConstants.FilterMode.None
                Me.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
                Me.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.CellRange
                _bCanFinishEditing = False
                _bRefreshGrid = False
                Me.ScrollTrack = False
                Me.ScrollTips = True
                _bCtrlPressed = False
                _bColorUnEvenRows = False
                _MembersSel = New ArrayList
                Me.DragMode = CType(2, C1.Win.C1FlexGrid.DragModeEnum)
                _DirtyDimensions = New ArrayList()
                _bUserMDX = False
                _bDataFetched = False
                _bKeepExpandedMembers = True
                _iTtpCol = -1
                _iTtpRow = -1
                _bShiftPressed = False
                _bDrillAllowed = True
                _bDrilling = True
                _Selections = New ArrayList()
                _bShowOnlyLastDimension = False
                SetDefaultFormatting()
                _ConditionalFormatters = New ArrayList
                _Formulas = New ArrayList
                Me.AutoResize = True
                Me.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
                Me.Font = New Drawing.Font("Arial", 8)
                _iBarChartRow = New ArrayList()
                _iBarChartCol = New ArrayList()
                _iCenterPoint = 20

            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

        ''' <summary>
        ''' Brings the control back to the state Initialize leaves, emptying existing lists in place
        ''' instead of creating new ones. Through EndWriteback(False) it also calls GetOLAPData.
        ''' </summary>
        Public Sub Reset()
            Try
                _bDrawFromSlider = False
                _bBeginWriteback = False
                _bDataRetrievedFromOld = False
                _bdrawPercentageFigures = False
                _bMouseDown = False
                _bUpdateLinkedReports = True
                _linkedReports.Clear()
                _selectedMembers.Clear()
                _colWidths.Clear()
                _writebackValue.Clear()
                ' Writeback is ended before editing is switched off below. EndWriteback also
                ' clears the queue and re-queries.
                EndWriteback(False)
                _formatters.Clear()

                Me.AllowEditing = False
                Me.Cols.Fixed = 0
                Me.Cols.Count = 0
                Me.Rows.Count = 0
                Me.Rows.Fixed = 0
                Me.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
                Me.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                Me.AllowDrop = True
                Me.DropMode = CType(2, C1.Win.C1FlexGrid.DropModeEnum)
                Me.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
                Me.Cols.DefaultSize = 80
                Me.Cols.MinSize = 80
                Me.Cols.MaxSize = 300
                _bDrawBarChart = False
                _enmFilter = OLAPConstants.FilterMode.None
                Me.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
                Me.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.CellRange
                _bCanFinishEditing = False
                _bRefreshGrid = False
                Me.ScrollTrack = False
                Me.ScrollTips = True
                _bCtrlPressed = False
                _bColorUnEvenRows = False
                _MembersSel.Clear()
                Me.DragMode = CType(2, C1.Win.C1FlexGrid.DragModeEnum)
                _DirtyDimensions = New ArrayList()
                _bUserMDX = False
                _bDataFetched = False
                _bKeepExpandedMembers = True
                _iTtpCol = -1
                _iTtpRow = -1
                _bShiftPressed = False
                _bDrillAllowed = True
                _bDrilling = True
                _Selections.Clear()
                _bShowOnlyLastDimension = False
                SetDefaultFormatting()
                _ConditionalFormatters.Clear()
                _Formulas.Clear()
                Me.AutoResize = True
                Me.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
                Me.Font = New Drawing.Font("Arial", 8)
                _iBarChartRow = New ArrayList()
                _iBarChartCol = New ArrayList()
                _iCenterPoint = 20
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

        ''' <summary>
        ''' Restores the default colours, turns off uneven-row colouring and resets the font to
        ''' Arial 8. Initialize and Reset both call it, and it can be called at any time.
        ''' </summary>
        Public Sub SetDefaultFormatting()
            Try
                _ColorAlternate1Color1 = Color.LightGray
                _ColorAlternate1Color2 = Color.White
                _ColorAlternate1FGColor = Color.Black

                _ColorAlternate2Color1 = Color.LightGray
                _ColorAlternate2Color2 = Color.White
                _ColorAlternate2FGColor = Color.Black

                _ColorSelection1 = Color.SteelBlue
                _ColorSelection2 = Color.SteelBlue
                _ColorSelectionFG = Color.White

                _colorSelectedMemberFG = Color.Black

                _ColorMember1 = Color.Gainsboro
                _ColorMember2 = Color.Gainsboro
                _ColorMemberFG = Color.Black

                _ColorSelectedMember1 = Color.LightSteelBlue
                _ColorSelectedMember2 = Color.LightSteelBlue
                _colorSelectedMemberFG = Color.Black

                ' The bar colours go through their properties; every other colour is written
                ' straight to its field.
                ColorBar1 = Color.LightGray
                ColorBar2 = Color.LightGray
                ColorBarFG = Color.White

                _colorDirty = SystemColors.InactiveCaption
                _bColorUnEvenRows = False

                Me.Font = New Drawing.Font("Arial", 8)
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

        Public Property DrillAllowed() As Boolean
            Get
                Try
                    Return _bDrillAllowed
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Boolean)
                Try
                    Try
                        _bDrillAllowed = Value
                    Catch e As Exception
                        Throw New Exception(e.Message, e)
                    End Try
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Returns the live list of linked reports, which Reset empties.
        ''' </summary>
        Public Function LinkedReports() As ArrayList
            Return _linkedReports
        End Function

#Region " Get Set "

        ''' <summary>
        ''' Searches one axis for a position whose innermost header member has the given unique
        ''' name, and reports its cell through Row and Col. On axis 0 it checks member Cols.Fixed-1
        ''' and reports row i+Rows.Fixed. On axis 1 it checks member Rows.Fixed-2 and reports column
        ''' i+Cols.Fixed. Without a match, Row and Col keep the caller's values. Example: with
        ''' Rows.Fixed 3 and Cols.Fixed 2, a match at axis 0 position 4 gives Row 7, Col 1.
        ''' </summary>
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        <ObjectiveAttribute("Get a specific member in cellset")> _
        Private Function GetMember(ByVal UniqueName As String, ByVal Axis As Short, ByRef Row As Integer, ByRef Col As Integer) As Member
            Try
                Try
                    Dim i As Integer = 0
                    Dim oMember As Member
                    Dim oPosition As Position
                    If Axis = 0 Then
                        For Each oPosition In CellSet.Axes(Axis).Positions
                            oMember = oPosition.Members(Me.Cols.Fixed - 1)
                            If oMember.UniqueName = UniqueName Then
                                Row = i + Me.Rows.Fixed
                                Col = Me.Cols.Fixed - 1
                                Exit For
                            End If
                            i += 1
                        Next
                    ElseIf Axis = 1 Then
                        For Each oPosition In CellSet.Axes(Axis).Positions
                            oMember = oPosition.Members(Me.Rows.Fixed - 2)
                            If oMember.UniqueName = UniqueName Then
                                Row = Me.Rows.Fixed - 1
                                Col = i + Me.Cols.Fixed
                                Exit For
                            End If
                            i += 1
                        Next
                    End If
                    Return oMember
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                End Try
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
            End Try
        End Function

        ''' <summary>
        ''' Maps a header cell to a dimension name. Row-header column c gives the Col-type dimension
        ''' with index c; column-header row r (r at least 1) gives the Row-type dimension with index
        ''' r-1. Data cells, row 0 and the top-left block return an empty string. Example: with
        ''' Rows.Fixed 3, cell (2,5) gives Row-type index 1.
        ''' </summary>
        Public Function GetDimension(ByVal row As Integer, ByVal col As Integer)
            Dim oDimension As DimensionContainer
            Dim sDimension As String = String.Empty
            Try
                If col < Me.Cols.Fixed And col >= 0 And row >= Me.Rows.Fixed Then
                    oDimension = _olapData.DimensionList.GetDimension(col, DimensionContainer.DimensionType.Col)
                    If Not oDimension Is Nothing Then
                        sDimension = oDimension.Dimension
                    End If
                ElseIf col >= Me.Cols.Fixed And row < Me.Rows.Fixed And row > 0 Then
                    oDimension = _olapData.DimensionList.GetDimension(row - 1, DimensionContainer.DimensionType.Row)
                    If Not oDimension Is Nothing Then
                        sDimension = oDimension.Dimension
                    End If
                End If
                Return sDimension
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
            End Try
        End Function

        ''' <summary>
        ''' Same cell-to-dimension mapping as GetDimension, returning the hierarchy name instead.
        ''' </summary>
        Public Function GetHierarchy(ByVal row As Integer, ByVal col As Integer)
            Dim oDimension As DimensionContainer
            Dim sHierarchy As String = String.Empty
            Try
                If col < Me.Cols.Fixed And col >= 0 And row >= Me.Rows.Fixed Then
                    oDimension = _olapData.DimensionList.GetDimension(col, DimensionContainer.DimensionType.Col)
                    If Not oDimension Is Nothing Then
                        sHierarchy = oDimension.Hierarchy
                    End If
                ElseIf col >= Me.Cols.Fixed And row < Me.Rows.Fixed And row > 0 Then
                    oDimension = _olapData.DimensionList.GetDimension(row - 1, DimensionContainer.DimensionType.Row)
                    If Not oDimension Is Nothing Then
                        sHierarchy = oDimension.Hierarchy
                    End If
                End If
                Return sHierarchy
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
            End Try
        End Function

        ''' <summary>
        ''' Maps a header cell to its cellset member, or returns Nothing for data cells, row 0 and
        ''' the top-left block. Row-header cell (r,c) is member c of axis 0 position r-Rows.Fixed.
        ''' Column-header cell (r,c) is member r-1 of axis 1 position c-Cols.Fixed. Example: with
        ''' Rows.Fixed 3 and Cols.Fixed 2, cell (5,1) is member 1 of row position 2, and cell (2,4)
        ''' is member 1 of column position 2.
        ''' </summary>
        <ObjectiveAttribute("Get member in cellset")> _
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        Public Function GetMember(ByVal iRow As Integer, ByVal iCol As Integer) As Member
            Try
                Dim check As Boolean = False
                Dim oMember As Member
                Try
                    If iCol < Me.Cols.Fixed And iCol >= 0 And iRow >= Me.Rows.Fixed Then
                        check = True
                        oMember = Me.CellSet.Axes(0).Positions(iRow - Me.Rows.Fixed).Members(iCol)
                    ElseIf iCol >= Me.Cols.Fixed And iRow < Me.Rows.Fixed And iRow > 0 Then
                        check = True
                        oMember = Me.CellSet.Axes(1).Positions(iCol - Me.Cols.Fixed).Members(iRow - 1)
                    End If

                    If check Then
                        Return oMember
                    End If

                    Return Nothing
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                End Try
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally

            End Try
        End Function

        Public Property OLAPDataOld() As OLAPData
            Get
                Return _olapDataOld
            End Get
            Set(ByVal Value As OLAPData)
                _olapDataOld = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds a copy of the query limited to the members under the current selection, with
        ''' named sets removed. The selection must lie in the data area, because GetMember returns
        ''' Nothing for the header lookups otherwise and the loop fails on Caption.
        ''' </summary>
        Public Function GetOLAPDataFromSelection() As OLAPData Implements IOLAPDataConsumer.GetOLAPDataFromSelection
            Dim oColDimension, oRowDimension As DimensionContainer
            Dim oDimensions As ArrayList
            Try
                Dim iCol, iLevelDepth, iRow As Integer
                Dim oMDXSet As MDXSet
                Dim oOLAPData As OLAPData
                Dim oMember As Member
                Dim sCaption, sUniqueName As String
                Try
                    ' The cleanup timer is stopped while the cellset is read and restarted in the
                    ' outer Finally, even on failure.
                    tmrCleanup.Stop()
                    ' Works on a copy, so the displayed query and its dirty state stay untouched.
                    oOLAPData = OLAPData.GetOLAPDataCopy()
                    oOLAPData.NamedSetList.Clear()
                    oDimensions = oOLAPData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Col)
                    For Each oColDimension In oDimensions
                        ' Each Col-type dimension receives exactly the members shown in its header
                        ' column across the selected rows, in row order.
                        oColDimension.MDXList.Clear()
                        For iRow = Me.Selection.r1 To Me.Selection.r2
                            oMember = GetMember(iRow, oColDimension.Index)
                            sCaption = oMember.Caption
                            sUniqueName = oMember.UniqueName
                            iLevelDepth = oMember.LevelDepth
                            oMDXSet = New MDXSet(sUniqueName, sUniqueName, OLAPConstants.DrillAction.NoDrill, iLevelDepth)
                            ' Rows that repeat a member add it once. Example: selected rows 4 to 6
                            ' showing members A, A, B give the list A, B. Formula and property
                            ' members, and the literal [Measures].[Ratio], are skipped.
                            If Not oColDimension.MDXList.ExistsSet(oMDXSet.MDX) And Not oOLAPData.FormulaList.ExistsByUniqueName(oMDXSet.MDX) And Not oOLAPData.PropertyList.ExistsByUniqueName(oMDXSet.MDX) And Not oMDXSet.MDX = "[Measures].[Ratio]" Then
                                oColDimension.MDXList.Add(oMDXSet)
                            End If
                        Next
                    Next
                    oDimensions = oOLAPData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Row)
                    For Each oRowDimension In oDimensions
                        oRowDimension.MDXList.Clear()
                        For iCol = Me.Selection.c1 To Me.Selection.c2
                            ' The Row-type dimension with Index k is shown in header row k+1,
                            ' because row 0 holds the formula prompt.
                            oMember = GetMember(oRowDimension.Index + 1, iCol)
                            sCaption = oMember.Caption
                            sUniqueName = oMember.UniqueName
                            iLevelDepth = oMember.LevelDepth
                            oMDXSet = New MDXSet(sUniqueName, sUniqueName, OLAPConstants.DrillAction.NoDrill, iLevelDepth)
                            If Not oRowDimension.MDXList.ExistsSet(oMDXSet.MDX) And Not oOLAPData.FormulaList.ExistsByUniqueName(oMDXSet.MDX) And Not oOLAPData.PropertyList.ExistsByUniqueName(oMDXSet.MDX) And Not oMDXSet.MDX = "[Measures].[Ratio]" Then
                                oRowDimension.MDXList.Add(oMDXSet)
                            End If
                        Next
                    Next
                    Return oOLAPData
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                End Try
            Finally
                tmrCleanup.Start()
            End Try
        End Function

#End Region

#Region " Populate Methods "

        ''' <summary>
        ''' Fills the headers and values of a grid range after scrolling, using the stored cellset,
        ''' so only visited parts of large results are written. Header cells that already hold text
        ''' are kept, and the row and column counts are reset to their totals at the end.
        ''' </summary>
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        <ObjectiveAttribute("Display members and data that are visible in spreadsheet at the moment")> _
        Public Sub DisplayData(ByVal oCellRange As CellRange)
            Try
                Try
                    Redraw = False
                    Dim i As Integer = 0
                    Dim j As Integer = 0
                    ' Grid coordinates become position indexes. With Rows.Fixed 3, visible rows 10
                    ' to 40 become row positions 7 to 37.
                    Dim iStartRow As Integer = oCellRange.r1 - Me.Rows.Fixed
                    Dim iEndRow As Integer = oCellRange.r2 - Me.Rows.Fixed
                    Dim iStartCol As Integer = oCellRange.c1 - Me.Cols.Fixed
                    Dim iEndCol As Integer = oCellRange.c2 - Me.Cols.Fixed

                    If iStartRow < 0 Then iStartRow = 0
                    If iEndRow > Me.Rows.Count() - 1 Then iEndRow = Me.Rows.Count() - 1 - Me.Rows.Fixed
                    If iStartCol < 0 Then iStartCol = 0
                    If iEndCol > Me.Cols.Count() - 1 Then iEndCol = Me.Cols.Count() - 1 - Me.Cols.Fixed

                    ' The grid is temporarily cut to end at the visible range. The full counts are
                    ' set again below.
                    Me.Rows.Count = iEndRow + Me.Rows.Fixed() + 1
                    Me.Cols.Count = iEndCol + Me.Cols.Fixed + 1

                    ' Merging is off while header text is written and switched back on afterwards.
                    AllowMergingAll(False)

                    Dim iStartPositionOnRowAxis As Integer = iStartRow + Me.Rows.Fixed()
                    Dim iStartPositionOnColAxis As Integer = iStartCol + Me.Cols.Fixed()

                    'start rows
                    Dim iRow As Integer = iStartPositionOnRowAxis
                    Dim iCol As Integer = iStartPositionOnColAxis

                    iRow = iStartRow + Me.Rows.Fixed()
                    iCol = 0
                    j = 0
                    For i = iStartRow To iEndRow
                        ' A row whose first header cell already has text was filled on an earlier
                        ' pass and is skipped. ShowOnlyLastDimension hides that column but keeps
                        ' its text.
                        If Convert.ToString(Me.GetData(iRow, 0)).Length() = 0 Then
                            Dim iCnt As Integer
                            Dim oPosition As Position = CellSet.Axes(0).Positions(i)
                            For iCnt = 0 To oPosition.Members().Count - 1
                                Dim oMember As Member = oPosition.Members(iCnt)
                                Dim ChildCount As Int64 = Convert.ToInt64(oMember.ChildCount)
                                Dim sLevelName As String = oMember.LevelName
                                Dim sTitle As String = GetIndent(oMember.LevelDepth, CInt(ChildCount)) & _olapData.MemberNameList.GetMemberName(oMember.Caption, oMember.UniqueName)
                                Me.SetData(iRow, iCol, sTitle)
                                iCol += 1
                            Next
                        End If
                        iRow += 1
                        iCol = j
                    Next

                    iCol = iStartCol + Me.Cols.Fixed
                    j = 1
                    iRow = 1
                    For i = iStartCol To iEndCol
                        Dim oPosition As Position = CellSet.Axes(1).Positions(i)
                        ' Row 1, the outermost column-header row, serves as the marker for column
                        ' positions that are already filled.
                        If Convert.ToString(Me.GetData(1, iCol)).Length() = 0 Then
                            Dim oMember As Member
                            For Each oMember In oPosition.Members()
                                Dim ChildCount As Int64 = Convert.ToInt64(oMember.ChildCount)
                                Dim sLevelName As String = oMember.LevelName
                                Dim sTitle As String = GetIndent(oMember.LevelDepth, CInt(ChildCount)) & _olapData.MemberNameList.GetMemberName(oMember.Caption, oMember.UniqueName)
                                Try
                                    Me.SetData(iRow, iCol, sTitle)
                                Catch e As Exception
                                End Try
                                iRow += 1
                            Next
                        End If
                        iRow = j
                        iCol += 1
                    Next

                    AllowMergingAll(True)
                    ' Values are rewritten for the whole visible block on every pass, including
                    ' rows whose headers already existed.
                    SetCellValues(CellSet, iStartRow, iEndRow, iStartCol, iEndCol)
                    Dim iRows As Integer = Me.CellSet.Axes(0).Positions().Count + Me.CellSet.Axes(1).Positions(0).Members().Count + 1
                    ' Example: with 30000 rows needed and 120 present, 120+20000 is not above
                    ' 30000, so the count grows to 20120. Once the current count plus 20000
                    ' exceeds the total, the count becomes the total.
                    If Me.Rows.Count + 20000 > iRows Then
                        Me.Rows.Count = iRows
                    Else
                        Me.Rows.Count += 20000
                    End If

                    ' The column count returns to all column positions plus the row-header
                    ' columns, and column visibility is then reapplied.
                    Me.Cols.Count = CellSet.Axes(1).Positions().Count + CellSet.Axes(0).Positions(0).Members().Count
                    ShowOnlyLastDimensionImpl(_bShowOnlyLastDimension)

                    Redraw = True
                Catch e As Exception
                    Redraw = True
                    Me.Visible = False
                    Throw New Exception(e.Message, e)
                End Try
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

        ''' <summary>
        ''' Data cells hold the values of the positions laid out (the owner draw paints their text), as
        ''' Aggregate (IntelliMath) and Clip (Copy) read them from the cells.
        ''' </summary>
        Private Sub SetCellValues(ByVal cs As Cellset, ByVal iRow1 As Integer, ByVal iRow2 As Integer, ByVal iCol1 As Integer, ByVal iCol2 As Integer)
            ' r and c are position indexes: position (0,0) lands in cell (Rows.Fixed, Cols.Fixed),
            ' and cs.Item takes the axis 0 (row) index first.
            For r As Integer = iRow1 To iRow2
                For c As Integer = iCol1 To iCol2
                    Me.SetData(r + Me.Rows.Fixed, c + Me.Cols.Fixed, cs.Item(r, c).Value)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Switches merging for every header column but the last and every header row from 1 to
        ''' Rows.Fixed-2. Example: with Cols.Fixed 3 and Rows.Fixed 4, columns 0 and 1 and rows 1
        ''' and 2 are affected, while the innermost header and row 0 never merge.
        ''' </summary>
        Private Sub AllowMergingAll(ByVal Allow As Boolean)
            Try
                Dim i As Integer
                For i = 0 To Me.Cols.Fixed - 2
                    Me.Cols(i).AllowMerging = Allow
                Next
                For i = 1 To Me.Rows.Fixed - 2
                    Me.Rows(i).AllowMerging = Allow
                Next
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

        ''***************************************************
        ' Purpose : Display OLAP data in grid
        ' Inputs : Cellset - Cellset to be displayed
        ' Returns : Nothing
        ' Assumes : MemberNameList (MappingKey MappingValue where
        '           Dimension and Hierarchy are mapping key which
        '           is mapped to mapping value.)
        ' Effects :
        '****************************************************
        <ObjectiveAttribute("Display OLAP data in grid")> _
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        Public Sub DisplayData(ByVal cellSet As Cellset)
            ' Rebuilds the whole grid from a cellset: it sizes the fixed area, writes headers and
            ' values for at most 50 positions per axis, sets the final counts, takes the
            ' _olapDataOld snapshot, clears queued writeback values, restores the scroll position
            ' and raises DataRetrieved.
            Try
                Try
                    'locate first column in grid to fill with data
                    Dim oPosn As Drawing.Point = Me.ScrollPosition
                    ' The scroll position and the first visible row and column are saved, so the
                    ' view can return after the rebuild, falling back to LeftCol and TopRow if the
                    ' old position no longer fits.
                    Dim j As Integer = Me.TopRow
                    Dim i As Integer = Me.LeftCol

                    ' Stored through the property. Every later CellSet read in this method goes
                    ' through the getter and its dirty-flag rules.
                    Me.CellSet = cellSet
                    ' An empty axis hides the grid and returns early, leaving the previous headers
                    ' in the cells.
                    If Me.CellSet.Axes(0).Positions.Count = 0 Or Me.CellSet.Axes(1).Positions.Count = 0 Then
                        Me.Visible = False
                        _bDataFetched = False
                        CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"
                        Return
                    Else
                        Me.Visible = True
                    End If

                    Dim iRowTotal, iColTotal As Integer
                    Dim iCol, iRow As Integer

                    Me.Redraw = False
                    Me._bScrollAllowed = False
                    iRow = 0
                    iColTotal = 0
                    AllowMergingAll(False)

                    ' The grid is cut to a 3-by-3 block with no fixed cells before the new layout.
                    ' Errors in this step are ignored.
                    Try
                        Me.Rows.Fixed = 0
                        Me.Cols.Fixed = 0
                        Me.Select(0, 0, False)
                        Me.Rows.RemoveRange(3, Me.Rows.Count - 3)
                        Me.Cols.RemoveRange(3, Me.Cols.Count - 3)
                        Me.Rows.Count = 3
                        Me.Cols.Count = 3
                    Catch e As Exception
                    End Try

                    'start with row data
                    iRowTotal = cellSet.Axes(1).Positions(0).Members().Count + 1

                    iCol = 0
                    Dim iCountLoop As Integer
                    iRow = iCountLoop

                    'Summary: First loop is needed for setting the count property of the
                    'grid to atleast the number of members in that hierachy.
                    'This is us setting the rows and cols count property of the grid.

                    Me.Rows.Count = 50 + cellSet.Axes(1).Positions(0).Members().Count + 1
                    ' Fixed rows are the column-header members plus row 0, which holds the formula
                    ' prompt. Fixed columns are the row-header members. Example: 2-member column
                    ' tuples and 3-member row tuples put the first data cell at (3,3). At first
                    ' only 50 positions beyond the headers are allocated.
                    Me.Rows.Fixed = cellSet.Axes(1).Positions(0).Members().Count + 1
                    Me.Cols.Count = 50 + cellSet.Axes(0).Positions(0).Members().Count
                    Me.Cols.Fixed = cellSet.Axes(0).Positions(0).Members().Count

                    Dim iPosCntLmt As Integer = cellSet.Axes(0).Positions(0).Members().Count - 1

                    ' Writes row-header captions for at most 50 row positions. The rest arrive
                    ' through DisplayData(CellRange) when scrolled into view.
                    For Each oPositionRowsAxis As Position In cellSet.Axes(0).Positions
                        For iLevel As Integer = 0 To iPosCntLmt
                            Dim oMember As Member = oPositionRowsAxis.Members(iLevel)
                            Dim ChildCount As Int64 = Convert.ToInt64(oMember.ChildCount)
                            Dim sLevelName As String = oMember.LevelName
                            Dim iLevelDepth As Integer = oMember.LevelDepth
                            ' Captions get the GetIndent prefix, and MemberNameList may replace
                            ' the caption with a mapped name.
                            Dim sTitle As String = GetIndent(oMember.LevelDepth, CInt(ChildCount)) & _olapData.MemberNameList.GetMemberName(oMember.Caption, oMember.UniqueName)
                            Me.SetData(iRowTotal, iCol, sTitle)
                            iCol += 1
                        Next

                        iCountLoop += 1
                        If iCountLoop = 50 Then
                            Exit For
                        End If

                        iRowTotal += 1
                        iCol = iColTotal
                    Next
                    _iMaxPosition = iRowTotal - 1
                    iRowTotal = 1
                    iRow = iRowTotal
                    iColTotal = Me.Cols.Fixed
                    iCol = iColTotal
                    iCountLoop = 0

                    ' Member k of each column position goes into header row k+1, again for at most
                    ' 50 positions.
                    For Each oPositionColAxis As Position In cellSet.Axes(1).Positions

                        For Each oMember1 As Member In oPositionColAxis.Members()

                            Dim ChildCount As Int64 = Convert.ToInt64(oMember1.ChildCount)
                            Dim sLevelName As String = oMember1.LevelName
                            Dim sTitle As String = GetIndent(oMember1.LevelDepth, CInt(ChildCount)) & _olapData.MemberNameList.GetMemberName(oMember1.Caption, oMember1.UniqueName)

                            Me.SetData(iRow, iCol, sTitle)
                            iRow += 1

                        Next

                        iCountLoop += 1
                        If iCountLoop = 50 Then
                            Exit For
                        End If

                        iRow = iRowTotal
                        iCol += 1
                    Next

                    iRow = Me.Rows.Fixed
                    iCol = Me.Cols.Fixed
                    Me._iRowCounter = 0
                    Me._iColCounter = 0
                    Me._iRow = iRow
                    Me._iCol = iCol

                    ' Clicking this cell starts the formula editor in MouseDown.
                    Me.SetData(0, 0, "Click here to enter a function.")

                    AllowMergingAll(True)

                    ' Final sizes cover all column positions, while rows are capped at 20000.
                    ' Example: 120 row positions with 2-member column tuples give 123 rows.
                    Me.Cols.Count = cellSet.Axes(1).Positions().Count + cellSet.Axes(0).Positions(0).Members().Count
                    Dim iRows As Integer = cellSet.Axes(0).Positions().Count + cellSet.Axes(1).Positions(0).Members().Count + 1
                    If iRows > 20000 Then
                        Me.Rows.Count = 20000
                    Else
                        Me.Rows.Count = iRows
                    End If
                    ' Values are written for the same first 50-by-50 positions as the headers.
                    ' Math.Min keeps an axis of 10 positions at indexes 0 to 9.
                    SetCellValues(cellSet, 0, Math.Min(50, cellSet.Axes(0).Positions.Count) - 1, 0, Math.Min(50, cellSet.Axes(1).Positions.Count) - 1)

                    Me.RefreshGrid = False
                    Me._bDataFetched = True
                    Me.TopRow = 0
                    Me.LeftCol = 0
                    Me._bScrollAllowed = True
                    For iColCount As Integer = 0 To Me.Cols.Fixed - 2
                        Me.Cols(iColCount).Visible = Not ShowOnlyLastDimension
                    Next
                    Me.Redraw = True
                    Me.DrillAllowed = True
                    ' Visibility of the outer header columns is reapplied, because the rebuilt
                    ' columns do not keep it.
                    Me.ShowOnlyLastDimensionImpl(Me._bShowOnlyLastDimension)
                    Me._bDataFetched = True

                    ' A new layout invalidates queued writeback cells. The query that produced it
                    ' becomes the snapshot the CellSet getter falls back on while the query is
                    ' dirty.
                    Me._writebackValue.Clear()
                    Me._olapDataOld = Me._olapData.GetOLAPDataCopy()

                    Try
                        Me.ScrollPosition = oPosn
                    Catch e As Exception
                        Try
                            Me.LeftCol = i
                            Me.TopRow = j
                        Catch ex As Exception

                        End Try

                    End Try
                    RaiseEvent DataRetrieved(Me, New EventArgs)
                Catch e As Exception
                    Me.Visible = False
                    Throw New Exception(e.Message, e)
                End Try
            Finally
                ' Redraw is switched back on even when the rebuild throws, so the control keeps
                ' painting.
                Me.Redraw = True
                _info.Visible = False
            End Try
        End Sub

#End Region

#Region " Detail Methods "

        ''' <summary>
        ''' Opens frmMDX without blocking, preloaded with the current MDX, whether generated or
        ''' hand-written.
        ''' </summary>
        Public Sub EditMDX()
            Try
                Dim frm As New frmMDX(_olapData)
                ' set MDX value for frmMDX, it will be an auto-generated MDX or an existing manual MDX
                frm.MDXEditor.MDX = _olapData.MDX
                'get the mdx from the class and pass it to the control which displays the data
                frm.Show()
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

        ''' <summary>
        ''' True only when OLAPData has at least one Col-type and at least one Row-type dimension,
        ''' the two groups that fill the row and column headers.
        ''' </summary>
        Private Function CanGetData() As Boolean
            Try
                Dim bCanGetData As Boolean = True
                If OLAPData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Col).Count = 0 Then
                    bCanGetData = False
                End If

                If OLAPData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Row).Count = 0 Then
                    bCanGetData = False
                End If

                Return bCanGetData
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Function

        ''' <summary>
        ''' Walks backwards along an axis from the given cell to the nearest position whose member
        ''' at the same header index is one level higher, and returns Nothing if none is found.
        ''' Example: for a row member at LevelDepth 2 on grid row 9 with Rows.Fixed 3, positions 6,
        ''' 5, 4 and so on are checked until one holds a LevelDepth 1 member in that column.
        ''' </summary>
        Private Function GetParentMember(ByVal Axis As OLAPConstants.Axis, ByVal Row As Integer, ByVal Col As Integer, ByVal LevelDepth As Integer) As Member
            Try
                Dim iAxis As Integer = IIf(Axis = OLAPConstants.Axis.Row, 0, 1)
                Dim i As Integer
                Dim oMember As Member
                If iAxis = 0 Then

                    Row = Row - Me.Rows.Fixed()
                    For i = Row To 0 Step -1
                        If CellSet.Axes(iAxis).Positions(i).Members(Col).LevelDepth = LevelDepth - 1 Then
                            oMember = CellSet.Axes(iAxis).Positions(i).Members(Col)
                            Exit For
                        End If
                    Next

                ElseIf iAxis = 1 Then
                    Col = Col - Me.Cols.Fixed()
                    For i = Col To 0 Step -1
                        If CellSet.Axes(iAxis).Positions(i).Members(Row).LevelDepth = LevelDepth - 1 Then
                            oMember = CellSet.Axes(iAxis).Positions(i).Members(Row)
                            Exit For
                        End If
                    Next

                End If

                Return oMember

            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Function

        ''' <summary>
        ''' Builds the leading spaces for a caption: 9 spaces, then 4 for each of Level+1 steps,
        ''' then 5 more. Example: level 0 gives 18 spaces and level 2 gives 26.
        ''' </summary>
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        <ObjectiveAttribute("Get indentation which is dependent on level depth")> _
        Private Function GetIndent(ByVal Level As Integer, ByVal ChildCount As Integer) As String
            Try
                Dim i As Integer
                Dim sb As New System.Text.StringBuilder
                Try
                    sb.Append("         ")
                    For i = 0 To Level
                        sb.Append("    ")
                    Next
                    sb.Append("     ")
                    Return sb.ToString
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                End Try
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally

            End Try
        End Function

        ''' <summary>
        ''' Joins the members from the outermost header down to the given header cell into an MDX
        ''' tuple, as "{(a,b)}" or, with CommaOnly, as "a,b". Caption switches from unique names to
        ''' captions. In a column-header cell rows 1 to Row are used, and in a row-header cell
        ''' columns 0 to Col. Example: GetTuple(2, 5) with Cols.Fixed 2 gives "{(m1,m2)}" from rows
        ''' 1 and 2 of column 5. Row must lie inside the header rows for column cells.
        ''' </summary>
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        <ObjectiveAttribute("Get tuple")> _
        Public Function GetTuple(ByVal Row As Integer, ByVal Col As Integer, Optional ByVal CommaOnly As Boolean = False, Optional ByVal Caption As Boolean = False) As String
            Try
                Dim i As Integer
                Dim oMember As Member
                Dim sb As New System.Text.StringBuilder
                Try
                    If Not CommaOnly Then
                        sb.Append("{(")
                    End If
                    If Col >= Me.Cols.Fixed() Then
                        For i = 1 To Row
                            oMember = GetMember(i, Col)
                            If Caption Then
                                sb.Append(oMember.Caption & ",")
                            Else
                                sb.Append(oMember.UniqueName & ",")
                            End If
                        Next
                    ElseIf Col < Me.Cols.Fixed() Then
                        For i = 0 To Col
                            oMember = GetMember(Row, i)
                            If Caption Then
                                sb.Append(oMember.Caption & ",")
                            Else
                                sb.Append(oMember.UniqueName & ",")
                            End If
                        Next
                    End If
                    ' Drops the last comma before the closing brackets are added.
                    sb.Remove(sb.Length - 1, 1)
                    If Not CommaOnly Then
                        sb.Append(")}")
                    End If
                    Return sb.ToString
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                End Try
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally

            End Try
        End Function

        ''' <summary>
        ''' Classifies a cell as row header, column header or data. Row 0 above the data columns
        ''' counts as column header, and the top-left block matches no branch and returns the enum's
        ''' default value.
        ''' </summary>
        <ObjectiveAttribute("Get the area of the grid")> _
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        Private Function GetGridArea(ByVal Row As Integer, ByVal Col As Integer) As OLAPConstants.Axis
            Try
                Dim Axis As OLAPConstants.Axis
                If Col < Me.Cols.Fixed And Row >= Me.Rows.Fixed Then
                    Axis = OLAPConstants.Axis.Row
                ElseIf Col >= Me.Cols.Fixed And Row < Me.Rows.Fixed Then
                    Axis = OLAPConstants.Axis.Column
                ElseIf Col >= Me.Cols.Fixed And Row >= Me.Rows.Fixed Then
                    Axis = OLAPConstants.Axis.Data
                End If
                Return Axis
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
            End Try
        End Function

#End Region

#Region " Show Child Forms "

        ''' <summary>
        ''' Opens the filter form without blocking and keeps it in _frmFilter, so MouseDown can feed
        ''' it the tuple of a clicked column header. Returns Nothing when a manual query is not
        ''' converted.
        ''' </summary>
        Public Function ShowFilter() As frmFilter
            Try
                If _olapData.UserMDX Then
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Function
                    End If
                End If
                _frmFilter = New frmFilter(Me.OLAPData)
                _frmFilter.Owner = Me.FindForm()
                _frmFilter.Show()
                Return _frmFilter
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Function

        ''' <summary>
        ''' Opens the sort form without blocking and keeps it in _frmSort, so MouseDown can feed it
        ''' column tuples while it is visible.
        ''' </summary>
        Public Sub ShowSort()
            Try
                If _olapData.UserMDX Then
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If
                _frmSort = New frmSort(Me.OLAPData)
                _frmSort.Owner = Me.FindForm()
                _frmSort.Show()
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

        ''' <summary>
        ''' The copy dialog is created once and kept in _frmCopy. It has no Closed handler here, so
        ''' later calls show the same instance modally again.
        ''' </summary>
        Public Sub ShowCopyDialog()
            Try
                If Not _frmCopy Is Nothing Then
                    _frmCopy.ShowDialog()
                    Return
                End If
                _frmCopy = New frmCopy(Me)
                _frmCopy.ShowDialog()
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub


        ''' <summary>
        ''' The formatting dialog is reused until its Closed handler clears _frmFormatting. Errors
        ''' are reported through ClientHelper instead of being rethrown.
        ''' </summary>
        Public Sub ShowFormatting()
            Try
                If Not _frmFormatting Is Nothing Then
                    _frmFormatting.ShowDialog()
                    Exit Sub
                End If
                _frmFormatting = New frmFormatting(Me)
                _frmFormatting.ShowDialog()
            Catch e As Exception
                ClientHelper.HandleException(e)
            End Try
        End Sub


        ''' <summary>
        ''' Opens the cell-properties dialog modally, but only when the selection's end cell
        ''' (RowSel, ColSel) lies in the data area.
        ''' </summary>
        Public Sub ShowCellProperties()
            Try
                Dim frmTemp As New frmCellProperties
                Dim RowAt As Integer = Me.RowSel
                Dim ColAt As Integer = Me.ColSel
                If RowAt >= Me.Rows.Fixed And ColAt >= Me.Cols.Fixed Then
                    frmTemp = New frmCellProperties
                    frmTemp.grid.Cols.Count = 2
                    frmTemp.grid.AutoSizeCols()
                    frmTemp.ShowDialog()
                End If
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' False for row 0, negative columns, data cells, cells without a member and leaf members;
        ''' every check only clears the flag. A missing cellset is loaded again by the GetMember
        ''' call that follows.
        ''' </summary>
        Public Function IsDrillingAllowed(ByVal row As Integer, ByVal col As Integer) As Boolean
            Try
                Dim bAllowed As Boolean = True
                If CellSet Is Nothing Then bAllowed = False
                If row < 1 Then bAllowed = False
                If col < 0 Then bAllowed = False
                If col >= Me.Cols.Fixed And row >= Me.Rows.Fixed Then bAllowed = False

                Dim m As Member = GetMember(row, col)
                If m Is Nothing Then
                    bAllowed = False
                Else
                    m = GetMember(row, col)
                    If m.ChildCount = 0 Then bAllowed = False
                End If

                Return bAllowed
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Function

        ''' <summary>
        ''' Returns the position count of axis 0 or 1, or -1 when CellSet is Nothing. Any other axis
        ''' value falls through, and the function returns 0.
        ''' </summary>
        Public Function GetPositionCount(ByVal axis As OLAPConstants.Axis) As Long
            Try
                If Not CellSet Is Nothing Then
                    If axis = 0 Then
                        Return CellSet.Axes(0).Positions.Count
                    ElseIf axis = 1 Then
                        Return CellSet.Axes(1).Positions.Count
                    End If
                Else
                    Return -1
                End If

            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Function

#Region " Color Selected Members "

        ''' <summary>
        ''' Repaints the cell of each selected member.
        ''' </summary>
        Private Sub RefreshSelectedMembers()
            Try
                Dim oSelectedMember As SelectedMember
                For Each oSelectedMember In _selectedMembers
                    Me.Invalidate(oSelectedMember.Row, oSelectedMember.Col)
                Next
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

#End Region

#Region " Create Image Cache "

        Private Sub CreateImageCache()
            Try
                Dim iCount As Integer = imgList.Images.Count()
                Dim i As Integer
                ' ReDim gives indexes 0 to iCount, one slot more than there are images, and the
                ' last slot stays Nothing.
                ReDim _imageCache(iCount)

                For i = 0 To iCount - 1
                    _imageCache(i) = imgList.Images(i)
                Next
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

#End Region

#Region " Select and Deselect member "

        ''' <summary>
        ''' Adds a header member to the selection or removes it if already selected. Without Ctrl
        ''' the selection is replaced, and with Ctrl it is extended, but a member from another
        ''' dimension or hierarchy clears it first. Both the changed cell and any removed cell are
        ''' repainted.
        ''' </summary>
        Private Sub AddSelectedMember(ByVal dimContainer As DimensionContainer, ByVal row As Integer, ByVal col As Integer)
            Try
                Dim oMember As Member
                If dimContainer Is Nothing Then Exit Sub

                oMember = GetMember(row, col)
                If Not oMember Is Nothing Then
                    If _bCtrlPressed = False Then
                        _selectedMembers.Clear(Me)
                    End If

                    'check which dimension was the first dimension which was selected
                    Dim oFirstSelectedMember As SelectedMember
                    If _selectedMembers.Count() <> 0 Then
                        oFirstSelectedMember = CType(_selectedMembers(0), SelectedMember)
                        ' When the clicked dimension has no hierarchy, the list is cleared only if
                        ' the dimension differs and the first entry also has no hierarchy. When it
                        ' has one, both dimension and hierarchy must match the first entry.
                        If dimContainer.Hierarchy.Length = 0 Then
                            If dimContainer.Dimension <> oFirstSelectedMember.Dimension And oFirstSelectedMember.Hierarchy.Length() = 0 Then
                                _selectedMembers.Clear(Me)
                            End If
                        Else
                            If Not (dimContainer.Dimension = oFirstSelectedMember.Dimension And dimContainer.Hierarchy = oFirstSelectedMember.Hierarchy) Then
                                _selectedMembers.Clear(Me)
                            End If
                        End If
                    End If

                    ' Clicking a member that is already selected toggles it off.
                    If _selectedMembers.Exists(oMember.UniqueName) Then
                        oFirstSelectedMember = CType(_selectedMembers.Find(oMember.UniqueName()), SelectedMember)
                        If Not oFirstSelectedMember Is Nothing Then
                            _selectedMembers.Remove(oMember.UniqueName)
                        End If
                        Me.Invalidate(oFirstSelectedMember.Row, oFirstSelectedMember.Col)
                    Else
                        _selectedMembers.Add(New SelectedMember(dimContainer.Dimension, dimContainer.Hierarchy, oMember.Caption, oMember.UniqueName, oMember.LevelDepth, row, col, oMember.ChildCount))
                    End If

                    Me.Invalidate(row, col)
                End If

            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

#End Region

#Region " Mouse click event handler method (Drilling and Showing members) "

        ''' <summary>
        ''' Central click handler. A left single click selects a header member, drills when the
        ''' click hits the small box before the caption, inserts members into an open formula
        ''' editor, starts the editor from the top-left cell and feeds open filter and sort forms. A
        ''' double click drills, and a right click opens a sort menu or the context menu.
        ''' </summary>
        <ObjectiveAttribute("Handle drilling, showing contextmenu and selecting members")> _
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        Private Sub OLAPGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

            Try
                Dim bExpand As Boolean
                Dim oDimContainer As DimensionContainer
                Me._bMouseDown = True

                RaiseEvent OLAPDataConsumerselected(Me, New OLAPDataConsumerEventArgs(Me.Parent(), Me))
                Dim oHTI As C1.Win.C1FlexGrid.HitTestInfo = Me.HitTest(e.X, e.Y)
                Dim iRow, iCol, iIndex As Integer
                iRow = oHTI.Row
                iCol = oHTI.Column
                ' Stored for OLAPGrid_MouseUp, which uses them as the start of a drag selection.
                _iRow = iRow
                _iCol = iCol

                ' Resolves the dimension of the clicked header cell with the same mapping as
                ' GetDimension. For data cells oDimContainer stays Nothing.
                If iCol < Me.Cols.Fixed And iRow >= Me.Rows.Fixed Then
                    iIndex = iCol
                    oDimContainer = OLAPData.DimensionList.GetDimension(iIndex, DimensionContainer.DimensionType.Col)
                ElseIf iRow < Me.Rows.Fixed And iRow > 0 And iCol >= Me.Cols.Fixed Then
                    iIndex = iRow - 1
                    oDimContainer = OLAPData.DimensionList.GetDimension(iIndex, DimensionContainer.DimensionType.Row)
                End If

                If e.Button = MouseButtons.Left And e.Clicks = 1 Then
                    Dim oMember As Member = GetMember(iRow, iCol)
                    If Not oMember Is Nothing Then

                        RaiseEvent MemberSelected(Me, New MemberSelectedEventArgs(GetDimension(iRow, iCol), GetHierarchy(iRow, iCol), oMember.Caption, oMember.UniqueName))

                        Me.AddSelectedMember(oDimContainer, iRow, iCol)
                        ' Clickable box: 8 by 8 pixels, starting 10+(LevelDepth+1)*8 pixels into
                        ' the cell and centred vertically. Example: LevelDepth 1 puts it 26 pixels
                        ' from the cell's left edge.
                        Dim ClickableRect As Rectangle = Me.GetCellRect(iRow, iCol, False)
                        ClickableRect = New Rectangle(ClickableRect.X + 10 + (oMember.LevelDepth + 1) * 8, Convert.ToInt32(ClickableRect.Y + (ClickableRect.Height() / 2) - 4), 8, 8)
                        ClickableRect = Me.RectangleToScreen(ClickableRect)
                        ' The box is converted to screen coordinates, because
                        ' Control.MousePosition is in screen coordinates.
                        If ClickableRect.Contains(Control.MousePosition.X, Control.MousePosition.Y) Then
                            'if olapdata doesn't contain uptodate data, just retrieve it.
                            If _olapData.UserMDX Then
                                ' Here No cancels, while Yes drops the manual query by setting
                                ' UserMDX to False, without ConvertManualQuery, and re-queries.
                                ' The drill is not performed on this click.
                                Dim er As DialogResult = MessageBox.Show("This action is not allowed since you have manually created a query." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to create a query automatically instead?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If er = DialogResult.No Then
                                    Exit Sub
                                End If

                                _olapData.UserMDX = False
                                GetOLAPData()
                                Exit Sub

                            End If

                            If _olapData.DirtyFlag Then
                                Dim er As DialogResult = MessageBox.Show("You must refresh the spreadsheet before performing the required action." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to refresh the spreadsheet?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If er = DialogResult.Yes Then
                                    GetOLAPData()
                                End If
                                Exit Sub
                            End If

                            Me.Cursor = Cursors.WaitCursor
                            ' Ctrl inverts OLAPData.Expand for this one drill, and Finally
                            ' restores it.
                            If _bCtrlPressed Then
                                bExpand = _olapData.Expand
                                _olapData.Expand = Not _olapData.Expand
                            End If

                            Try
                                ' DrilledDown decides the direction: expanded members collapse,
                                ' and members with children expand.
                                If oMember.DrilledDown Then
                                    DrillUp(oDimContainer.Dimension, oDimContainer.Hierarchy, oMember.Caption, oMember.UniqueName, oMember.LevelDepth)
                                ElseIf Not oMember.DrilledDown And Not oMember.ChildCount = 0 Then
                                    DrillDown(oDimContainer.Dimension, oDimContainer.Hierarchy, oMember.Caption, oMember.UniqueName, oMember.LevelDepth, oMember.ChildCount)
                                End If
                            Finally
                                If _bCtrlPressed Then
                                    _olapData.Expand = bExpand
                                End If
                            End Try

                        End If
                    End If

                    ' While the formula editor is open, clicking a member inserts its caption,
                    ' made a valid variable name, at the caret and registers the member's unique
                    ' name as a variable of _FormulaEdit.
                    If _Editor.Visible Then
                        oMember = GetMember(iRow, iCol)
                        If oMember Is Nothing Then
                            _Editor.Visible = True
                            Exit Sub
                        End If
                        Dim sUniqueName, sCaption As String
                        sCaption = oMember.Caption()
                        sCaption = FormulaHelper.GetValidVariable(sCaption)
                        Dim iPosition As Integer = _Editor.SelectionStart
                        _Editor.Text = _Editor.Text().Insert(iPosition, sCaption)
                        _Editor.SelectionStart = iPosition + Convert.ToString(sCaption).Length
                        If GetGridArea(iRow, iCol) = OLAPConstants.Axis.Row Then
                            iCol = iCol
                        Else
                            iCol = Me.Cols.Fixed() - 1 + iCol
                        End If
                        sUniqueName = oDimContainer.Dimension
                        _FormulaEdit.Dimension = sUniqueName
                        Dim oFormulaVariable As FormulaVariable
                        Dim oVariables As New ArrayList
                        For Each oFormulaVariable In _FormulaEdit.GetVariables
                            oVariables.Add(oFormulaVariable.VariableName)
                        Next
                        ' A variable with the same name is registered once, even if the member is
                        ' clicked again.
                        If Not FormulaHelper.ExistsVariable(oVariables, sCaption) Then
                            _FormulaEdit.GetVariables.Add(New FormulaVariable(oMember.UniqueName, sCaption))
                        End If
                        _Editor.Visible = True
                        _Editor.Select()
                        Exit Sub
                    End If

                    ' A click on the prompt cell places the selection on a data cell near the top
                    ' left of the view before starting the editor. Example: TopRow 0 with
                    ' Rows.Fixed 3 gives RowSel 3.
                    If iRow = 0 And iCol = 0 And Not _olapData.UserMDX Then
                        Dim iRowTop As Integer = Me.TopRow()
                        If iRowTop + 1 < Me.Rows.Fixed Then
                            Me.RowSel = Me.Rows.Fixed()
                        ElseIf iRowTop + 1 >= Me.Rows.Count Then
                            Me.RowSel = Me.TopRow()
                        Else
                            Me.RowSel = iRowTop + 1
                        End If
                        Dim iColLeft As Integer = Me.LeftCol()
                        If iColLeft + 1 < Me.Cols.Fixed Then
                            Me.ColSel = Me.Cols.Fixed
                        ElseIf iColLeft + 1 >= Me.Cols.Count Then
                            Me.ColSel = Me.LeftCol
                        Else
                            Me.ColSel = iColLeft + 1
                        End If
                        ' MouseMove sets SizeWE near a header column border, so a click there
                        ' resizes instead of opening the editor.
                        If Cursor IsNot Cursors.SizeWE Then
                            _Editor.StartEdit()
                        End If
                    End If

                    If Not _frmFilter Is Nothing Then
                        If _frmFilter.Visible Then
                            ' A click on the innermost column-header row copies that column's
                            ' tuple to the filter form. The measure list is disabled when the
                            ' tuple mentions Measures after its first character.
                            If iRow = Me.Rows.Fixed - 1 And iCol >= Me.Cols.Fixed Then
                                Dim s As String = GetTuple(Me.Rows.Fixed() - 1, iCol, True, False)
                                _frmFilter.txtTuple.Text = s
                                If s.IndexOf("Measures") > 0 Then
                                    _frmFilter.cmbMeasures.Enabled = False
                                Else
                                    _frmFilter.cmbMeasures.Enabled = True
                                End If
                                Exit Sub
                            End If
                        End If
                    End If

                    ' While the sort form exists, a click on the innermost column-header row
                    ' copies the column tuple to it, and the handler ends here in either case.
                    If Not _frmSort Is Nothing Then
                        If _frmSort.Visible Then
                            If iRow = Me.Rows.Fixed() - 1 And iCol >= Me.Cols.Fixed() Then
                                Dim s As String = GetTuple(Me.Rows.Fixed() - 1, iCol, True)

                                _frmSort.txtTuple.Text = s
                            End If
                        End If
                        Exit Sub
                    End If

                ElseIf e.Button = MouseButtons.Left And e.Clicks = 2 Then
                    ' A double click drills without the box, after the same manual-query and dirty
                    ' prompts as the box click.
                    Me.Cursor = Cursors.WaitCursor
                    Dim oMember As Member = GetMember(iRow, iCol)
                    If Not oMember Is Nothing Then

                        If _olapData.UserMDX Then
                            Dim er As DialogResult = MessageBox.Show("This action is not allowed since you have manually created a query." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to create a query automatically instead?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If er = DialogResult.No Then
                                Exit Sub
                            End If

                            _olapData.UserMDX = False
                            GetOLAPData()
                            Exit Sub

                        End If

                        If _olapData.DirtyFlag Then
                            Dim er As DialogResult = MessageBox.Show("You must refresh the spreadsheet before performing the required action." & ControlChars.CrLf & ControlChars.CrLf & "Do you want to refresh the spreadsheet?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If er = DialogResult.Yes Then
                                GetOLAPData()
                            End If

                            Exit Sub
                        End If

                        Me.Cursor = Cursors.WaitCursor

                        If oMember.DrilledDown Then
                            DrillUp(oDimContainer.Dimension, oDimContainer.Hierarchy, oMember.Caption, oMember.UniqueName, oMember.LevelDepth)
                        ElseIf Not oMember.DrilledDown And Not oMember.ChildCount = 0 Then
                            DrillDown(oDimContainer.Dimension, oDimContainer.Hierarchy, oMember.Caption, oMember.UniqueName, oMember.LevelDepth, oMember.ChildCount)
                        End If
                        Exit Sub
                    End If

                ElseIf e.Button = MouseButtons.Right And e.Clicks = 1 Then

                    ' _bCtrlPressed is set around the call so a right-click extends the selection
                    ' instead of replacing it. A member that is already selected is not passed in,
                    ' so it is not toggled off.
                    _bCtrlPressed = True
                    Dim oMember As Member = GetMember(iRow, iCol)
                    If Not oMember Is Nothing Then
                        If Not _selectedMembers.Exists(oMember.UniqueName) Then
                            Me.AddSelectedMember(oDimContainer, iRow, iCol)
                        End If
                    End If
                    _bCtrlPressed = False

                    ' Right-clicking row 0 above a data column opens the sort menu for that
                    ' column's tuple.
                    If iRow = 0 And iCol >= Me.Cols.Fixed() Then
                        SortMenuHelper.GetSortMenu(_olapData, Me, GetTuple(Me.Rows.Fixed() - 1, iCol, True)).Show(Me, New Point(e.X, e.Y))
                    Else
                        If _ctxMenu Is Nothing Then
                            _ctxMenu = ControlHelper.GetContextMenu(Me)
                        Else
                            ' On reuse, the two last items of the menu are removed before
                            ' BeforeContextMenuIsShown is raised again.
                            _ctxMenu.MenuItems.RemoveAt(_ctxMenu.MenuItems.Count() - 1)
                            _ctxMenu.MenuItems.RemoveAt(_ctxMenu.MenuItems.Count() - 1)
                        End If

                        RaiseEvent BeforeContextMenuIsShown(Me, New CustomMenuItemEventArgs(_ctxMenu))

                        _ctxMenu.Show(Me, New Point(e.X, e.Y))
                    End If

                End If

            Catch ex As Exception
                ' Any failure closes the formula editor before it is reported.
                _Editor.Visible = False
                ClientHelper.HandleException(ex)
            Finally
                Me.Cursor = Cursors.Default()
            End Try
        End Sub

#End Region

#Region " Check whether clicked on fixed area "

        ''' <summary>
        ''' True for row-header cells and for column-header rows 1 and below. Row 0, negative
        ''' columns and the top-left block are excluded.
        ''' </summary>
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        <ObjectiveAttribute("Check if user clicked on fixed area, i.e. where members are displayed")> _
        Private Function FixedAreaWasClicked(ByVal Row As Integer, ByVal Col As Integer) As Boolean
            Try
                Try
                    Dim check As Boolean = False
                    If (Col < Me.Cols.Fixed() And Row >= Me.Rows.Fixed() And Col > -1) Or (Row < Me.Rows.Fixed() And Col >= Me.Cols.Fixed() And Row > 0) Then
                        check = True
                    End If
                    Return check
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                End Try
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
            End Try
        End Function

#End Region

#Region "Sort Levels"

        <ObjectiveAttribute("Sort grid")> _
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        Public Sub Sort(ByVal Row As Integer, ByVal Col As Integer)
            Try
                Dim i As Integer
                Dim oMember As Member
                Dim sb As New System.Text.StringBuilder()
                Try
                    If Col >= Me.Cols.Fixed() And Row < Me.Rows.Fixed() Then
                        sb.Append("(")
                        For i = Row To Me.Rows.Fixed - 1
                            oMember = CellSet.Axes(1).Positions(Col - Me.Cols.Fixed).Members(i - 1)
                            sb.Append(oMember.UniqueName() & ",")
                        Next
                        sb.Remove(sb.Length - 1, 1)
                        sb.Append(")")

                    End If

                Catch e As Exception
                    Throw New Exception(e.Message, e)
                End Try

            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
            End Try
        End Sub

#End Region

#Region " Get and Set MemberUniqueName "

        Public Property MemberUniqueName() As String
            Get
                Try
                    Return _sMemberUniqueName
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As String)
                Try
                    _sMemberUniqueName = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

#End Region

#Region " Keyboard click event handler procedures "

        '********************************************************************
        'Purpose: To indicate whether Ctrl-key has been pressed or not
        '         Call copy and paste methods
        'Inputs: Keyboard inputs, Ctrl and shift keys
        'Returns: Nothing
        'Assumes: Nothing
        'Effects:
        '********************************************************************
        <ObjectiveAttribute("To indicate whether Ctrl-key has been pressed")> _
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        Private Sub OLAPGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
            ' Tracks Ctrl and Shift for the mouse handlers and maps Ctrl+C and Ctrl+V to Copy and
            ' Paste, so pasting also goes through the writeback prompt.
            Try
                If e.KeyCode = Keys.ControlKey Then
                    _bCtrlPressed = True
                End If

                If e.Control Then
                    If e.KeyCode = Keys.C Then
                        Me.Copy()
                    End If
                    If e.KeyCode = Keys.V Then
                        Me.Paste()
                    End If
                End If

                If e.KeyCode = Keys.ShiftKey Then
                    Me._bShiftPressed = True
                End If
            Catch e1 As Exception
                ClientHelper.HandleException(e1)
            Finally
            End Try
        End Sub

#End Region

#Region " After Scroll event handler procedure "

        ''' <summary>
        ''' Records the visible range and arms tmrScroll instead of filling cells at once.
        ''' BeforeScroll disarms the timer, so continuous scrolling keeps postponing the fill until
        ''' the timer can tick.
        ''' </summary>
        <ObjectiveAttribute("Display new data and resize levelbuttons")> _
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        Private Sub OLAPGrid_AfterScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles MyBase.AfterScroll
            Try
                Me.ScrollTipText = Nothing
                ' _bScrollAllowed is False while DisplayData rebuilds the grid, so scrolls caused
                ' by the rebuild do not arm the timer.
                If _bScrollAllowed Then
                    _r = Nothing
                    _r.c1 = Me.LeftCol
                    _r.c2 = Me.RightCol
                    _r.r1 = Me.TopRow
                    _r.r2 = Me.BottomRow
                    tmrScroll.Enabled = True
                End If
            Catch e1 As Exception
            Finally
            End Try
        End Sub

#End Region

#Region " Mouse Enter event handler procedure "

        '****************************************************
        ' Purpose : To display data in grid if dirty
        '****************************************************
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        <ObjectiveAttribute("To display data in grid if dirty")> _
        Public Sub OLAPGrid_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        End Sub

#End Region

        Public Function GetMemberNameList() As MemberNameList
            Return _olapData.MemberNameList
        End Function

        ''' <summary>
        ''' When True, every row-header column except the last is hidden, and DisplayData reapplies
        ''' this after each rebuild.
        ''' </summary>
        <SaveAttribute("ShowOnlyLastDimension", True, SaveAttribute.ElementType.Node)> _
        Public Property ShowOnlyLastDimension() As Boolean
            Get
                Try
                    Return _bShowOnlyLastDimension
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Boolean)
                Try
                    _bShowOnlyLastDimension = Value
                    ShowOnlyLastDimensionImpl(Value)
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Example: with Cols.Fixed 3, columns 0 and 1 are hidden or shown and column 2 always
        ''' stays visible.
        ''' </summary>
        Private Sub ShowOnlyLastDimensionImpl(ByVal show As Boolean)
            Try
                For i As Integer = 0 To Me.Cols.Fixed - 2
                    Me.Cols(i).Visible = Not show
                Next
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub

        Public Property DataFetched() As Boolean
            Get
                Try
                    Return _bDataFetched
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Get
            Set(ByVal Value As Boolean)
                Try
                    _bDataFetched = Value
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                Finally
                End Try
            End Set
        End Property

#Region " BeforeScrollTip "

        ''' <summary>
        ''' Builds the scroll tip from the row-header members of the row being scrolled to, one
        ''' "LevelName: Caption" line per member. Any failure, such as a row above the data area, is
        ''' swallowed and leaves the tip empty.
        ''' </summary>
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        <ObjectiveAttribute("To show level and member caption in tooltip")> _
        Private Sub OLAPGrid_BeforeScrollTip(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles MyBase.BeforeScrollTip
            Try
                Dim i As Integer
                Dim oMember As Member
                Dim sb As New System.Text.StringBuilder
                Try
                    For i = 0 To Me.Cols.Fixed - 1
                        oMember = CellSet.Axes(0).Positions(e.Row - Me.Rows.Fixed).Members(i)
                        sb.Append(oMember.LevelName & ": " & oMember.Caption & ControlChars.Lf)
                    Next
                    Me.ScrollTipText = sb.ToString
                Catch ex As Exception
                    Throw New Exception(ex.Message, ex)
                End Try
            Catch ex As Exception
            Finally
            End Try
        End Sub

#End Region

#Region " Is Member Selected "

        ''' <summary>
        ''' Linear search of the selection by unique name.
        ''' </summary>
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        <ObjectiveAttribute("To determine whether a member is selected by user in grid")> _
        Private Function IsMemberSelected(ByVal oMember As Member) As Boolean
            Try
                Try
                    Dim bSelected As Boolean = False
                    Dim i As Integer
                    Dim sUniqueName As String
                    For i = 0 To _selectedMembers.Count - 1
                        sUniqueName = CType(_selectedMembers(i), SelectedMember).UniqueName
                        If sUniqueName = oMember.UniqueName Then
                            bSelected = True
                            Exit For
                        End If
                    Next
                    Return bSelected
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                End Try
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
            End Try
        End Function

#End Region

#Region " Slider "

        ''' <summary>
        ''' Same field as ConditionalColorer, exposed here as Object.
        ''' </summary>
        Public Property Slider() As Object
            Get
                Return _slider
            End Get
            Set(ByVal Value As Object)
                _slider = Value
            End Set
        End Property

        Public Property DrawFromSlider() As Boolean
            Get
                Return _bDrawFromSlider
            End Get
            Set(ByVal Value As Boolean)
                _bDrawFromSlider = Value
            End Set
        End Property
#End Region

#Region " DrawBarChart "

        ''' <summary>
        ''' Setting the flag repaints the grid at once, and so does setting DrawPercentageFigures
        ''' below.
        ''' </summary>
        Public Property DrawBarChartInGrid() As Boolean
            Get
                Return _bDrawBarChart
            End Get
            Set(ByVal Value As Boolean)
                _bDrawBarChart = Value
                Me.Refresh()
            End Set
        End Property

        Public Property DrawPercentageFigures() As Boolean
            Get
                Return _bdrawPercentageFigures
            End Get
            Set(ByVal value As Boolean)
                _bdrawPercentageFigures = value
                Me.Refresh()
            End Set
        End Property

#End Region

#Region " Is Even "

        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        <ObjectiveAttribute("To determine whether row number is even or not")> _
        Private Function IsEven(ByVal Number As Integer) As Boolean
            Try
                Try
                    If Number Mod 2 = 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Catch e As Exception
                    Throw New Exception(e.Message, e)
                End Try
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
            End Try
        End Function

#End Region

#Region " BeforeSort "

        ''' <summary>
        ''' Every sort request is cancelled. GetMember and the other lookups map grid rows straight
        ''' to cellset positions, and sorted rows would break that mapping.
        ''' </summary>
        <ObjectiveAttribute("To cancel sort")> _
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        Private Sub OLAPGrid_BeforeSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles MyBase.BeforeSort
            Try
                e.Cancel = True
            Catch e1 As Exception
            Finally
            End Try
        End Sub

#End Region

#Region " Determine whether writeback is possible "

        ''' <summary>
        ''' Returns True for every database except the one named in the literal here. For that
        ''' database, each header member of the cell must be a leaf, except in the two listed
        ''' dimensions, where CustomColoring.ExistsMember decides. Every slicer must hold exactly
        ''' one named member, with a LevelDepth rule on one dimension that depends on the cube.
        ''' </summary>
        Private Function IsWriteable(ByVal row As Integer, ByVal col As Integer) As Boolean
            Try
                Dim bGoodToGo As Boolean = True
                If _olapData.Database = "LikviditetsPrognos" Then

                    Dim oDimCont As DimensionContainer
                    Dim iCol, iRow As Integer
                    For iCol = 0 To Me.Cols.Fixed - 1
                        oDimCont = _olapData.DimensionList.GetDimension(iCol, DimensionContainer.DimensionType.Col)
                        Dim oMember As Member = GetMember(row, iCol)
                        Select Case oDimCont.Dimension
                            Case "Redovisningsposter", "Redovisningspost"
                                bGoodToGo = CustomColoring.ExistsMember(_olapData.Cube, oMember.UniqueName)
                            Case Else
                                If oMember.ChildCount = 0 Then
                                    bGoodToGo = True
                                Else
                                    bGoodToGo = False
                                End If
                        End Select
                    Next

                    If bGoodToGo Then
                        For iRow = 1 To Me.Rows.Fixed - 1
                            oDimCont = _olapData.DimensionList.GetDimension(iRow - 1, DimensionContainer.DimensionType.Row)
                            Dim oMember As Member = GetMember(iRow, col)
                            If bGoodToGo Then
                                Select Case oDimCont.Dimension
                                    Case "Redovisningsposter", "Redovisningspost"
                                        bGoodToGo = CustomColoring.ExistsMember(_olapData.Cube, oMember.UniqueName)
                                    Case Else
                                        If oMember.ChildCount = 0 Then
                                            bGoodToGo = True
                                        Else
                                            bGoodToGo = False
                                        End If
                                End Select
                            End If
                        Next
                    End If

                    Dim oDimContWhere As DimensionContainer
                    If bGoodToGo Then
                        ' A slicer with zero or several members, or a single member with an empty
                        ' unique name, blocks writing. Later slicers may set the flag back to
                        ' True, so the last slicer examined decides.
                        For Each oDimContWhere In _olapData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Slicer)
                            If oDimContWhere.MDXList.Count() > 1 Then
                                bGoodToGo = False
                            ElseIf oDimContWhere.MDXList.Count() = 0 Then
                                bGoodToGo = False
                            ElseIf oDimContWhere.MDXList.Count() = 1 Then
                                Dim oMDXSet As MDXSet = CType(oDimContWhere.MDXList(0), MDXSet)
                                If oMDXSet.uniqueName.Length = 0 Then
                                    bGoodToGo = False
                                Else
                                    Dim sDimension As String = oDimContWhere.Dimension
                                    If sDimension = "Redovisningsposter" OrElse sDimension = "Redovisningspost" Then
                                        Dim sUniqueName As String = oMDXSet.uniqueName
                                        bGoodToGo = CustomColoring.ExistsMember(_olapData.Cube, sUniqueName)
                                    ElseIf sDimension = "Tid" Then
                                        If _olapData.Cube = "Utfall" AndAlso oMDXSet.LevelDepth <> 3 Then
                                            bGoodToGo = False
                                        End If

                                        If _olapData.Cube = "Prognos" Then
                                            If oMDXSet.LevelDepth <> 2 Then
                                                bGoodToGo = False
                                            End If
                                        End If
                                    Else
                                        bGoodToGo = True
                                    End If
                                End If
                            End If

                        Next

                    End If
                Else
                    bGoodToGo = True
                End If
                Return bGoodToGo

            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Function

#End Region

#Region " Reset Column Widths "

        ''' <summary>
        ''' Forgets the user column widths and repaints.
        ''' </summary>
        Public Sub ResetColumnWidths()
            Try
                _colWidths.Clear()
                Me.Invalidate()
            Catch e As Exception
                ClientHelper.HandleException(e)
            End Try
        End Sub

#End Region

#Region " Ctrl key is no longer pressed "

        ''' <summary>
        ''' Clears the Ctrl and Shift flags on key release. OLAPGrid_LostFocus does the same when
        ''' the key is released elsewhere.
        ''' </summary>
        <HistoryAttribute("Alex Morgan", "2002-06-09", "First version")> _
        <ObjectiveAttribute("Ctrl key is no longer pressed")> _
        Private Sub OLAPGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
            Try
                If e.KeyCode = Keys.ControlKey Then
                    Me._bCtrlPressed = False
                End If
                If e.KeyCode = Keys.ShiftKey Then
                    Me._bShiftPressed = False
                End If
            Catch e1 As Exception
                ClientHelper.HandleException(e1)
            Finally
            End Try
        End Sub

#End Region

#Region " Getter and Setter "

        Public Property AutoExecute() As Boolean
            Get
                Return _bAutoExecute
            End Get
            Set(ByVal Value As Boolean)
                _bAutoExecute = Value
            End Set
        End Property

#End Region

#Region " Drill through - detailed data from underlying table "

        ''' <summary>
        ''' Runs an MDX DRILLTHROUGH for the selected data cell through ADODB and shows the rows in
        ''' frmDrillThrough. Each slicer may contain at most one undrilled member. Errors are shown
        ''' in a message box rather than thrown.
        ''' </summary>
        Public Sub DrillThrough()
            Dim sTuple As New System.Text.StringBuilder()
            Dim oConnection As New ADODB.Connection()
            Dim oCommand As New ADODB.Command
            Dim oRecordSet As New ADODB.Recordset
            Dim sDTString As New System.Text.StringBuilder
            Try
                Me.Cursor = Cursors.WaitCursor
                ' A dirty query is re-run first, so the selected cell refers to the current query.
                If _olapData.DirtyFlag Then
                    Me.GetOLAPData()
                End If
                If Not Me.DataFetched Then
                    MessageBox.Show("You must retrieve data and select a cell to perform this action.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If _olapData.UserMDX Then
                    If General.ConvertManualQuery(_olapData) Then
                        _olapData.UserMDX = False
                        GetOLAPData()
                    Else
                        Exit Sub
                    End If
                End If

                Dim iRow As Integer = Me.RowSel
                Dim iCol As Integer = Me.ColSel

                ' Only a data cell can be drilled through.
                If iRow < Me.Rows.Fixed() Then Exit Sub
                If iCol < Me.Cols.Fixed() Then Exit Sub

                ' The statement takes the form DRILLTHROUGH MAXROWS 5000 SELECT FROM [cube] WHERE
                ' (slicer members, row-header members, column-header members). Example: slicer A,
                ' row members B and C, and column member D give WHERE (A,B,C,D).
                sTuple.Append("DRILLTHROUGH MAXROWS 5000 SELECT FROM [")
                sTuple.Append(OLAPData.Cube)
                sTuple.Append("] WHERE (")

                Dim oDimCont As DimensionContainer
                For Each oDimCont In OLAPData.DimensionList
                    If oDimCont.GetDimensionType = DimensionContainer.DimensionType.Slicer Then
                        If oDimCont.MDXList.Count > 1 Then
                            MessageBox.Show("More than one member is selected in dimension " & oDimCont.Dimension & "." & ControlChars.Lf & ControlChars.Lf & "Please, select only one member and try again.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        ElseIf oDimCont.MDXList.Count = 1 Then
                            Dim oMDXSet As MDXSet = CType(oDimCont.MDXList.Item(0), MDXSet)
                            ' A slicer entry that is a drill set rather than a single member is
                            ' refused, because the tuple needs single members.
                            If oMDXSet.DrillAction <> OLAPConstants.DrillAction.NoDrill Then
                                MessageBox.Show("Choose only one member from dimension " & oDimCont.Dimension & ".", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub

                            Else
                                sTuple.Append(oMDXSet.uniqueName)
                                sTuple.Append(",")
                            End If
                        End If
                    End If
                Next

                Dim iCount As Integer
                For iCount = 0 To Me.Cols.Fixed - 1
                    Dim oMember As Member = CellSet.Axes(0).Positions(iRow - Me.Rows.Fixed).Members(iCount)
                    sTuple.Append(oMember.UniqueName)
                    sTuple.Append(",")
                Next

                For iCount = 1 To Me.Rows.Fixed - 1
                    Dim oMember As Member = CellSet.Axes(1).Positions(iCol - Me.Cols.Fixed).Members(iCount - 1)
                    sTuple.Append(oMember.UniqueName)
                    sTuple.Append(",")
                Next

                ' Removes the trailing comma before the tuple is closed.
                sTuple = sTuple.Remove(sTuple.Length() - 1, 1)
                sTuple.Append(")")

                oConnection.ConnectionString = MDXBuilder.GetConnectionString(_olapData)
                oConnection.Open()
                oCommand.CommandText = sTuple.ToString
                oCommand.ActiveConnection = oConnection
                ' A client-side static cursor lets RecordCount return the real row count that
                ' sizes the result grid.
                oRecordSet.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                oRecordSet.Open(oCommand, , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

                If oRecordSet.RecordCount > 0 Then
                    ' An open drill-through form is reused. Only a newly created form receives the
                    ' recordset in its constructor.
                    If _frmDrillThrough Is Nothing Then
                        _frmDrillThrough = New frmDrillThrough(oRecordSet)
                    End If

                    _frmDrillThrough.flex.Rows.Count = oRecordSet.RecordCount() + 1
                    _frmDrillThrough.flex.Cols.Count = oRecordSet.Fields.Count() + 1
                    _frmDrillThrough.flex.Cols.Fixed = 1
                    _frmDrillThrough.flex.Redraw = False

                    iCount = 1
                    While Not oRecordSet.EOF()
                        Dim j As Integer
                        ' Column 0 numbers the rows from 1, and row 0 holds the field names.
                        _frmDrillThrough.flex.SetData(iCount, 0, iCount)
                        For j = 0 To oRecordSet.Fields.Count - 1
                            _frmDrillThrough.flex.SetData(0, 0, "Row Count")
                            _frmDrillThrough.flex.SetData(0, j + 1, oRecordSet.Fields.Item(j).Name)
                            _frmDrillThrough.flex.SetData(iCount, j + 1, oRecordSet.Fields(j).Value)
                        Next
                        iCount += 1
                        oRecordSet.MoveNext()

                    End While

                    _frmDrillThrough.flex.AutoSizeCols()
                    _frmDrillThrough.flex.Redraw = True
                    _frmDrillThrough.ShowDialog()
                Else
                    MessageBox.Show("There are no records associated with this value.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch e As Exception
                MessageBox.Show(e.Message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                ' The recordset and connection are closed whether the query succeeded, found
                ' nothing or failed.
                If Not oRecordSet Is Nothing AndAlso oRecordSet.State <> ADODB.ObjectStateEnum.adStateClosed Then
                    oRecordSet.Close()
                End If
                If oConnection.State <> ADODB.ObjectStateEnum.adStateClosed Then
                    oConnection.Close()
                End If
                Me.Cursor = Cursors.Default
            End Try

        End Sub

#End Region

#Region " Reset Cursor "

        ''' <summary>
        ''' Picks the cursor and, when AutoExecute is on, re-runs a dirty query as soon as the mouse
        ''' moves over the grid.
        ''' </summary>
        Private Sub OLAPGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
            Dim bCellSelected As Boolean = False
            Try
                Me.Cursor = Cursors.WaitCursor

                If _olapData.DirtyFlag And CanGetData() And _bAutoExecute Then
                    GetOLAPData()
                End If
                Dim iRow, iCol As Integer
                Dim oHTI As C1.Win.C1FlexGrid.HitTestInfo = Me.HitTest(e.X, e.Y)
                iRow = oHTI.Row
                iCol = oHTI.Column

                Dim selectedCell As Rectangle = Me.GetCellRect(iRow, iCol, False)
                If iRow = Me.RowSel And iCol = Me.ColSel Then
                    If iRow >= Me.Rows.Fixed And iCol >= Me.Cols.Fixed Then
                        ' The bottom 3 pixels of the selected data cell show a hand cursor.
                        If e.Y >= (selectedCell.Y + selectedCell.Height - 3) And e.Y <= selectedCell.Y + selectedCell.Height Then
                            Me.Cursor = Cursors.Hand
                        Else
                            Me.Cursor = Cursors.Default
                        End If
                    Else
                        Me.Cursor = Cursors.Default
                    End If
                Else
                    Me.Cursor = Cursors.Default
                End If

                ' Within 2 pixels of a header cell's right edge the cursor becomes SizeWE.
                ' MouseDown reads it to avoid opening the formula editor.
                If iRow < Me.Rows.Fixed() Then
                    If e.X > (selectedCell.Left + selectedCell.Width) - 2 And e.X < (selectedCell.Left + selectedCell.Width) + 2 Then
                        Me.Cursor = Cursors.SizeWE
                    Else
                        Me.Cursor = Cursors.Default
                    End If
                End If

            Catch e1 As Exception
                Me.Cursor = Cursors.Default
                ClientHelper.HandleException(e1)
            End Try
        End Sub

#End Region

#Region " Forms Closed event handlers "

        ''' <summary>
        ''' Clearing the field lets ShowFilter create a new form and makes MouseDown stop feeding
        ''' tuples to the closed one. The next three handlers do the same for their forms.
        ''' </summary>
        Private Sub _frmFilter_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _frmFilter.Closed
            Try
                _frmFilter = Nothing
            Catch e1 As Exception
                ClientHelper.HandleException(e1)
            End Try
        End Sub

        Private Sub _frmSort_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _frmSort.Closed
            Try
                _frmSort = Nothing
            Catch e1 As Exception
                ClientHelper.HandleException(e1)
            End Try
        End Sub

        Private Sub _frmDrillThrough_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _frmDrillThrough.Closed
            Try
                _frmDrillThrough = Nothing
            Catch e1 As Exception
                ClientHelper.HandleException(e1)
            End Try
        End Sub

        Private Sub _frmFormatting_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _frmFormatting.Closed
            Try
                _frmFormatting = Nothing
            Catch e1 As Exception
                ClientHelper.HandleException(e1)
            End Try
        End Sub

#End Region

#Region "GridResize"

        ''' <summary>
        ''' Keeps the info label centred over the grid.
        ''' </summary>
        Private Sub OLAPGrid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
            Try
                If Not _info Is Nothing Then
                    _info.Left = (Me.Width() - _info.Width) / 2
                    _info.Top = (Me.Height - _info.Height) / 2
                End If
            Catch e1 As Exception
                ClientHelper.HandleException(e1)
            End Try
        End Sub

#End Region

#Region " End Editing "

        ''' <summary>
        ''' When in-grid editing ends, every variable name in the formula text that _FormulaEdit
        ''' does not yet know is added with an empty unique name. Then frmAddFormula opens in Add
        ''' mode with all dimension and hierarchy pairs of the query. Variables added by clicking
        ''' members already carry unique names.
        ''' </summary>
        Private Sub _Editor_EndEditing(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Editor.EndEditing
            Try
                Dim frm As frmAddFormula
                Dim ofdim As DimensionContainer
                Dim oDimGroup As DimensionGroup
                Dim oDimGroupList As New ArrayList
                For Each ofdim In OLAPData.DimensionList
                    oDimGroup = New DimensionGroup(ofdim.Dimension, ofdim.Hierarchy)
                    oDimGroupList.Add(oDimGroup)
                Next

                Dim oVariableList As ArrayList = FormulaHelper.GetVariables(_FormulaEdit.Formula, False)
                Dim sVariable As String
                Dim oVariable As FormulaVariable
                For Each sVariable In oVariableList
                    If _FormulaEdit.GetVariable(sVariable) Is Nothing Then
                        oVariable = New FormulaVariable(String.Empty, sVariable)
                        _FormulaEdit.AddVariable(oVariable)
                    End If
                Next

                frm = New frmAddFormula(Me, oDimGroupList, _FormulaEdit, frmAddFormula.FormulaMode.Add)
                frm.Owner = Me.FindForm()
                frm.Show()
            Catch ex As Exception
                Throw New ApplicationException(ex.Message, ex)
            End Try
        End Sub

#End Region

#Region " Set Dirty "

        ''' <summary>
        ''' Any change to the query ends writeback mode without writing. EndWriteback re-queries,
        ''' after which the query is marked dirty and the grid repainted if it is not dirty already.
        ''' </summary>
        Private Sub _olapData_OLAPDataChanged(ByVal sender As Object, ByVal e As Brinolin.OLAP.Data.OLAPDataChangedEventArgs) Handles _olapData.OLAPDataChanged
            Try
                If Me.GetBeginWriteback Then
                    Me.EndWriteback(False)
                End If
                If Not _olapData.DirtyFlag Then
                    _olapData.DirtyFlag = True
                    Me.Invalidate(False)
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

#End Region

#Region " Scroll Timer "

        ''' <summary>
        ''' The timer fires once per scroll pause: it disables itself and fills the range recorded
        ''' by AfterScroll. Errors are ignored.
        ''' </summary>
        Private Sub tmrScroll_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrScroll.Tick
            Try
                tmrScroll.Enabled = False
                DisplayData(_r)
            Catch

            End Try
        End Sub

        Private Sub OLAPGrid_BeforeScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles MyBase.BeforeScroll
            tmrScroll.Enabled = False
        End Sub

#End Region

#Region " Column Resize, Focus and Selection "

        ''' <summary>
        ''' Records the new width of a dragged column in _colWidths and writes it back to the
        ''' column.
        ''' </summary>
        Private Sub OLAPGrid_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles MyBase.AfterResizeColumn
            Try
                Dim iWidth As Integer = Me.Cols(e.Col).Width
                _colWidths.Add(e.Col, iWidth, True)
                Me.Cols(e.Col).Width = iWidth
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

        Public ReadOnly Property WritebackValueList() As WritebackValueList
            Get
                Return _writebackValue
            End Get
        End Property

        ''' <summary>
        ''' Keys released while another control has focus never reach KeyUp, so the flags are
        ''' cleared here.
        ''' </summary>
        Private Sub OLAPGrid_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
            _bCtrlPressed = False
            _bShiftPressed = False
        End Sub

        ''' <summary>
        ''' Repaints both the old and the new selection ranges.
        ''' </summary>
        Private Sub OLAPGrid_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles MyBase.AfterSelChange
            Try
                _bMouseDown = False
                Invalidate(e.OldRange)
                Invalidate(e.NewRange)
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

        Private Sub OLAPGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles MyBase.BeforeEdit
            Try
                If _olapData.Database = "LikviditetsPrognos" And False Then
                    e.Cancel = Not IsWriteable(e.Row, e.Col)
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

#End Region

#Region " Cleanup Timer "

        ''' <summary>
        ''' Periodically closes the cellset and detaches its connection. The CellSet getter reloads
        ''' it on the next read, and errors, such as an already released cellset, are ignored.
        ''' </summary>
        Private Sub tmrCleanup_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCleanup.Tick
            Try
                _CellSet.Close()
                _CellSet.ActiveConnection = Nothing
                _CellSet = Nothing
            Catch ex As Exception
            End Try
        End Sub

#End Region

#Region " Event Handlers "

        ''' <summary>
        ''' The snapshot is taken only on the first change after a clean state. Across several
        ''' edits, _olapDataOld therefore keeps the last executed query that the grid still shows.
        ''' </summary>
        Private Sub _olapData_BeforeOLAPDataChanged(ByVal sender As Object, ByVal e As Brinolin.OLAP.Data.OLAPDataChangedEventArgs) Handles _olapData.BeforeOLAPDataChanged
            Try
                If Not _olapData.DirtyFlag Then
                    Me._olapDataOld = _olapData.GetOLAPDataCopy()
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

#End Region

#Region " Validate Edit "

        ''' <summary>
        ''' A plain number passes. Otherwise commas become dots and MDXBuilder.GetCalculatedValue
        ''' evaluates the text, whose result then replaces the editor text. Example: "1,5*2" becomes
        ''' "1.5*2", which is 3 if evaluation succeeds. Text that cannot be evaluated keeps the
        ''' editor open.
        ''' </summary>
        Private Sub OLAPGrid_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles MyBase.ValidateEdit

            Try
                Dim Value As Object = Me.Editor.Text
                Dim dValue As Double
                If ClientHelper.IsNumberValid(NumberStyles.Float, Value, dValue) Then
                    e.Cancel = False
                    Return
                End If

                Dim sExpression As String = Me.Editor.Text()
                sExpression = sExpression.Replace(",", ".")
                Dim bSuccess As Boolean = MDXBuilder.GetCalculatedValue(_olapData, dValue, sExpression)

                If bSuccess Then
                    Me.Editor.Text = dValue
                    e.Cancel = False
                Else
                    MessageBox.Show("The value you have entered is not a number or an expression that can be evaluated to a number.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                End If

            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' A value typed into a data cell in writeback mode (checked, or replaced by its calculated
        ''' result, in OLAPGrid_ValidateEdit) is queued as a writeback value. The cell's own text is
        ''' cleared again, so the cell shows the queued value until it is committed or reverted.
        ''' </summary>
        Private Sub OLAPGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
            Try
                Dim dValue As Double
                ' Only data cells are queued, and only in writeback mode. A value that is not a
                ' number is not queued but is still cleared.
                If _bBeginWriteback And e.Row >= Me.Rows.Fixed And e.Col >= Me.Cols.Fixed Then
                    If ClientHelper.IsNumberValid(NumberStyles.Float, Convert.ToString(Me.GetData(e.Row, e.Col)), dValue) Then
                        _writebackValue.Add(e.Row, e.Col, dValue)
                    End If
                    Me.SetData(e.Row, e.Col, Nothing)
                    Me.Invalidate(e.Row, e.Col)
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub

#End Region

#Region " NameSetExpression "

        ''' <summary>
        ''' Completes a drag started in MouseDown along one column-header row or one row-header
        ''' column. The dragged members, without duplicates, become the new selection and are raised
        ''' as a NamedSetClicked set. Right clicks and dirty queries are ignored.
        ''' </summary>
        Private Sub OLAPGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
            Try
                If Me._olapData.DirtyFlag Or e.Button = MouseButtons.Right Then
                    Exit Sub
                End If

                Dim oHTI As C1.Win.C1FlexGrid.HitTestInfo = Me.HitTest(e.X, e.Y)
                Dim iRow, iCol As Integer
                iRow = oHTI.Row
                iCol = oHTI.Column

                ' Column-header case: the drag must start and end on the same header row, with the
                ' start in a data column.
                If iRow < Me.Rows.Fixed And iRow > 0 And iCol >= Me.Cols.Fixed Then
                    'Column
                    If iRow = Me._iRow And Me._iCol >= Me.Cols.Fixed Then

                        Dim oDimContainer As DimensionContainer = OLAPData.DimensionList.GetDimension(iRow - 1, DimensionContainer.DimensionType.Row)
                        Dim oMember As Member
                        Dim sValue As String = String.Empty

                        If iCol < Me._iCol Then
                            Me._selectedMembers.Clear(Me)
                            Dim sb As New StringBuilder
                            sb.Append("{")

                            Dim oMembers As New ArrayList
                            ' Example: pressing on column 6 and releasing on column 4 of header
                            ' row 2 collects member 1 of column positions 4-Cols.Fixed to
                            ' 6-Cols.Fixed, skipping unique names already collected.
                            For i As Integer = iCol To Me._iCol
                                oMember = CellSet.Axes(1).Positions(i - Me.Cols.Fixed).Members(iRow - 1)
                                sValue = oMember.UniqueName
                                Dim bGoodToGo As Boolean = True

                                Dim sMember As String
                                For Each sMember In oMembers
                                    If sMember = sValue Then bGoodToGo = False
                                Next

                                If bGoodToGo Then
                                    _selectedMembers.Add(New SelectedMember(oDimContainer.Dimension, oDimContainer.Hierarchy, oMember.Caption, oMember.UniqueName, oMember.LevelDepth, iRow, i, oMember.ChildCount))
                                    oMembers.Add(sValue)
                                    sb.Append(sValue)
                                    sb.Append(",")
                                End If
                            Next
                            ' Removes the last comma and closes the set, so three members give
                            ' "{a,b,c}".
                            sb = sb.Remove(sb.Length - 1, 1)
                            sb.Append("}")
                            RaiseEvent NamedSetClicked(Me, New NamedSetEventArgs(String.Empty, oDimContainer.Dimension, oDimContainer.Hierarchy, sb.ToString(), NamedSet.NamedSetLocation.Client))

                            Me.Refresh()

                        ElseIf iCol > Me._iCol Then
                            Me._selectedMembers.Clear(Me)
                            Dim sb As New StringBuilder
                            sb.Append("{")
                            Dim oMembers As New ArrayList
                            For i As Integer = Me._iCol To iCol
                                oMember = CellSet.Axes(1).Positions(i - Me.Cols.Fixed).Members(iRow - 1)
                                sValue = oMember.UniqueName
                                Dim bGoodToGo As Boolean = True

                                Dim sMember As String
                                For Each sMember In oMembers
                                    If sMember = sValue Then bGoodToGo = False
                                Next

                                If bGoodToGo Then
                                    _selectedMembers.Add(New SelectedMember(oDimContainer.Dimension, oDimContainer.Hierarchy, oMember.Caption, oMember.UniqueName, oMember.LevelDepth, iRow, i, oMember.ChildCount))
                                    oMembers.Add(sValue)
                                    sb.Append(sValue)
                                    sb.Append(",")
                                End If
                            Next
                            sb = sb.Remove(sb.Length - 1, 1)
                            sb.Append("}")

                            RaiseEvent NamedSetClicked(Me, New NamedSetEventArgs(String.Empty, oDimContainer.Dimension, oDimContainer.Hierarchy, sb.ToString(), NamedSet.NamedSetLocation.Client))

                            Me.Refresh()
                        End If
                    End If

                ElseIf iRow >= Me.Rows.Fixed And iRow <= Me.Rows.Count - 1 And iCol < Me.Cols.Fixed Then
                    'Row
                    If iCol = Me._iCol And Me._iRow >= Me.Rows.Fixed Then

                        ' Row-header case: the drag stays in one header column, and rows are
                        ' collected between press and release in the same way.
                        Dim oDimContainer As DimensionContainer = OLAPData.DimensionList.GetDimension(iCol, DimensionContainer.DimensionType.Col)
                        Dim oMember As Member
                        Dim sValue As String = String.Empty

                        If iRow < Me._iRow Then
                            Me._selectedMembers.Clear()
                            Dim sb As New StringBuilder
                            sb.Append("{")

                            Dim oMembers As New ArrayList
                            For i As Integer = iRow To Me._iRow
                                oMember = CellSet.Axes(0).Positions(i - Me.Rows.Fixed).Members(iCol)
                                sValue = oMember.UniqueName
                                Dim bGoodToGo As Boolean = True

                                Dim sMember As String
                                For Each sMember In oMembers
                                    If sMember = sValue Then bGoodToGo = False
                                Next

                                If bGoodToGo Then
                                    _selectedMembers.Add(New SelectedMember(oDimContainer.Dimension, oDimContainer.Hierarchy, oMember.Caption, oMember.UniqueName, oMember.LevelDepth, i, iCol, oMember.ChildCount))
                                    oMembers.Add(sValue)
                                    sb.Append(sValue)
                                    sb.Append(",")
                                End If
                            Next
                            sb = sb.Remove(sb.Length - 1, 1)
                            sb.Append("}")
                            RaiseEvent NamedSetClicked(Me, New NamedSetEventArgs(String.Empty, oDimContainer.Dimension, oDimContainer.Hierarchy, sb.ToString(), NamedSet.NamedSetLocation.Client))
                            Me.Refresh()

                        ElseIf iRow > Me._iRow Then
                            Me._selectedMembers.Clear()
                            Dim sb As New StringBuilder
                            sb.Append("{")
                            Dim oMembers As New ArrayList
                            For i As Integer = Me._iRow To iRow
                                oMember = CellSet.Axes(0).Positions(i - Me.Rows.Fixed).Members(iCol)
                                ' In this direction consecutive repeats are also skipped by
                                ' comparing with the previous unique name, before the duplicate
                                ' list is checked.
                                If oMember.UniqueName <> sValue Then
                                    sValue = oMember.UniqueName
                                    sValue = oMember.UniqueName
                                    Dim bGoodToGo As Boolean = True

                                    Dim sMember As String
                                    For Each sMember In oMembers
                                        If sMember = sValue Then bGoodToGo = False
                                    Next

                                    If bGoodToGo Then
                                        _selectedMembers.Add(New SelectedMember(oDimContainer.Dimension, oDimContainer.Hierarchy, oMember.Caption, oMember.UniqueName, oMember.LevelDepth, i, iCol, oMember.ChildCount))
                                        oMembers.Add(sValue)
                                        sb.Append(sValue)
                                        sb.Append(",")
                                    End If
                                End If
                            Next
                            sb = sb.Remove(sb.Length - 1, 1)
                            sb.Append("}")
                            RaiseEvent NamedSetClicked(Me, New NamedSetEventArgs(String.Empty, oDimContainer.Dimension, oDimContainer.Hierarchy, sb.ToString(), NamedSet.NamedSetLocation.Client))
                            Me.Refresh()
                        End If
                    End If
                End If

                ' Resetting the start cell means a later MouseUp can only match after a new
                ' MouseDown.
                Me._iRow = -1
                Me._iCol = -1
            Catch e1 As Exception
                ClientHelper.HandleException(e1)
            End Try
        End Sub

#End Region

    End Class

End Namespace
