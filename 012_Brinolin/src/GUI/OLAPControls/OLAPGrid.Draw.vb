Imports C1.Win.C1FlexGrid
Imports Brinolin.OLAP.Data
Imports System.Drawing.Drawing2D

Namespace GUI.OLAPControls

    Partial Public Class OLAPGrid

#Region " Owner Draw "

        ''' <summary>
        ''' Sum and largest absolute value of each data column of the cellset on screen, keyed by
        ''' column position. The bar charts and percentage figures read them, and a new cellset
        ''' starts a new table.
        ''' </summary>
        Private _colStats As Hashtable
        Private _colStatsCellSet As ADOMD.Cellset

        ''' <summary>
        ''' Paints every cell once data has been fetched: row 0 holds the function cell, header cells
        ''' the indented member captions with their drill glyph, and data cell (r, c) the value of
        ''' Axes(0).Positions(r - Rows.Fixed) by Axes(1).Positions(c - Cols.Fixed), or the value queued
        ''' for writeback there. The corner cells keep the grid's own painting.
        ''' </summary>
        Private Sub OLAPGrid_OwnerDrawCell(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs) Handles MyBase.OwnerDrawCell
            Try
                If Not _bDataFetched Or e.Row < 0 Or e.Col < 0 Then Exit Sub
                If e.Row = 0 Then
                    DrawFunctionCell(e)
                ElseIf e.Row >= Me.Rows.Fixed And e.Col >= Me.Cols.Fixed Then
                    DrawDataCell(e)
                ElseIf FixedAreaWasClicked(e.Row, e.Col) Then
                    DrawMemberCell(e)
                End If
            Catch ex As Exception
                ' A cell that cannot be painted is left to the grid's own painting.
            End Try
        End Sub

        ''' <summary>
        ''' The prompt of the function cell is left out while DrawFormulaText is off.
        ''' </summary>
        Private Sub DrawFunctionCell(ByVal e As OwnerDrawCellEventArgs)
            e.DrawCell(DrawCellFlags.Background Or DrawCellFlags.Border)
            If e.Col = 0 And _bDrawFormulaText Then
                DrawText(e, Convert.ToString(Me.GetData(0, 0)), Color.Gray, StringAlignment.Near)
            End If
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Member colours, or the selected-member colours for a member in the selection. A member
        ''' with children gets a plus box (minus once drilled down) on the spot OLAPGrid_MouseDown
        ''' tests, inside the caption's indent; a formula member gets the calculation image there.
        ''' </summary>
        Private Sub DrawMemberCell(ByVal e As OwnerDrawCellEventArgs)
            Dim oMember As ADOMD.Member = GetMember(e.Row, e.Col)
            Dim bSelected As Boolean = Not oMember Is Nothing AndAlso IsMemberSelected(oMember)
            If bSelected Then
                FillGradient(e, _ColorSelectedMember1, _ColorSelectedMember2)
                DrawText(e, Convert.ToString(Me.GetData(e.Row, e.Col)), _colorSelectedMemberFG, StringAlignment.Near)
            Else
                FillGradient(e, _ColorMember1, _ColorMember2)
                DrawText(e, Convert.ToString(Me.GetData(e.Row, e.Col)), _ColorMemberFG, StringAlignment.Near)
            End If
            If Not oMember Is Nothing Then
                Dim r As Rectangle = Me.GetCellRect(e.Row, e.Col, False)
                Dim box As New Rectangle(r.X + 10 + (oMember.LevelDepth + 1) * 8, Convert.ToInt32(r.Y + (r.Height / 2) - 4), 8, 8)
                If oMember.ChildCount <> 0 Then
                    e.Graphics.FillRectangle(Brushes.White, box)
                    e.Graphics.DrawRectangle(Pens.Gray, box)
                    e.Graphics.DrawLine(Pens.Black, box.X + 2, box.Y + 4, box.Right - 2, box.Y + 4)
                    If Not oMember.DrilledDown Then e.Graphics.DrawLine(Pens.Black, box.X + 4, box.Y + 2, box.X + 4, box.Bottom - 2)
                ElseIf _olapData.FormulaList.ExistsByUniqueName(oMember.UniqueName) And imgListCalc.Images.Count <> 0 Then
                    e.Graphics.DrawImage(imgListCalc.Images(0), box.X - 4, box.Y - 4)
                End If
            End If
            e.DrawCell(DrawCellFlags.Border)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Background: the selection colours, else the alternate-row colours (the second pair on odd
        ''' rows while ColorUnevenRows is on), with the conditional colour of a numeric value over them.
        ''' Then the bar (length |value| / largest |value| of the column), the percentage figure (value /
        ''' column sum), a hatch over a queued writeback value and a tint while the definition is dirty.
        ''' </summary>
        Private Sub DrawDataCell(ByVal e As OwnerDrawCellEventArgs)
            Dim cs As ADOMD.Cellset = Me.CellSet
            Dim iPos As Integer = e.Row - Me.Rows.Fixed
            Dim iColPos As Integer = e.Col - Me.Cols.Fixed
            If iPos >= cs.Axes(0).Positions.Count Or iColPos >= cs.Axes(1).Positions.Count Then Exit Sub
            Dim wb As WritebackValue = _writebackValue.FindWriteback(e.Row, e.Col)
            Dim value As Object
            If wb Is Nothing Then value = cs.Item(iPos, iColPos).Value Else value = wb.Value
            Dim bNumeric As Boolean = IsNumber(value)
            Dim sel As CellRange = Me.Selection
            Dim bSelected As Boolean = e.Row >= sel.r1 And e.Row <= sel.r2 And e.Col >= sel.c1 And e.Col <= sel.c2
            Dim foreColor As Color
            Dim clr As Color
            If bSelected Then
                FillGradient(e, _ColorSelection1, _ColorSelection2)
                foreColor = _ColorSelectionFG
            ElseIf _bColorUnEvenRows And Not IsEven(iPos) Then
                FillGradient(e, _ColorAlternate2Color1, _ColorAlternate2Color2)
                foreColor = _ColorAlternate2FGColor
            Else
                FillGradient(e, _ColorAlternate1Color1, _ColorAlternate1Color2)
                foreColor = _ColorAlternate1FGColor
            End If
            If Not bSelected And bNumeric AndAlso GetConditionalColor(_slider, CDbl(value), clr) Then
                Using br As New SolidBrush(clr)
                    e.Graphics.FillRectangle(br, e.Bounds)
                End Using
            End If
            If bNumeric And (_bDrawBarChart Or _bdrawPercentageFigures) Then
                Dim stats() As Double = GetColumnStats(cs, iColPos)
                Dim bar As New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 3, 0, e.Bounds.Height - 6)
                If stats(1) <> 0 Then bar.Width = CInt((e.Bounds.Width - 4) * Math.Abs(CDbl(value)) / stats(1))
                If _bDrawBarChart And bar.Width > 0 And bar.Height > 0 Then
                    _oLinearBrush = New LinearGradientBrush(bar, _cmbBarColor1, _cmbBarColor2, LinearGradientMode.Vertical)
                    e.Graphics.FillRectangle(_oLinearBrush, bar)
                    _oLinearBrush.Dispose()
                    Using pn As New Pen(_ColorBarFG)
                        e.Graphics.DrawRectangle(pn, bar)
                    End Using
                End If
                If _bdrawPercentageFigures And stats(0) <> 0 Then
                    DrawText(e, (CDbl(value) / stats(0)).ToString("0.0%"), foreColor, StringAlignment.Near)
                End If
            End If
            If Not wb Is Nothing Then
                If _oHatchBrush Is Nothing Then _oHatchBrush = New HatchBrush(HatchStyle.Percent20, _ColorSelection1, Color.Transparent)
                e.Graphics.FillRectangle(_oHatchBrush, e.Bounds)
            End If
            If _olapData.DirtyFlag Then
                Using br As New SolidBrush(Color.FromArgb(60, _colorDirty))
                    e.Graphics.FillRectangle(br, e.Bounds)
                End Using
            End If
            DrawText(e, GetCellText(e.Row, e.Col), foreColor, StringAlignment.Far)
            e.DrawCell(DrawCellFlags.Border)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Text of data cell (row, col) as painted: a value queued for writeback as typed, else the
        ''' cell value formatted by FormatValue. Empty for header cells and empty cells.
        ''' </summary>
        Public Function GetCellText(ByVal row As Integer, ByVal col As Integer) As String
            Try
                If row < Me.Rows.Fixed Or col < Me.Cols.Fixed Then Return String.Empty
                Dim wb As WritebackValue = _writebackValue.FindWriteback(row, col)
                If Not wb Is Nothing Then Return wb.Value.ToString()
                Dim oCell As ADOMD.Cell = Me.CellSet.Item(row - Me.Rows.Fixed, col - Me.Cols.Fixed)
                Return FormatValue(oCell.Value, oCell.FormattedValue)
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Function

        ''' <summary>
        ''' Number settings of the definition behind the figures (the old one while dirty, as in
        ''' CellSet). The cube's FormattedValue is shown when UseServerFormatting is on, when no
        ''' setting is made, or when the query already carries them (IsFormattedByQuery). Otherwise
        ''' the value is divided by DivideByNumber and written with CustomFormat, or with NoOfDecimals
        ''' in the FORMAT_STRING MDXBuilder would use ("0.00" for 2). Text values are shown as they are.
        ''' </summary>
        Private Function FormatValue(ByVal value As Object, ByVal formattedValue As String) As String
            If Not IsNumber(value) Then Return Convert.ToString(value)
            Dim od As OLAPData = _olapData
            If od.DirtyFlag And Not _olapDataOld Is Nothing Then od = _olapDataOld
            If od.UseServerFormatting Or IsFormattedByQuery(od) Or Not (od.NoOfDecimals <> -1 Or od.DivideByEnabled Or od.CustomFormattingEnabled) Then
                Return formattedValue
            End If
            Dim d As Double = CDbl(value)
            If od.DivideByEnabled And od.DivideByNumber <> 0 Then d = d / od.DivideByNumber
            If od.CustomFormattingEnabled Then Return d.ToString(od.CustomFormat)
            If od.NoOfDecimals > 0 Then Return d.ToString("0." & New String("0"c, od.NoOfDecimals))
            If od.NoOfDecimals = 0 Then Return d.ToString("0")
            Return d.ToString("#,##0.00")
        End Function

        ''' <summary>
        ''' MDXBuilder writes the decimals, divide-by and custom format into an [Aggregation] member of
        ''' every slicer dimension other than Measures, and a percentage calculation into its own
        ''' member with the PERCENT format, so the cube's FormattedValue already shows them.
        ''' </summary>
        Private Shared Function IsFormattedByQuery(ByVal od As OLAPData) As Boolean
            If od.UserMDX Then Return False
            If od.PercentageCalc <> OLAPData.PercentageCalculation.None Then Return True
            For Each oDim As DimensionContainer In od.DimensionList.GetDimensions(DimensionContainer.DimensionType.Slicer)
                If oDim.Dimension <> "Measures" Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Colour of a value from a conditional colorer. The filter slider colours only once one of
        ''' its end colours is chosen, the rule its ColorChanged event follows.
        ''' </summary>
        Friend Shared Function GetConditionalColor(ByVal colorer As IConditionalColoring, ByVal value As Double, ByRef color As Color) As Boolean
            If colorer Is Nothing Then Return False
            If TypeOf colorer Is OLAPFilterSlider Then
                Dim oSlider As ColorSlider = CType(colorer, OLAPFilterSlider).Slider
                If oSlider.MinColor.Name = "Transparent" And oSlider.MaxColor.Name = "Transparent" Then Return False
            End If
            color = colorer.GetColor(CSng(value))
            Return True
        End Function

        Private Function GetColumnStats(ByVal cs As ADOMD.Cellset, ByVal iColPos As Integer) As Double()
            If Not cs Is _colStatsCellSet Then
                _colStats = New Hashtable
                _colStatsCellSet = cs
            End If
            Dim stats() As Double = CType(_colStats(iColPos), Double())
            If stats Is Nothing Then
                stats = New Double() {0, 0}
                For i As Integer = 0 To cs.Axes(0).Positions.Count - 1
                    Dim v As Object = cs.Item(i, iColPos).Value
                    If IsNumber(v) Then
                        stats(0) += CDbl(v)
                        stats(1) = Math.Max(stats(1), Math.Abs(CDbl(v)))
                    End If
                Next
                _colStats(iColPos) = stats
            End If
            Return stats
        End Function

        Private Shared Function IsNumber(ByVal value As Object) As Boolean
            Return Not value Is Nothing AndAlso Not TypeOf value Is String AndAlso IsNumeric(value)
        End Function

        Private Sub FillGradient(ByVal e As OwnerDrawCellEventArgs, ByVal color1 As Color, ByVal color2 As Color)
            If e.Bounds.Width <= 0 Or e.Bounds.Height <= 0 Then Exit Sub
            Using br As New LinearGradientBrush(e.Bounds, color1, color2, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(br, e.Bounds)
            End Using
        End Sub

        Private Sub DrawText(ByVal e As OwnerDrawCellEventArgs, ByVal text As String, ByVal foreColor As Color, ByVal alignment As StringAlignment)
            If text Is Nothing OrElse text.Length = 0 Then Exit Sub
            Using sf As New StringFormat(StringFormatFlags.NoWrap), br As New SolidBrush(foreColor)
                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = alignment
                sf.Trimming = StringTrimming.EllipsisCharacter
                e.Graphics.DrawString(text, Me.Font, br, New RectangleF(e.Bounds.X + 2, e.Bounds.Y, e.Bounds.Width - 4, e.Bounds.Height), sf)
            End Using
        End Sub

#End Region

    End Class

End Namespace
