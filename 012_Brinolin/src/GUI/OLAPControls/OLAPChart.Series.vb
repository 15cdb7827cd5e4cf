Imports Brinolin.OLAP.Data

#Const debug = DEBUG

Namespace GUI.OLAPControls

    Partial Public Class OLAPChart

        ''' <summary>
        ''' Fills the chart from CellSet. Series j is column position Axes(1).Positions(j) and point i
        ''' of each series is row position Axes(0).Positions(i), the order the legend, drill, tooltip
        ''' and writeback code read them in. A point carries the innermost member of its row position
        ''' for drilling, its captions as axis label and its unique names as tuple; an empty cell is 0.
        ''' The series already at index j is reused, so its type, axes, colour, gradient and point
        ''' width survive a refresh; a new series gets the chart's current type. With a conditional
        ''' colorer, points take the colour of their value.
        ''' </summary>
        Public Sub AddSeries()
#If Not debug Then
            Try
#End If
                Dim cs As ADOMD.Cellset = Me.CellSet
                Dim ser As Dundas.Charting.WinControl.Series
                Dim dp As OLAPDataPoint
                Dim pos As ADOMD.Position
                Dim m As ADOMD.Member
                Dim v As Object
                Dim clr As Color
                Dim i, j As Integer
                ' The dragged point and the sum boxes belong to the points being replaced.
                _dp = Nothing
                _chartSumRectangles.Clear()
                For j = 0 To cs.Axes(1).Positions.Count - 1
                    If j < Me.Series.Count Then
                        ser = Me.Series(j)
                        ser.Points.Clear()
                        ser.Name = GetUniqueSeriesName(GetPositionText(cs.Axes(1).Positions(j), False), j)
                    Else
                        ser = New OLAPSeries(GetUniqueSeriesName(GetPositionText(cs.Axes(1).Positions(j), False), j))
                        ser.Type = _seriesChartType
                        Me.Series.Add(ser)
                    End If
                    For i = 0 To cs.Axes(0).Positions.Count - 1
                        pos = cs.Axes(0).Positions(i)
                        m = pos.Members(pos.Members.Count - 1)
                        dp = New OLAPDataPoint(m.DrilledDown, m.UniqueName, m.ChildCount, m.LevelDepth)
                        dp.AxisLabel = GetPositionText(pos, False)
                        dp.Tuple = GetPositionText(pos, True)
                        v = cs.Item(i, j).Value
                        If Not v Is Nothing AndAlso Not TypeOf v Is String AndAlso IsNumeric(v) Then dp.YValues(0) = CDbl(v)
                        If OLAPGrid.GetConditionalColor(_condColorer, dp.YValues(0), clr) Then dp.Color = clr
                        ser.Points.Add(dp)
                    Next
                Next
                ' Series of a larger earlier result are dropped.
                For j = Me.Series.Count - 1 To cs.Axes(1).Positions.Count Step -1
                    Me.Series.RemoveAt(j)
                Next
                If Not _SeriesSel Is Nothing AndAlso Me.Series.IndexOf(_SeriesSel) < 0 Then _SeriesSel = Nothing
                Me.FormatDatapointLabels()
                RaiseEvent SeriesAdded(Me, New System.EventArgs)
                RaiseEvent DataRetrieved(Me, New System.EventArgs)
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

        ''' <summary>
        ''' Member names of a position joined with ", ", or its unique names joined with "," (a tuple).
        ''' </summary>
        Private Function GetPositionText(ByVal pos As ADOMD.Position, ByVal uniqueNames As Boolean) As String
            Dim sb As New System.Text.StringBuilder
            For Each mem As ADOMD.Member In pos.Members
                If sb.Length <> 0 Then sb.Append(IIf(uniqueNames, ",", ", "))
                If uniqueNames Then
                    sb.Append(mem.UniqueName)
                Else
                    sb.Append(_olapData.MemberNameList.GetMemberName(mem.Caption, mem.UniqueName))
                End If
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Applies a chart template saved by the serializer in TemplateMode: the saved appearance goes
        ''' onto the existing areas and series by position, and the data stays.
        ''' </summary>
        Public Sub LoadTemplate(ByVal fileName As String)
#If Not debug Then
            Try
#End If
                Using reader As New IO.StreamReader(fileName)
                    Me.Serializer.IgnoreUnknownXmlAttributes = True
                    Me.Serializer.Load(reader)
                End Using
                Me.Refresh()
#If Not debug Then
            Catch exc As Exception
                Throw New Exception(exc.Message, exc)
            End Try
#End If
        End Sub

    End Class

End Namespace
