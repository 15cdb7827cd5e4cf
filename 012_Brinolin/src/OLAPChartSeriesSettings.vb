' Defines a chart data point and a chart series type that carry extra OLAP fields, and a grid
' control that holds one row of display settings for each chart series. The grid keeps a fixed
' layout: header row 0, then one row per series, then a short yellow separator row at Rows.Count -
' 2 that can't be selected or edited, and last an "All Series" row at Rows.Count - 1. Enum cells
' and color cells are edited through two shared combo boxes. After each selection change, one of
' them is moved over the selected cell, and its choice is written back into that cell before the
' selection moves. A value changed in the "All Series" row is copied into the same column of every
' series row, and GetSeriesSettings reads a row back as a ChartSeriesSettings.
Imports System.Windows.Forms
Imports System.Drawing
Imports C1.Win.C1FlexGrid
Imports System.ComponentModel
Imports Dundas.Charting.WinControl
Imports Brinolin.GUI.Controls


''' <summary>
''' Chart point that also stores a unique name, a child count, a level depth, a tuple and a
''' drilled-down flag. The class only keeps these values, and all chart behavior is inherited
''' unchanged.
''' </summary>
Public Class OLAPDataPoint
    Inherits DataPoint

    Private m_sUniqueName As String
    Private m_iChildCount As Integer
    Private m_iLevelDepth As Integer
    Private m_sTuple As String
    Private _bDrilledDown As Boolean


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Sets four of the five fields, so Tuple stays Nothing until its property is assigned. The
    ''' base DataPoint constructor runs implicitly before these assignments.
    ''' </summary>
    Public Sub New(ByVal drilledDown As Boolean, ByVal UniqueName As String, ByVal ChildCount As Integer, ByVal LevelDepth As Integer)
        Try
            m_sUniqueName = UniqueName
            m_iChildCount = ChildCount
            m_iLevelDepth = LevelDepth
            _bDrilledDown = drilledDown
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub
    Public Property LevelDepth() As Integer
        Get
            Try
                Return m_iLevelDepth
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                m_iLevelDepth = Value
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Set
    End Property

    Public Property Tuple() As String
        Get
            Try
                Return m_sTuple
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                m_sTuple = Value
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Set
    End Property

    Public Property ChildCount() As Integer
        Get
            Try
                Return m_iChildCount
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                m_iChildCount = Value
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Set
    End Property

    Public Property DrilledDown() As Boolean
        Get
            Return _bDrilledDown
        End Get
        Set(ByVal Value As Boolean)
            _bDrilledDown = Value
        End Set
    End Property


    Public Property UniqueName() As String
        Get
            Try
                Return m_sUniqueName
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                m_sUniqueName = Value
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Set
    End Property

End Class

Public Class OLAPSeries
    Inherits Dundas.Charting.WinControl.Series
    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

End Class

''' <summary>
''' ColInfo values double as grid column numbers, so column 0 is the fixed series-name column and
''' the editable settings sit in columns 1 to 6.
''' </summary>
Public Class OLAPChartSeriesSettings
    Inherits C1FlexGrid

    ''' <summary>
    ''' The member order must match the header text written in Initialize, because each member is
    ''' cast to and compared with a column index.
    ''' </summary>
    Enum ColInfo
        SeriesName
        ChartType
        XAxisType
        YAxisType
        SeriesColor
        Gradient
        PointWidth
    End Enum

    ''' <summary>
    ''' Overlay editors: _cmbColor serves the Series Color column, and _cmbData is refilled with
    ''' enum names for the Chart Type, axis and Gradient columns. Both are children of the grid and
    ''' start hidden.
    ''' </summary>
    Private WithEvents _cmbColor As ColorComboBox
    Private WithEvents _cmbData As ComboBox

    Private _enmColInfoEdit As ColInfo
    ''' <summary>
    ''' Set while the name-based AddSeries calls the row-based one, so that the inner call leaves
    ''' the event handlers detached and doesn't change the selection.
    ''' </summary>
    Private _bFillingRows As Boolean

    Public Sub New()

        MyBase.New()

        ' Get a style object.
        Dim edit As C1.Win.C1FlexGrid.CellStyle = MyBase.Styles.Add("EmptyRow")

        ' Set its BackColor property to a more visible color.
        edit.BackColor = Color.LightYellow


        _cmbColor = New ColorComboBox
        _cmbData = New ComboBox

        _cmbColor.Font = Me.Font
        _cmbData.Font = Me.Font
        _cmbData.DropDownStyle = ComboBoxStyle.DropDownList
        ' This item lets FindString in AddSeries match "Automatic" and lets an "Automatic" cell
        ' show as selected in the combo.
        _cmbColor.Items.Add("Automatic")

        
        MyBase.Controls.Add(_cmbColor)
        MyBase.Controls.Add(_cmbData)
        _cmbColor.Visible = False
        _cmbData.Visible = False

        ' Initialize leaves three rows, header 0, separator 1 and "All Series" 2, which is why the
        ' style applied just after lands on Rows.Count - 2.
        Initialize()

        ' Set the empty row to have the style named "EmptyRow".
        MyBase.Rows(MyBase.Rows.Count - 2).Style = edit

    End Sub
    ''' <summary>
    ''' Gives the separator row a height of 10 and every other row the color combo's height, so the
    ''' overlaid combo fits the cell. It runs after each series insert because new rows get the
    ''' default height.
    ''' </summary>
    Private Sub SetRowHeight()
        Try
            For i As Integer = 0 To MyBase.Rows.Count - 1
                If i = MyBase.Rows.Count - 2 Then
                    MyBase.Rows(i).Height = 10
                Else
                    MyBase.Rows(i).Height = _cmbColor.Height()
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the grid to its empty layout with one column per ColInfo member (seven), one fixed
    ''' row and one fixed column. Owner draw is switched on so that OwnerDrawCell can paint the
    ''' color swatches.
    ''' </summary>
    Public Sub Initialize()
        Try
            MyBase.DrawMode = DrawModeEnum.OwnerDraw
            ' Header, separator and "All Series" rows; series rows are later inserted before the
            ' separator.
            MyBase.Rows.Count = 3
            MyBase.Clear(ClearFlags.Content)
            MyBase.Cols.Count = System.Enum.GetValues(GetType(ColInfo)).GetLength(0)
            MyBase.Rows.Fixed = 1
            MyBase.Cols.Fixed = 1
            MyBase.SelectionMode = SelectionModeEnum.Cell
            MyBase.AllowResizing = AllowResizingEnum.Columns
            MyBase.AllowSorting = AllowSortingEnum.None

            MyBase.AllowDragging = AllowDraggingEnum.None
            MyBase.SetData(0, 0, "Series")
            MyBase.SetData(0, 1, "Chart Type")
            MyBase.SetData(0, 2, "X-Axis")
            MyBase.SetData(0, 3, "Y-Axis")
            MyBase.SetData(0, 4, "Series Color")
            MyBase.SetData(0, 5, "Gradient")
            MyBase.SetData(0, 6, "Point Width")
            AddHandler MyBase.AfterSelChange, AddressOf Me.OLAPChartSeriesSettings_AfterSelChange
            AddHandler MyBase.BeforeSelChange, AddressOf Me.OLAPChartSeriesSettings_BeforeSelChange
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub AddEventHandlers()
        AddHandler MyBase.AfterSelChange, AddressOf Me.OLAPChartSeriesSettings_AfterSelChange
        AddHandler MyBase.BeforeSelChange, AddressOf Me.OLAPChartSeriesSettings_BeforeSelChange
    End Sub
    Private Sub RemoveEventHandlers()
        RemoveHandler MyBase.AfterSelChange, AddressOf Me.OLAPChartSeriesSettings_AfterSelChange
        RemoveHandler MyBase.BeforeSelChange, AddressOf Me.OLAPChartSeriesSettings_BeforeSelChange
    End Sub

    ''' <summary>
    ''' Writes a settings row at the given index with the label "All Series". The name-based
    ''' overload uses it to mirror the newest series into the last row. Handlers are detached first
    ''' so these writes don't trigger selection handling.
    ''' </summary>
    Public Sub AddSeries(ByVal row As Integer, ByVal chartType As SeriesChartType, ByVal xaxis As AxisType, ByVal yaxis As AxisType, ByVal seriesColor As Color, ByVal gradient As GradientType, ByVal pointWidth As Integer)
        Try
            Try
                RemoveEventHandlers()
                MyBase.SetData(row, 0, "All Series")
                MyBase.SetData(row, 1, chartType.ToString)
                MyBase.SetData(row, 2, xaxis.ToString)
                MyBase.SetData(row, 3, yaxis.ToString)
                ' Any color whose name differs from Transparent's is stored as "Automatic"; only
                ' Transparent keeps its own name.
                If seriesColor.Name <> Color.Transparent.Name Then
                    MyBase.SetData(row, 4, "Automatic")
                Else
                    MyBase.SetData(row, 4, seriesColor.Name)
                End If
                MyBase.SetData(row, 5, gradient.ToString)
                MyBase.SetData(row, 6, pointWidth.ToString)
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        Finally
            ' When this call is nested inside the name-based AddSeries, reattaching the handlers
            ' and selecting the row are left to that method's Finally.
            If Not _bFillingRows Then
                AddEventHandlers()
                MyBase.RowSel = row
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a row for a named series just above the separator and fills it, then copies the same
    ''' settings into the "All Series" row. Example: from the empty layout (Count 3), Insert(1)
    ''' makes Count 4, so the new row is 4 - 3 = 1, the separator moves to row 2 and "All Series" to
    ''' row 3.
    ''' </summary>
    Public Sub AddSeries(ByVal series As String, ByVal chartType As SeriesChartType, ByVal xaxis As AxisType, ByVal yaxis As AxisType, ByVal seriesColor As Color, ByVal gradient As GradientType, ByVal pointWidth As Integer)
        Dim row As Integer
        Try
            RemoveEventHandlers()
            MyBase.Rows.Insert(MyBase.Rows.Count - 2)
            row = MyBase.Rows.Count - 3
            MyBase.SetData(row, 0, series)
            MyBase.SetData(row, 1, chartType.ToString)
            MyBase.SetData(row, 2, xaxis.ToString)
            MyBase.SetData(row, 3, yaxis.ToString)
            ' FindString looks for an item that starts with the color's name, case-insensitively;
            ' a color with no such item is stored as "Automatic".
            If _cmbColor.FindString(seriesColor.Name) < 0 Then
                MyBase.SetData(row, 4, "Automatic")
            Else
                MyBase.SetData(row, 4, seriesColor.Name)
            End If
            MyBase.SetData(row, 5, gradient.ToString)
            MyBase.SetData(row, 6, pointWidth.ToString)
            _bFillingRows = True
            ' Each added series overwrites the "All Series" row, so that row ends up holding the
            ' settings of the series added last.
            AddSeries(MyBase.Rows.Count - 1, chartType, xaxis, yaxis, seriesColor, gradient, pointWidth)
            SetRowHeight()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            ' Runs even on failure: it clears the flag, reattaches the handlers and selects the
            ' new row.
            _bFillingRows = False
            AddEventHandlers()
            MyBase.RowSel = row
        End Try
    End Sub

    ''' <summary>
    ''' Searches column 0 from row 1 for an exact, case-sensitive match without wrapping around;
    ''' FindRow gives -1 when nothing matches.
    ''' </summary>
    Private Function GetSeriesRow(ByVal series As String) As Integer
        Try
            Return MyBase.FindRow(series, 1, 0, True, True, False)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Function GetSeriesSettings(ByVal seriesName As String) As ChartSeriesSettings
        Dim row As Integer
        Dim ret As ChartSeriesSettings
        Try
            row = GetSeriesRow(seriesName)
            ' Row 0 is the header and -1 means the name wasn't found, so in both cases ret stays
            ' Nothing.
            If row > 0 And row < MyBase.Rows.Count Then
                ret = GetSeriesSettings(row)
            End If
            Return ret
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds settings from the row's cell text and returns Nothing for the header row or an index
    ''' outside the grid. The enum and color cells are passed as strings, and the Point Width cell
    ''' is converted to Integer here.
    ''' </summary>
    Public Function GetSeriesSettings(ByVal row As Integer) As ChartSeriesSettings
        Dim ret As ChartSeriesSettings
        Try
            If row > 0 And row < MyBase.Rows.Count Then
                ret = New ChartSeriesSettings(CType(GetData(row, ColInfo.ChartType), String), CType(GetData(row, ColInfo.XAxisType), String), CType(GetData(row, ColInfo.YAxisType), String), CType(GetData(row, ColInfo.SeriesColor), String), CType(GetData(row, ColInfo.Gradient), String), CType(GetData(row, ColInfo.PointWidth), Integer))
            End If
            Return ret
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Hides both combos, then shows the one that matches the column over the cell's display
    ''' rectangle. Series Name and Point Width have no combo, so both stay hidden and Point Width is
    ''' typed into the grid's own editor.
    ''' </summary>
    Private Sub MoveCombobox(ByVal row As Integer, ByVal col As Integer)
        Dim chartID As ComboBox
        Try
            _cmbColor.Visible = False
            _cmbData.Visible = False
            Select Case col
                Case ColInfo.ChartType, ColInfo.XAxisType, ColInfo.YAxisType, ColInfo.Gradient
                    chartID = _cmbData
                Case ColInfo.SeriesColor
                    chartID = _cmbColor
            End Select
            If Not chartID Is Nothing Then
                Dim rect As Rectangle = GetCellRectDisplay(row, col, True, True)
                chartID.Location = New Point(rect.X, rect.Y)
                chartID.Size = New Size(rect.Width, rect.Height)
                chartID.Visible = True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refills _cmbData with the enum member names for the column and leaves it empty for any other
    ''' column. Clearing drops the previous selection, so SetSeriesSettings must run afterwards to
    ''' pick the current value.
    ''' </summary>
    Private Sub FillCombo(ByVal col As Integer)
        Try
            _cmbData.Items.Clear()
            Select Case col
                Case ColInfo.ChartType
                    _cmbData.Items.AddRange([Enum].GetNames(GetType(SeriesChartType)))
                Case ColInfo.Gradient
                    _cmbData.Items.AddRange([Enum].GetNames(GetType(GradientType)))
                Case ColInfo.XAxisType, ColInfo.YAxisType
                    _cmbData.Items.AddRange([Enum].GetNames(GetType(AxisType)))
            End Select
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Preselects the combo item that matches the stored value of the selected cell. The selected
    ''' item then equals the cell text, so on the "All Series" row the SelectedIndexChanged this
    ''' raises makes SaveCurrentSetting return early instead of rewriting.
    ''' </summary>
    Private Sub SetSeriesSettings(ByVal row As Integer)
        Dim currSettings As ChartSeriesSettings
        Try

            currSettings = GetSeriesSettings(row)
            If Not currSettings Is Nothing Then
                Select Case MyBase.ColSel
                    Case ColInfo.ChartType
                        _cmbData.SelectedItem = currSettings.chartType.ToString
                    Case ColInfo.Gradient
                        _cmbData.SelectedItem = currSettings.Gradient.ToString
                    Case ColInfo.SeriesColor
                        _cmbColor.SelectedItem = currSettings.SeriesColor.Name
                    Case ColInfo.XAxisType
                        _cmbData.SelectedItem = currSettings.XAxis.ToString
                    Case ColInfo.YAxisType
                        _cmbData.SelectedItem = currSettings.YAxis.ToString
                End Select
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the overlay for the newly selected cell in this order: fill the item list, position
    ''' and show the combo, then select the current value. The separator row is skipped here too.
    ''' </summary>
    Private Sub OLAPChartSeriesSettings_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs)
        Try
            If MyBase.RowSel = MyBase.Rows.Count - 2 Then Return
            _enmColInfoEdit = CType(MyBase.ColSel, ColInfo)
            FillCombo(e.NewRange.c1)
            MoveCombobox(MyBase.RowSel, MyBase.ColSel)
            SetSeriesSettings(MyBase.RowSel)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Autosizes all columns, then adds 20 to columns 1 through Cols.Count - 2. This leaves the
    ''' fixed name column and the last column (Point Width) at their autosized width; with seven
    ''' columns, columns 1 to 5 are widened.
    ''' </summary>
    Public Sub SizeCols()
        Try
            MyBase.AutoSizeCols()
            For i As Integer = 1 To MyBase.Cols.Count - 2
                MyBase.Cols(i).Width = MyBase.Cols(i).Width + 20
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks selecting the separator row. For any other target, RowSel and ColSel still point at
    ''' the cell being left, so SaveCurrentSetting commits the combo choice into that cell before
    ''' the selection moves.
    ''' </summary>
    Private Sub OLAPChartSeriesSettings_BeforeSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs)
        Try

            If e.NewRange.r1 = MyBase.Rows.Count - 2 Then
                e.Cancel = True
                Return
            End If
            SaveCurrentSetting()
            e.Cancel = False
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Writes the visible combo's choice into the selected cell and does nothing when it already
    ''' equals the cell's text. On the "All Series" row, the value also goes into the same column of
    ''' every series row, rows 1 through Rows.Count - 3. With two series (Count 5) that is rows 1
    ''' and 2, leaving out the separator at row 3.
    ''' </summary>
    Public Sub SaveCurrentSetting()

        Dim currVal As String
        Try
            currVal = CType(GetData(MyBase.RowSel, MyBase.ColSel), String)
            If _cmbColor.Visible AndAlso _cmbColor.SelectedItem = currVal Then
                Return
            ElseIf _cmbData.Visible AndAlso _cmbData.SelectedItem = currVal Then
                Return
            End If
            ' Series row: if neither combo is visible nothing is written here, because the grid's
            ' own editor has already stored the value.
            If MyBase.RowSel <> MyBase.Rows.Count - 1 Then
                If _cmbColor.Visible Then
                    SetData(MyBase.RowSel, MyBase.ColSel, _cmbColor.SelectedItem)
                    Return
                ElseIf _cmbData.Visible Then
                    SetData(MyBase.RowSel, MyBase.ColSel, _cmbData.SelectedItem)
                    Return
                End If
            Else
                If _cmbColor.Visible Then
                    SetData(MyBase.RowSel, MyBase.ColSel, _cmbColor.SelectedItem)
                ElseIf _cmbData.Visible Then
                    SetData(MyBase.RowSel, MyBase.ColSel, _cmbData.SelectedItem)
                End If
                Dim i As Integer
                For i = 1 To MyBase.Rows.Count - 3
                    If _cmbColor.Visible Then
                        SetData(i, MyBase.ColSel, _cmbColor.SelectedItem)
                    ElseIf _cmbData.Visible Then
                        SetData(i, MyBase.ColSel, _cmbData.SelectedItem)
                    Else
                        ' No combo is shown (the Point Width column, or a form not on screen), so the
                        ' "All Series" row's own value of this column is what gets copied.
                        SetData(i, MyBase.ColSel, GetData(MyBase.RowSel, MyBase.ColSel))
                    End If
                Next
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the visible combo aligned with its cell when the grid scrolls.
    ''' </summary>
    Private Sub OLAPChartSeriesSettings_AfterScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles MyBase.AfterScroll
        Try
            If _cmbColor.Visible Or _cmbData.Visible Then
                MoveCombobox(MyBase.RowSel, MyBase.ColSel)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' A column resize shifts or resizes cell rectangles, so the visible combo is placed again.
    ''' </summary>
    Private Sub OLAPChartSeriesSettings_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles MyBase.AfterResizeColumn
        Try
            If _cmbColor.Visible Or _cmbData.Visible Then
                MoveCombobox(MyBase.RowSel, MyBase.ColSel)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Point Width has no combo, so after the grid editor commits, this call copies the value to
    ''' every series when the edit was made on the "All Series" row.
    ''' </summary>
    Private Sub OLAPChartSeriesSettings_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles MyBase.AfterEdit
        Try
            If e.Col = ColInfo.PointWidth Then
                SaveCurrentSetting()
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Paints the Series Color cells of data rows as swatches. "Automatic" cells draw normally with
    ''' their text. Any other name fills the cell, inset by 2 pixels per side, with that named color
    ''' and draws only the border, so the text is hidden. A 100 x 20 cell at (0,0) gets a 96 x 16
    ''' swatch at (2,2).
    ''' </summary>
    Private Sub OLAPChartSeriesSettings_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles MyBase.OwnerDrawCell
        Dim clr As Color
        Dim crect As Rectangle
        Dim clrName As String
        Try
            If e.Col = ColInfo.SeriesColor And e.Row > 0 And e.Row <> MyBase.Rows.Count - 2 Then
                clrName = CType(GetData(e.Row, e.Col), String)
                If clrName = "Automatic" Then
                    e.DrawCell(DrawCellFlags.All)
                    e.Handled = True
                    Return
                Else
                    clr = Color.FromName(clrName)
                    crect = e.Bounds
                    crect = New Rectangle(crect.X + 2, crect.Y + 2, crect.Width - 4, crect.Height - 4)
                    Using br As New SolidBrush(clr)
                        e.Graphics.FillRectangle(br, crect)
                    End Using
                    e.DrawCell(DrawCellFlags.Border)
                End If
            Else
                e.DrawCell(DrawCellFlags.All)
            End If
            ' Marks the cell as painted in every branch, so the grid does not draw its default
            ' content over the swatch.
            e.Handled = True
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a committed grid edit only as a whole number of zero or more; the message box
    ''' appears only when the edit is cancelled.
    ''' </summary>
    Private Sub OLAPChartSeriesSettings_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles MyBase.ValidateEdit
        Dim tp As Object
        Dim sg As Double
        Dim msg As String
        Try
            tp = Editor.Text
            ' ClientHelper.IsNumberValid judges the text under integer style, and sg is then
            ' tested as the parsed number.
            If ClientHelper.IsNumberValid(Globalization.NumberStyles.Integer, tp, sg) Then
                If sg < 0 Then
                    msg = "Value cannot be lower than zero."
                    e.Cancel = True
                Else
                    e.Cancel = False
                End If
            Else
                ' Non-numeric text is replaced with the cell's stored value before the edit is
                ' cancelled.
                Editor.Text = CStr(GetData(e.Row, e.Col))
                e.Cancel = True
                msg = "Value must be numeric and must not contain any decimals."
            End If
            If e.Cancel Then MessageBox.Show(msg, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Handles both combos. On the "All Series" row a choice is applied at once, so every series
    ''' updates. On a series row the value waits until BeforeSelChange saves it as the selection
    ''' leaves the cell.
    ''' </summary>
    Private Sub _cmbColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cmbColor.SelectedIndexChanged, _cmbData.SelectedIndexChanged
        Try
            If MyBase.RowSel = MyBase.Rows.Count - 1 Then
                SaveCurrentSetting()
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Cancels editing on the separator row; every other cell may enter edit mode.
    ''' </summary>
    Private Sub OLAPChartSeriesSettings_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles MyBase.BeforeEdit
        Try
            If e.Row = MyBase.Rows.Count - 2 Then
                e.Cancel = True
            Else
                e.Cancel = False
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
End Class
