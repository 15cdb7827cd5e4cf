' Stand-in for the Dundas Chart for WinForms library (Dundas.Charting.WinControl), written from how this
' program calls it: a plain GDI+ picture of what the program put into the chart (titles, legend, areas with
' axes, and a mark per data point: columns/bars, lines, points, areas, pie slices or polar points by chart type). It also
' records where everything was drawn, for HitTest and the axis/coordinate conversions.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Linq

Namespace Dundas.Charting.WinControl

    Friend Class HitRegion
        Friend ReadOnly Shape As GraphicsPath
        Friend ReadOnly Result As HitTestResult

        Friend Sub New(shape As GraphicsPath, result As HitTestResult)
            Me.Shape = shape : Me.Result = result
        End Sub
    End Class

    Friend Class ChartPainter
        Private Shared ReadOnly Palette() As Color = {Color.SteelBlue, Color.DarkOrange, Color.ForestGreen, Color.Firebrick,
            Color.MediumPurple, Color.Goldenrod, Color.Teal, Color.Sienna, Color.HotPink, Color.SlateGray}
        Private ReadOnly _c As Chart
        Private ReadOnly _g As Graphics
        Private ReadOnly _w, _h As Single
        Friend ReadOnly Hits As New List(Of HitRegion)

        Friend Sub New(chart As Chart, g As Graphics, size As Size)
            _c = chart : _g = g : _w = Math.Max(1, size.Width) : _h = Math.Max(1, size.Height)
        End Sub

        Friend Sub Draw()
            Dim r As New RectangleF(0, 0, _w, _h)
            Using b As Brush = MakeBrush(r, _c.BackColor, _c.BackGradientEndColor, _c.BackGradientType)
                _g.FillRectangle(b, r)
            End Using
            If _c.BackImage <> "" AndAlso File.Exists(_c.BackImage) Then
                Using img As Image = Image.FromFile(_c.BackImage)
                    _g.DrawImage(img, r)
                End Using
            End If
            If _c.BorderSkin.SkinStyle <> BorderSkinStyle.None Then
                Dim style() As Border3DStyle = {Border3DStyle.Flat, Border3DStyle.Etched, Border3DStyle.Raised, Border3DStyle.Sunken}
                ControlPaint.DrawBorder3D(_g, Rectangle.Round(r), style(_c.BorderSkin.SkinStyle))
                r.Inflate(-4, -4)
            End If
            r.Inflate(-6, -6)
            For Each t As Title In _c.Titles
                If t.Visible AndAlso t.Text <> "" Then r = DrawTitle(t, r)
            Next
            For Each l As Legend In _c.Legends
                If l.Enabled Then r = DrawLegend(l, r)
            Next
            Dim areas() As ChartArea = _c.ChartAreas.ToArray
            For i As Integer = 0 To areas.Length - 1
                Dim a As ChartArea = areas(i)
                If a.Position.Auto Then
                    Dim h As Single = r.Height / areas.Length
                    a.Position.SetAuto(New RectangleF(r.X * 100 / _w, (r.Y + i * h) * 100 / _h, r.Width * 100 / _w, h * 100 / _h))
                End If
                Dim p As RectangleF = a.Position.ToRectangleF
                DrawArea(a, New RectangleF(p.X * _w / 100, p.Y * _h / 100, p.Width * _w / 100, p.Height * _h / 100),
                         If(i = 0, _c.Series.ToList, New List(Of Series)))
            Next
        End Sub

        Private Sub AddHit(r As RectangleF, result As HitTestResult)
            Dim path As New GraphicsPath
            path.AddRectangle(r)
            Hits.Add(New HitRegion(path, result))
        End Sub

        Private Function DrawTitle(t As Title, r As RectangleF) As RectangleF
            Dim h As Single = _g.MeasureString(t.Text, t.Font, CInt(r.Width)).Height
            Dim tr As New RectangleF(r.X, r.Y, r.Width, h)
            Using sf As New StringFormat With {.Alignment = StringAlignment.Center}
                _g.DrawString(t.Text, t.Font, Brushes.Black, tr, sf)
            End Using
            AddHit(tr, New HitTestResult With {.ChartElementType = ChartElementType.Title, .Object = t})
            Return New RectangleF(r.X, r.Y + h + 4, r.Width, r.Height - h - 4)
        End Function

        ''' <summary>Draws the legend at its docking side and returns what is left of r.</summary>
        Private Function DrawLegend(l As Legend, r As RectangleF) As RectangleF
            Dim items As New List(Of Tuple(Of String, Color, Series, Integer))
            For si As Integer = 0 To _c.Series.Count - 1
                Dim s As Series = _c.Series(si)
                If IsPie(s.Type) Then
                    For pi As Integer = 0 To s.Points.Count - 1
                        Dim p As DataPoint = s.Points(pi)
                        items.Add(Tuple.Create(If(p.AxisLabel <> "", p.AxisLabel, If(p.Label <> "", p.Label, (pi + 1).ToString)), PointColor(s, si, pi), s, pi))
                    Next
                Else
                    items.Add(Tuple.Create(s.Name, SeriesColor(s, si), s, -1))
                End If
            Next
            If items.Count = 0 Then Return r
            Dim vertical As Boolean = l.Docking = LegendDocking.Left OrElse l.Docking = LegendDocking.Right
            Dim lineH As Single = l.Font.GetHeight(_g) + 4
            Dim maxW As Single = If(vertical, r.Width / 3, r.Width) - 4
            Dim pos As New List(Of RectangleF)
            Dim x, y, boxW As Single
            For Each it In items
                Dim w As Single = Math.Min(maxW, _g.MeasureString(it.Item1, l.Font).Width + lineH + 4)
                If Not vertical AndAlso x > 0 AndAlso x + w > maxW Then x = 0 : y += lineH
                pos.Add(New RectangleF(x, y, w, lineH))
                boxW = Math.Max(boxW, x + w)
                If vertical Then y += lineH Else x += w
            Next
            Dim boxH As Single = Math.Min(If(vertical, y, y + lineH), r.Height) + 4
            boxW += 4
            Dim box As RectangleF, rest As RectangleF
            Select Case l.Docking
                Case LegendDocking.Right
                    box = New RectangleF(r.Right - boxW, Align(r.Y, r.Height, boxH, l.Alignment), boxW, boxH)
                    rest = New RectangleF(r.X, r.Y, r.Width - boxW - 4, r.Height)
                Case LegendDocking.Left
                    box = New RectangleF(r.X, Align(r.Y, r.Height, boxH, l.Alignment), boxW, boxH)
                    rest = New RectangleF(r.X + boxW + 4, r.Y, r.Width - boxW - 4, r.Height)
                Case LegendDocking.Top
                    box = New RectangleF(Align(r.X, r.Width, boxW, l.Alignment), r.Y, boxW, boxH)
                    rest = New RectangleF(r.X, r.Y + boxH + 4, r.Width, r.Height - boxH - 4)
                Case Else
                    box = New RectangleF(Align(r.X, r.Width, boxW, l.Alignment), r.Bottom - boxH, boxW, boxH)
                    rest = New RectangleF(r.X, r.Y, r.Width, r.Height - boxH - 4)
            End Select
            If l.BorderStyle <> ChartDashStyle.NotSet AndAlso Not l.BorderColor.IsEmpty Then
                Using pen As New Pen(l.BorderColor)
                    _g.DrawRectangle(pen, box.X, box.Y, box.Width, box.Height)
                End Using
            End If
            AddHit(box, New HitTestResult With {.ChartElementType = ChartElementType.Legend, .Object = l})
            Using sf As New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
                For i As Integer = 0 To items.Count - 1
                    Dim ir As New RectangleF(box.X + 2 + pos(i).X, box.Y + 2 + pos(i).Y, pos(i).Width, lineH)
                    If ir.Bottom > box.Bottom Then Exit For
                    Using b As New SolidBrush(items(i).Item2)
                        _g.FillRectangle(b, ir.X + 2, ir.Y + 3, lineH - 6, lineH - 6)
                    End Using
                    _g.DrawString(items(i).Item1, l.Font, Brushes.Black, New RectangleF(ir.X + lineH, ir.Y, ir.Width - lineH, lineH), sf)
                    AddHit(ir, New HitTestResult With {.ChartElementType = ChartElementType.LegendItem, .Series = items(i).Item3,
                        .PointIndex = items(i).Item4, .Object = New LegendItem With {.Name = items(i).Item1}})
                Next
            End Using
            Return rest
        End Function

        Private Shared Function Align(start As Single, length As Single, size As Single, a As StringAlignment) As Single
            Return If(a = StringAlignment.Near, start, If(a = StringAlignment.Center, start + (length - size) / 2, start + length - size))
        End Function

        Private Sub DrawArea(a As ChartArea, r As RectangleF, list As List(Of Series))
            If r.Width < 2 OrElse r.Height < 2 Then Return
            Using b As Brush = MakeBrush(r, a.BackColor, a.BackGradientEndColor, a.BackGradientType)
                _g.FillRectangle(b, r)
            End Using
            AddHit(r, New HitTestResult With {.ChartElementType = ChartElementType.PlottingArea, .ChartArea = a, .Object = a})
            Dim pie As Series = list.FirstOrDefault(Function(s) IsPie(s.Type))
            If pie IsNot Nothing Then
                DrawPie(a, r, pie, list.IndexOf(pie))
                Return
            End If
            If list.Any(Function(s) s.Type = SeriesChartType.Polar) Then
                DrawPolar(a, r, list)
                Return
            End If

            ' Geometry in axis units: per series and point the x value and the low/high end of its mark.
            Dim xs As New List(Of Double()), lo As New List(Of Double()), hi As New List(Of Double())
            Dim stacks As New Dictionary(Of String, Double)
            For Each s As Series In list
                Dim n As Integer = s.Points.Count, name As String = s.Type.ToString
                Dim indexed As Boolean = s.Points.All(Function(p) p.XValue = 0)
                Dim x(n - 1), l(n - 1), h(n - 1) As Double
                For i As Integer = 0 To n - 1
                    x(i) = If(indexed, i + 1, s.Points(i).XValue)
                    Dim y As Double = s.Points(i).YValues(0)
                    If name.EndsWith("100") Then
                        Dim at As Integer = i
                        Dim total As Double = list.Where(Function(t) t.Type = s.Type AndAlso t.Points.Count > at).Sum(Function(t) Math.Abs(t.Points(at).YValues(0)))
                        y = If(total = 0, 0, y / total * 100)
                    End If
                    If name.StartsWith("Stacked") Then
                        Dim key As String = name & s.YAxisType.ToString & x(i).ToString & (y >= 0).ToString
                        Dim baseV As Double = 0
                        stacks.TryGetValue(key, baseV)
                        l(i) = baseV : h(i) = baseV + y : stacks(key) = h(i)
                    ElseIf name.Contains("Column") OrElse name.Contains("Bar") OrElse name.Contains("Area") Then
                        l(i) = 0 : h(i) = y
                    Else
                        l(i) = y : h(i) = y
                    End If
                Next
                xs.Add(x) : lo.Add(l) : hi.Add(h)
            Next

            Dim horizontal As Boolean = list.Count > 0 AndAlso list(0).Type.ToString.Contains("Bar")
            For Each ax As Axis In {a.AxisX, a.AxisX2, a.AxisY, a.AxisY2}
                Dim isX As Boolean = ax.Kind = AxisName.X OrElse ax.Kind = AxisName.X2
                Dim secondary As Boolean = ax.Kind = AxisName.X2 OrElse ax.Kind = AxisName.Y2
                Dim idx As List(Of Integer) = Enumerable.Range(0, list.Count).Where(Function(i) (If(isX, list(i).XAxisType, list(i).YAxisType) = AxisType.Secondary) = secondary).ToList
                If secondary AndAlso idx.Count = 0 Then idx = Enumerable.Range(0, list.Count).ToList
                If isX Then
                    Dim indexed As Boolean = idx.All(Function(i) list(i).Points.All(Function(p) p.XValue = 0))
                    SetScale(ax, idx.SelectMany(Function(i) xs(i)), If(indexed, Math.Max(1, idx.Select(Function(i) xs(i).Length).DefaultIfEmpty(0).Max), 0))
                Else
                    SetScale(ax, idx.SelectMany(Function(i) lo(i).Concat(hi(i))), 0)
                End If
                ax.Vertical = (isX = horizontal)
            Next

            ' Axes shown, the side each lies on (0 bottom, 1 left, 2 top, 3 right) and the labels each carries.
            Dim axes() As Axis = {a.AxisX, a.AxisY, a.AxisX2, a.AxisY2}
            Dim sides() As Integer = If(horizontal, {1, 0, 3, 2}, {0, 1, 2, 3})
            Dim margin() As Single = {8, 8, 8, 8}
            Dim labels As New List(Of List(Of KeyValuePair(Of Double, String)))
            For k As Integer = 0 To 3
                Dim ax As Axis = axes(k)
                Dim kind As Integer = k
                Dim used As Boolean = list.Any(Function(s) If(kind Mod 2 = 0, s.XAxisType, s.YAxisType) = If(kind < 2, AxisType.Primary, AxisType.Secondary))
                Dim shown As Boolean = ax.Enabled = AxisEnabled.True OrElse (ax.Enabled = AxisEnabled.Auto AndAlso (used OrElse (k < 2 AndAlso list.Count = 0)))
                labels.Add(If(shown, AxisLabelList(ax, list, k Mod 2 = 0), Nothing))
                If shown Then
                    Dim ext As Single = 0
                    For Each lb In labels(k)
                        ext = Math.Max(ext, TextExtent(lb.Value, ax.LabelStyle, sides(k) Mod 2 = 0))
                    Next
                    If ax.Title <> "" Then ext += _g.MeasureString(ax.Title, ax.LabelStyle.Font).Height + 4
                    margin(sides(k)) = ext + 12
                End If
            Next
            Dim plot As New RectangleF(r.X + margin(1), r.Y + margin(2), r.Width - margin(1) - margin(3), r.Height - margin(0) - margin(2))
            If a.InnerPlotPosition.Auto Then
                a.InnerPlotPosition.SetAuto(New RectangleF((plot.X - r.X) * 100 / r.Width, (plot.Y - r.Y) * 100 / r.Height, plot.Width * 100 / r.Width, plot.Height * 100 / r.Height))
            Else
                Dim ip As RectangleF = a.InnerPlotPosition.ToRectangleF
                plot = New RectangleF(r.X + ip.X * r.Width / 100, r.Y + ip.Y * r.Height / 100, ip.Width * r.Width / 100, ip.Height * r.Height / 100)
            End If
            If plot.Width < 2 OrElse plot.Height < 2 Then Return
            For Each ax As Axis In axes
                If ax.Vertical Then ax.PixFrom = plot.Bottom : ax.PixTo = plot.Top Else ax.PixFrom = plot.Left : ax.PixTo = plot.Right
            Next

            ' Grid lines of the primary axes, then the axes with their labels.
            For Each ax As Axis In {a.AxisX, a.AxisY}
                For Each grid As Grid In {ax.MinorGrid, ax.MajorGrid}
                    If Not grid.Enabled Then Continue For
                    Dim stepV As Double = If(grid Is ax.MajorGrid, ax.ScaleStep, ax.ScaleStep / 5)
                    Dim pen As Pen = If(grid Is ax.MajorGrid, Pens.LightGray, Pens.Gainsboro)
                    For Each v As Double In Ticks(ax.ScaleMin, ax.ScaleMax, stepV)
                        Dim px As Single = ax.ToPixel(v)
                        If ax.Vertical Then _g.DrawLine(pen, plot.Left, px, plot.Right, px) Else _g.DrawLine(pen, px, plot.Top, px, plot.Bottom)
                    Next
                Next
            Next
            For k As Integer = 0 To 3
                If labels(k) IsNot Nothing Then DrawAxis(axes(k), sides(k), plot, labels(k))
            Next

            ' The marks, clipped to the area.
            Dim slots As New List(Of String)
            For si As Integer = 0 To list.Count - 1
                If IsRect(list(si).Type) AndAlso Not slots.Contains(SlotOf(list(si), si)) Then slots.Add(SlotOf(list(si), si))
            Next
            Dim oldClip As Region = _g.Clip
            _g.SetClip(r)
            For si As Integer = 0 To list.Count - 1
                Dim s As Series = list(si), name As String = s.Type.ToString, n As Integer = s.Points.Count
                Dim xa As Axis = If(s.XAxisType = AxisType.Secondary, a.AxisX2, a.AxisX)
                Dim ya As Axis = If(s.YAxisType = AxisType.Secondary, a.AxisY2, a.AxisY)
                Dim pt = Function(xv As Double, yv As Double) If(horizontal, New PointF(ya.ToPixel(yv), xa.ToPixel(xv)), New PointF(xa.ToPixel(xv), ya.ToPixel(yv)))
                Dim tops(n - 1) As PointF
                For i As Integer = 0 To n - 1
                    tops(i) = pt(xs(si)(i), hi(si)(i))
                Next
                If IsRect(s.Type) Then
                    Dim w As Single = CSng(Math.Min(Math.Abs(xa.ToPixel(xa.ScaleMin + 1) - xa.ToPixel(xa.ScaleMin)), If(horizontal, plot.Height, plot.Width) / 2) * 0.8 / slots.Count)
                    Dim pixelWidth As Integer
                    If Integer.TryParse(s("PixelPointWidth"), pixelWidth) AndAlso pixelWidth > 0 Then w = pixelWidth
                    Dim offset As Single = (slots.IndexOf(SlotOf(s, si)) - (slots.Count - 1) / 2.0F) * w
                    For i As Integer = 0 To n - 1
                        Dim p0 As PointF = pt(xs(si)(i), lo(si)(i)), p1 As PointF = tops(i)
                        DrawMark(a, s, si, i, If(horizontal,
                            RectangleF.FromLTRB(Math.Min(p0.X, p1.X), p0.Y + offset - w / 2, Math.Max(p0.X, p1.X), p0.Y + offset + w / 2),
                            RectangleF.FromLTRB(p0.X + offset - w / 2, Math.Min(p0.Y, p1.Y), p0.X + offset + w / 2, Math.Max(p0.Y, p1.Y))), False)
                    Next
                ElseIf name.Contains("Area") Then
                    If n > 0 Then
                        Dim path As New GraphicsPath
                        If name = "SplineArea" AndAlso n > 1 Then path.AddCurve(tops) Else path.AddLines(tops)
                        Dim x() As Double = xs(si), l() As Double = lo(si)
                        path.AddLines(Enumerable.Range(0, n).Reverse.Select(Function(i) pt(x(i), l(i))).ToArray)
                        path.CloseFigure()
                        Using b As Brush = PointBrush(s, path.GetBounds, SeriesColor(s, si))
                            _g.FillPath(b, path)
                        End Using
                    End If
                    For i As Integer = 0 To n - 1
                        AddHit(New RectangleF(tops(i).X - 4, tops(i).Y - 4, 8, 8), PointHit(a, s, i))
                    Next
                Else
                    If name <> "Point" AndAlso n > 1 Then
                        Using pen As New Pen(SeriesColor(s, si), Math.Max(1, s.BorderWidth))
                            If name = "Spline" Then
                                _g.DrawCurve(pen, tops)
                            ElseIf name = "StepLine" Then
                                _g.DrawLines(pen, tops.SelectMany(Function(q, i) If(i = 0, {q}, {New PointF(q.X, tops(i - 1).Y), q})).ToArray)
                            Else
                                _g.DrawLines(pen, tops)
                            End If
                        End Using
                    End If
                    For i As Integer = 0 To n - 1
                        Dim m As Single = Math.Max(If(name = "Point", 2, 8), s.Points(i).MarkerSize)
                        Dim rc As New RectangleF(tops(i).X - m / 2, tops(i).Y - m / 2, m, m)
                        If name = "Point" Then DrawMark(a, s, si, i, rc, True) Else AddHit(rc, PointHit(a, s, i))
                    Next
                End If
                For i As Integer = 0 To n - 1
                    Dim text As String = LabelText(s.Points(i))
                    If text = "" Then Continue For
                    Dim sz As SizeF = _g.MeasureString(text, _c.Font)
                    _g.DrawString(text, _c.Font, Brushes.Black, If(horizontal, New PointF(tops(i).X + 3, tops(i).Y - sz.Height / 2), New PointF(tops(i).X - sz.Width / 2, tops(i).Y - sz.Height - 2)))
                Next
            Next
            _g.Clip = oldClip
        End Sub

        ''' <summary>One column, bar or point marker: fill (colour, gradient or hatch), 3D depth, outline, hit region.</summary>
        Private Sub DrawMark(a As ChartArea, s As Series, si As Integer, i As Integer, rc As RectangleF, ellipse As Boolean)
            Dim p As DataPoint = s.Points(i), c As Color = PointColor(s, si, i)
            Dim st As ChartArea3DStyle = a.Area3DStyle
            If st.Enable3D AndAlso Not ellipse Then
                Dim d As Single = 10.0F * st.PointDepth / 100
                Dim dx As Single = CSng(d * Math.Sin(st.YAngle * Math.PI / 180)), dy As Single = CSng(-d * Math.Sin(st.XAngle * Math.PI / 180))
                Dim ex As Single = If(dx >= 0, rc.Right, rc.Left), ey As Single = If(dy <= 0, rc.Top, rc.Bottom)
                Using b As New SolidBrush(If(st.Light = LightStyle.None, c, ControlPaint.Dark(c)))
                    _g.FillPolygon(b, {New PointF(ex, rc.Top), New PointF(ex + dx, rc.Top + dy), New PointF(ex + dx, rc.Bottom + dy), New PointF(ex, rc.Bottom)})
                    _g.FillPolygon(b, {New PointF(rc.Left, ey), New PointF(rc.Left + dx, ey + dy), New PointF(rc.Right + dx, ey + dy), New PointF(rc.Right, ey)})
                End Using
            End If
            Using b As Brush = PointBrush(p, rc, c), pen As New Pen(If(p.BackHatchStyle <> ChartHatchStyle.None, Color.Black, ControlPaint.Dark(c)), Math.Max(1, p.BorderWidth))
                If ellipse Then
                    _g.FillEllipse(b, rc) : _g.DrawEllipse(pen, rc)
                Else
                    _g.FillRectangle(b, rc) : _g.DrawRectangle(pen, rc.X, rc.Y, rc.Width, rc.Height)
                End If
            End Using
            AddHit(RectangleF.Inflate(rc, 1, 1), PointHit(a, s, i))
        End Sub

        ''' <summary>The square, 80% of the area's smaller side, that a pie or polar chart fills; it becomes the inner plot.</summary>
        Private Shared Function RoundPlot(a As ChartArea, r As RectangleF) As RectangleF
            Dim d As Single = Math.Min(r.Width, r.Height) * 0.8F
            Dim pr As New RectangleF(r.X + (r.Width - d) / 2, r.Y + (r.Height - d) / 2, d, d)
            If a.InnerPlotPosition.Auto Then a.InnerPlotPosition.SetAuto(New RectangleF((pr.X - r.X) * 100 / r.Width, (pr.Y - r.Y) * 100 / r.Height, d * 100 / r.Width, d * 100 / r.Height))
            Return pr
        End Function

        ''' <summary>Polar series: the angle is the X value in degrees clockwise from the top (indexed points spread evenly), the distance from the centre follows Y on the AxisY scale.</summary>
        Private Sub DrawPolar(a As ChartArea, r As RectangleF, list As List(Of Series))
            Dim pr As RectangleF = RoundPlot(a, r)
            Dim c As New PointF(pr.X + pr.Width / 2, pr.Y + pr.Height / 2)
            Dim polar As List(Of Series) = list.Where(Function(s) s.Type = SeriesChartType.Polar).ToList
            SetScale(a.AxisY, polar.SelectMany(Function(s) s.Points.Select(Function(p) p.YValues(0))).Concat({0.0}), 0)
            a.AxisY.Vertical = True : a.AxisY.PixFrom = c.Y : a.AxisY.PixTo = pr.Y
            _g.DrawEllipse(Pens.DimGray, pr)
            For Each v As Double In Ticks(a.AxisY.ScaleMin, a.AxisY.ScaleMax, a.AxisY.ScaleStep)
                Dim rr As Single = c.Y - a.AxisY.ToPixel(v)
                If rr <= 0 Then Continue For
                _g.DrawEllipse(Pens.LightGray, c.X - rr, c.Y - rr, rr * 2, rr * 2)
                _g.DrawString(FormatValue(v, a.AxisY.LabelStyle.Format), a.AxisY.LabelStyle.Font, Brushes.DimGray, c.X + 2, c.Y - rr)
            Next
            For Each s As Series In polar
                Dim si As Integer = list.IndexOf(s), n As Integer = s.Points.Count
                Dim indexed As Boolean = s.Points.All(Function(p) p.XValue = 0)
                Dim pts(n - 1) As PointF
                For i As Integer = 0 To n - 1
                    Dim rr As Single = Math.Max(0, c.Y - a.AxisY.ToPixel(s.Points(i).YValues(0)))
                    Dim ang As Double = If(indexed, i * 360.0 / n, s.Points(i).XValue) * Math.PI / 180
                    pts(i) = New PointF(c.X + rr * CSng(Math.Sin(ang)), c.Y - rr * CSng(Math.Cos(ang)))
                Next
                If n > 1 Then
                    Using pen As New Pen(SeriesColor(s, si), Math.Max(1, s.BorderWidth))
                        _g.DrawPolygon(pen, pts)
                    End Using
                End If
                For i As Integer = 0 To n - 1
                    Dim m As Single = Math.Max(2, s.Points(i).MarkerSize)
                    DrawMark(a, s, si, i, New RectangleF(pts(i).X - m / 2, pts(i).Y - m / 2, m, m), True)
                    Dim text As String = LabelText(s.Points(i))
                    If text <> "" Then _g.DrawString(text, _c.Font, Brushes.Black, pts(i).X + m / 2, pts(i).Y - m / 2)
                Next
            Next
        End Sub

        Private Sub DrawPie(a As ChartArea, r As RectangleF, s As Series, si As Integer)
            Dim pr As RectangleF = RoundPlot(a, r)
            Dim d As Single = pr.Width
            Dim total As Double = s.Points.Sum(Function(p) Math.Abs(p.YValues(0)))
            Dim angle As Single = -90
            Dim texts As New List(Of Tuple(Of String, PointF))
            For i As Integer = 0 To s.Points.Count - 1
                Dim p As DataPoint = s.Points(i)
                Dim sweep As Single = If(total = 0, 0, CSng(Math.Abs(p.YValues(0)) / total * 360))
                If sweep <= 0 Then Continue For
                Dim mid As Double = (angle + sweep / 2) * Math.PI / 180
                Dim rr As RectangleF = pr
                If String.Equals(p("Exploded"), "true", StringComparison.OrdinalIgnoreCase) Then rr.Offset(CSng(Math.Cos(mid) * d * 0.06), CSng(Math.Sin(mid) * d * 0.06))
                Dim path As New GraphicsPath
                path.AddPie(rr.X, rr.Y, rr.Width, rr.Height, angle, sweep)
                Using b As Brush = PointBrush(p, rr, PointColor(s, si, i))
                    _g.FillPath(b, path)
                End Using
                _g.DrawPath(Pens.White, path)
                Hits.Add(New HitRegion(path, PointHit(a, s, i)))
                texts.Add(Tuple.Create(LabelText(p), New PointF(rr.X + d / 2 + CSng(Math.Cos(mid) * d * 0.36), rr.Y + d / 2 + CSng(Math.Sin(mid) * d * 0.36))))
                angle += sweep
            Next
            If s.Type = SeriesChartType.Doughnut Then
                Using b As New SolidBrush(a.BackColor)
                    _g.FillEllipse(b, pr.X + d / 4, pr.Y + d / 4, d / 2, d / 2)
                End Using
            End If
            For Each t In texts
                Dim sz As SizeF = _g.MeasureString(t.Item1, _c.Font)
                If t.Item1 <> "" Then _g.DrawString(t.Item1, _c.Font, Brushes.Black, t.Item2.X - sz.Width / 2, t.Item2.Y - sz.Height / 2)
            Next
        End Sub

        ''' <summary>Axis line, ticks, labels (skipping those that would overlap), title and arrow, on side 0 bottom, 1 left, 2 top, 3 right.</summary>
        Private Sub DrawAxis(ax As Axis, side As Integer, plot As RectangleF, labels As List(Of KeyValuePair(Of Double, String)))
            Dim edge As Single = {plot.Bottom, plot.Left, plot.Top, plot.Right}(side)
            Dim horiz As Boolean = side Mod 2 = 0
            Dim out As Single = If(side = 0 OrElse side = 3, 1, -1)
            Dim pt = Function(along As Single, across As Single) If(horiz, New PointF(along, across), New PointF(across, along))
            _g.DrawLine(Pens.DimGray, pt(ax.PixFrom, edge), pt(ax.PixTo, edge))
            If ax.Arrows = ArrowsType.Lines Then
                Dim back As Single = If(ax.PixTo > ax.PixFrom, -8, 8)
                _g.DrawLine(Pens.DimGray, pt(ax.PixTo, edge), pt(ax.PixTo + back, edge - 4))
                _g.DrawLine(Pens.DimGray, pt(ax.PixTo, edge), pt(ax.PixTo + back, edge + 4))
            End If
            Dim f As Font = ax.LabelStyle.Font, angle As Integer = ax.LabelStyle.FontAngle
            Dim lastPos As Single = Single.NaN, ext As Single = 0
            For Each lb In labels
                Dim pos As Single = ax.ToPixel(lb.Key)
                _g.DrawLine(Pens.DimGray, pt(pos, edge), pt(pos, edge + out * 4))
                Dim sz As SizeF = _g.MeasureString(lb.Value, f)
                If Not Single.IsNaN(lastPos) AndAlso Math.Abs(pos - lastPos) < If(horiz AndAlso angle = 0, sz.Width, sz.Height) Then Continue For
                lastPos = pos
                ext = Math.Max(ext, TextExtent(lb.Value, ax.LabelStyle, horiz))
                Dim st As GraphicsState = _g.Save()
                Dim anchor As PointF = pt(pos, edge + out * 6)
                _g.TranslateTransform(anchor.X, anchor.Y)
                If angle <> 0 AndAlso side = 0 Then
                    _g.RotateTransform(angle)
                    _g.DrawString(lb.Value, f, Brushes.Black, If(angle > 0, 0, -sz.Width), -sz.Height / 2)
                Else
                    Dim off As PointF = {New PointF(-sz.Width / 2, 0), New PointF(-sz.Width, -sz.Height / 2), New PointF(-sz.Width / 2, -sz.Height), New PointF(0, -sz.Height / 2)}(side)
                    _g.TranslateTransform(off.X + sz.Width / 2, off.Y + sz.Height / 2)
                    _g.RotateTransform(angle)
                    _g.DrawString(lb.Value, f, Brushes.Black, -sz.Width / 2, -sz.Height / 2)
                End If
                _g.Restore(st)
            Next
            If ax.Title <> "" Then
                Dim sz As SizeF = _g.MeasureString(ax.Title, f)
                Dim c As PointF = pt((ax.PixFrom + ax.PixTo) / 2, edge + out * (ext + 10 + sz.Height / 2))
                Dim st As GraphicsState = _g.Save()
                _g.TranslateTransform(c.X, c.Y)
                If Not horiz Then _g.RotateTransform(-90)
                _g.DrawString(ax.Title, f, Brushes.Black, -sz.Width / 2, -sz.Height / 2)
                _g.Restore(st)
            End If
        End Sub

        Private Function TextExtent(text As String, style As LabelStyle, acrossHorizontalAxis As Boolean) As Single
            Dim sz As SizeF = _g.MeasureString(text, style.Font)
            Dim rad As Double = style.FontAngle * Math.PI / 180
            Return CSng(If(acrossHorizontalAxis, Math.Abs(sz.Width * Math.Sin(rad)) + Math.Abs(sz.Height * Math.Cos(rad)),
                                                 Math.Abs(sz.Width * Math.Cos(rad)) + Math.Abs(sz.Height * Math.Sin(rad))))
        End Function

        ''' <summary>Scale of an axis from its values (or 0.5 to count + 0.5 for indexed points); Minimum/Maximum/Interval override.</summary>
        Private Shared Sub SetScale(ax As Axis, values As IEnumerable(Of Double), indexedCount As Integer)
            Dim mn As Double = 0.5, mx As Double = indexedCount + 0.5, stepV As Double = 1
            If indexedCount = 0 Then
                Dim v As List(Of Double) = values.Where(Function(d) Not Double.IsNaN(d) AndAlso Not Double.IsInfinity(d)).ToList
                mn = If(v.Count > 0, v.Min, 0) : mx = If(v.Count > 0, v.Max, 1)
                If mx = mn Then mn -= 1 : mx += 1
                stepV = Nice((mx - mn) / 5)
                mn = Math.Floor(mn / stepV) * stepV : mx = Math.Ceiling(mx / stepV) * stepV
            End If
            If Not Double.IsNaN(ax.Minimum) Then mn = ax.Minimum
            If Not Double.IsNaN(ax.Maximum) Then mx = ax.Maximum
            If mx <= mn Then mx = mn + 1
            If ax.Interval > 0 Then
                stepV = ax.Interval
            ElseIf indexedCount = 0 Then
                stepV = Nice((mx - mn) / 5)
            End If
            ax.ScaleMin = mn : ax.ScaleMax = mx : ax.ScaleStep = stepV
        End Sub

        Private Shared Function Nice(raw As Double) As Double
            Dim mag As Double = Math.Pow(10, Math.Floor(Math.Log10(raw)))
            Dim f As Double = raw / mag
            Return mag * If(f <= 1, 1, If(f <= 2, 2, If(f <= 5, 5, 10)))
        End Function

        Private Shared Function Ticks(mn As Double, mx As Double, stepV As Double) As List(Of Double)
            Dim res As New List(Of Double)
            If Not (stepV > 0) OrElse (mx - mn) / stepV > 1000 Then Return res
            Dim first As Double = Math.Ceiling(mn / stepV - 0.000001) * stepV
            Dim k As Integer = 0
            While first + k * stepV <= mx + stepV * 0.000001
                res.Add(first + k * stepV) : k += 1
            End While
            Return res
        End Function

        ''' <summary>Labels of an axis: on X the AxisLabel of the point at an index position, otherwise the formatted value.</summary>
        Private Shared Function AxisLabelList(ax As Axis, list As List(Of Series), isX As Boolean) As List(Of KeyValuePair(Of Double, String))
            Dim secondary As Boolean = ax.Kind = AxisName.X2 OrElse ax.Kind = AxisName.Y2
            Dim own As List(Of Series) = list.Where(Function(s) (s.XAxisType = AxisType.Secondary) = secondary).ToList
            Dim res As New List(Of KeyValuePair(Of Double, String))
            For Each v As Double In Ticks(ax.ScaleMin, ax.ScaleMax, If(ax.LabelStyle.Interval > 0, ax.LabelStyle.Interval, ax.ScaleStep))
                Dim text As String = Nothing
                If isX AndAlso v = Math.Floor(v) AndAlso v >= 1 Then
                    text = own.Where(Function(s) v <= s.Points.Count AndAlso s.Points(CInt(v) - 1).XValue = 0).
                               Select(Function(s) s.Points(CInt(v) - 1).AxisLabel).FirstOrDefault(Function(t) t <> "")
                End If
                res.Add(New KeyValuePair(Of Double, String)(v, If(text, FormatValue(v, ax.LabelStyle.Format))))
            Next
            Return res
        End Function

        Friend Shared Function FormatValue(v As Double, format As String) As String
            If String.IsNullOrEmpty(format) Then Return Math.Round(v, 10).ToString
            Return If(format.Contains("{"), String.Format(format, v), v.ToString(format))
        End Function

        Private Shared Function LabelText(p As DataPoint) As String
            Return If(p.Label <> "", p.Label, If(p.ShowLabelAsValue, FormatValue(p.YValues(0), p.LabelFormat), ""))
        End Function

        Private Shared Function PointHit(a As ChartArea, s As Series, i As Integer) As HitTestResult
            Return New HitTestResult With {.ChartElementType = ChartElementType.DataPoint, .ChartArea = a, .Series = s, .PointIndex = i, .Object = s.Points(i)}
        End Function

        Private Shared Function IsPie(t As SeriesChartType) As Boolean
            Return t = SeriesChartType.Pie OrElse t = SeriesChartType.Doughnut
        End Function

        Private Shared Function IsRect(t As SeriesChartType) As Boolean
            Return t.ToString.Contains("Column") OrElse t.ToString.Contains("Bar")
        End Function

        ''' <summary>Columns stand side by side: each unstacked series has its own slot, stacked series of one type share one.</summary>
        Private Shared Function SlotOf(s As Series, index As Integer) As String
            Return If(s.Type.ToString.StartsWith("Stacked"), s.Type.ToString, "#" & index)
        End Function

        Private Shared Function SeriesColor(s As Series, si As Integer) As Color
            Return If(s.Color.IsEmpty, Palette(si Mod Palette.Length), s.Color)
        End Function

        Private Shared Function PointColor(s As Series, si As Integer, i As Integer) As Color
            Dim p As DataPoint = s.Points(i)
            If p.IsSet("Color") AndAlso Not p.Color.IsEmpty Then Return p.Color
            Return If(IsPie(s.Type), Palette(i Mod Palette.Length), SeriesColor(s, si))
        End Function

        Private Shared Function PointBrush(p As DataPointAttributes, r As RectangleF, c As Color) As Brush
            If p.BackHatchStyle <> ChartHatchStyle.None Then
                Return New HatchBrush(CType([Enum].Parse(GetType(HatchStyle), p.BackHatchStyle.ToString), HatchStyle), Color.Black, c)
            End If
            Return MakeBrush(r, c, If(p.BackGradientType = GradientType.None, Color.Empty, ControlPaint.LightLight(c)), p.BackGradientType)
        End Function

        Friend Shared Function MakeBrush(r As RectangleF, c1 As Color, c2 As Color, t As GradientType) As Brush
            If t = GradientType.None OrElse c2.IsEmpty OrElse r.Width < 1 OrElse r.Height < 1 Then Return New SolidBrush(c1)
            If t = GradientType.Center Then
                Dim path As New GraphicsPath
                path.AddRectangle(r)
                Return New PathGradientBrush(path) With {.CenterColor = c1, .SurroundColors = {c2}}
            End If
            Dim angles() As Single = {0, 0, 90, 0, 45, 135, 90, 0}
            Dim b As New LinearGradientBrush(RectangleF.Inflate(r, 1, 1), c1, c2, angles(t))
            If t = GradientType.HorizontalCenter OrElse t = GradientType.VerticalCenter Then b.SetBlendTriangularShape(0.5F)
            Return b
        End Function

    End Class

End Namespace
