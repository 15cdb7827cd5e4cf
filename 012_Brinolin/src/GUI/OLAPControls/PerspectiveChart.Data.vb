Imports Brinolin.OLAP.Data

Namespace GUI.OLAPControls
Partial Public Class PerspectiveChart

    ''' <summary>
    ''' Plots row position Axes(0).Positions(i) as point i of series 0, at x = its value for the
    ''' first measure (Axes(1) position 0) and y = its value for the second; Transposed swaps the
    ''' two. A point carries the innermost member of its position for Isolate and Eliminate, and an
    ''' empty cell counts as 0. The axes get the measure names as titles and fixed ranges that hold
    ''' every point, from 0 (or the smallest value, if negative) to a tenth beyond the largest; the
    ''' correlation line runs across them. A correlation line that was shown is drawn again.
    ''' </summary>
    Public Sub AddData()
        Dim s As Dundas.Charting.WinControl.Series
        Dim dp As OLAPDataPoint
        Dim pos As ADOMD.Position
        Dim m As ADOMD.Member
        Dim xs(), ys() As Double
        Dim ix, i As Integer
        Try
            Series.Clear()
            _dpSel = Nothing
            _points.Clear()
            If CellSet.Axes.Count <> 2 OrElse CellSet.Axes(1).Positions.Count <> 2 OrElse CellSet.Axes(0).Positions.Count = 0 Then Exit Sub
            ix = If(_bChartTransposed, 1, 0)
            Dim oDim As DimensionContainer = _od.DimensionList.GetDimension(0, DimensionContainer.DimensionType.Col)
            s = Series.Add(If(oDim Is Nothing, "Default", oDim.Dimension))
            s.Type = Dundas.Charting.WinControl.SeriesChartType.Point
            ReDim xs(CellSet.Axes(0).Positions.Count - 1)
            ReDim ys(CellSet.Axes(0).Positions.Count - 1)
            For i = 0 To CellSet.Axes(0).Positions.Count - 1
                pos = CellSet.Axes(0).Positions(i)
                m = pos.Members(pos.Members.Count - 1)
                dp = New OLAPDataPoint(m.DrilledDown, m.UniqueName, m.ChildCount, m.LevelDepth)
                xs(i) = GetNumber(CellSet.Item(i, ix).Value)
                ys(i) = GetNumber(CellSet.Item(i, 1 - ix).Value)
                dp.XValue = xs(i)
                dp.YValues(0) = ys(i)
                s.Points.Add(dp)
            Next
            SetXAxisTitle(GetMeasureName(ix))
            SetYAxisTitle(GetMeasureName(1 - ix))
            SetAxisRange(ChartAreas("Default").AxisX, xs)
            SetAxisRange(ChartAreas("Default").AxisY, ys)
            If _bCorrelationLineAdded Then AddCorrelation()
            RaiseEvent DataRetrieved(Me, New System.EventArgs)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Function GetMeasureName(ByVal index As Integer) As String
        Dim pos As ADOMD.Position = CellSet.Axes(1).Positions(index)
        Dim m As ADOMD.Member = pos.Members(pos.Members.Count - 1)
        Return _od.MemberNameList.GetMemberName(m.Caption, m.UniqueName)
    End Function

    Private Shared Sub SetAxisRange(ByVal axis As Dundas.Charting.WinControl.Axis, ByVal values() As Double)
        Dim min As Double = Math.Min(0, values.Min())
        Dim max As Double = Math.Max(0, values.Max())
        If max = min Then max = min + 1
        Dim margin As Double = (max - min) / 10
        axis.Minimum = If(min < 0, min - margin, 0)
        axis.Maximum = max + margin
    End Sub

    ''' <summary>
    ''' A cell value as a number; an empty or text value gives 0.
    ''' </summary>
    Private Shared Function GetNumber(ByVal value As Object) As Double
        If value Is Nothing OrElse TypeOf value Is String OrElse Not IsNumeric(value) Then Return 0
        Return CDbl(value)
    End Function

End Class
End Namespace
