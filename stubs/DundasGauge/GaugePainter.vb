' Stand-in for the Dundas Gauge for WinForms library (Dundas.Gauges.WinControl), written from how this
' program calls it: a plain GDI+ picture of the gauges. A circular gauge is a dial (frame, scale arc with
' ranges, tick marks and labels, pointer at its value); a linear gauge is a bar scale with a marker, bar or
' thermometer pointer. Fonts are scaled with the gauge (a 300-pixel gauge shows them at their own size); the
' painter disposes the fonts it makes, since Mono's libgdiplus can fail when the finalizer thread frees a font
' while the UI thread draws text.
Imports System.Drawing.Drawing2D
Imports System.Linq

Namespace Dundas.Gauges.WinControl

    Friend Class GaugePainter
        Private ReadOnly _c As GaugeContainer
        Private ReadOnly _g As Graphics
        Private ReadOnly _r As RectangleF
        Friend ReadOnly Drawn As New List(Of Tuple(Of Object, RectangleF, Object))

        Friend Sub New(container As GaugeContainer, g As Graphics, r As RectangleF)
            _c = container : _g = g : _r = r
        End Sub

        Friend Sub Draw()
            _g.SmoothingMode = SmoothingMode.AntiAlias
            Using b As New SolidBrush(_c.BackColor)
                _g.FillRectangle(b, _r)
            End Using
            Dim gauges As List(Of GaugeBase) = _c.CircularGauges.Cast(Of GaugeBase).Concat(_c.LinearGauges).ToList
            If _c.AutoLayout AndAlso gauges.Count > 0 Then
                Dim cols As Integer = CInt(Math.Ceiling(Math.Sqrt(gauges.Count))), rows As Integer = CInt(Math.Ceiling(gauges.Count / cols))
                For i As Integer = 0 To gauges.Count - 1
                    gauges(i).Location.X = CSng((i Mod cols) * 100 / cols) : gauges(i).Location.Y = CSng((i \ cols) * 100 / rows)
                    gauges(i).Size.Width = CSng(100 / cols) : gauges(i).Size.Height = CSng(100 / rows)
                Next
            End If
            ' Gauges and the labels that belong to no gauge, lowest ZOrder first; a gauge's own labels right after it.
            Dim names As New HashSet(Of String)(gauges.Select(Function(x) x.Name))
            Dim items As List(Of Tuple(Of Integer, Object)) = gauges.Select(Function(x) Tuple.Create(x.ZOrder, CObj(x))).
                Concat(_c.Labels.Where(Function(l) Not names.Contains(l.Parent)).Select(Function(l) Tuple.Create(l.ZOrder, CObj(l)))).
                OrderBy(Function(t) t.Item1).ToList
            For Each it In items
                Dim gb As GaugeBase = TryCast(it.Item2, GaugeBase)
                If gb Is Nothing Then
                    DrawLabel(DirectCast(it.Item2, GaugeLabel), _r, it.Item2)
                    Continue For
                End If
                Dim r As RectangleF = Place(gb.Location, gb.Size, _r)
                If TypeOf gb Is CircularGauge Then DrawCircular(DirectCast(gb, CircularGauge), r) Else DrawLinear(DirectCast(gb, LinearGauge), r)
                Drawn.Add(Tuple.Create(CObj(gb), r, CObj(gb)))
                For Each l As GaugeLabel In _c.Labels.Where(Function(x) x.Parent = gb.Name).OrderBy(Function(x) x.ZOrder)
                    DrawLabel(l, r, gb)
                Next
            Next
        End Sub

        Private Shared Function Place(loc As GaugeLocation, size As GaugeSize, parent As RectangleF) As RectangleF
            Return New RectangleF(parent.X + loc.X * parent.Width / 100, parent.Y + loc.Y * parent.Height / 100, size.Width * parent.Width / 100, size.Height * parent.Height / 100)
        End Function

        Private Sub DrawLabel(l As GaugeLabel, parent As RectangleF, hitObject As Object)
            Dim r As RectangleF = Place(l.Location, l.Size, parent)
            Drawn.Add(Tuple.Create(CObj(l), r, hitObject))
            If l.Text = "" OrElse r.Height < 2 Then Return
            Dim f As Font = _c.Font
            If l.ResizeMode = ResizeMode.AutoFit Then
                Dim w As Single
                Using measure As New Font(_c.Font.FontFamily, r.Height * 0.6F, GraphicsUnit.Pixel)
                    w = _g.MeasureString(l.Text, measure).Width
                End Using
                f = New Font(_c.Font.FontFamily, Math.Max(4, r.Height * 0.6F * Math.Min(1, r.Width / w)), GraphicsUnit.Pixel)
            End If
            Using sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
                _g.DrawString(l.Text, f, Brushes.Black, r, sf)
            End Using
            If f IsNot _c.Font Then f.Dispose()
        End Sub

        Private Sub DrawCircular(gauge As CircularGauge, r As RectangleF)
            Dim s As Single = Math.Min(r.Width, r.Height)
            If s < 8 Then Return
            Dim sq As New RectangleF(r.X + (r.Width - s) / 2, r.Y + (r.Height - s) / 2, s, s)
            DrawFrame(gauge.BackFrame, If(gauge.BackFrame.Shape = BackFrameShape.Circular, sq, r), s)
            Dim c As New PointF(sq.X + s / 2, sq.Y + s / 2)
            For Each sc As CircularScale In gauge.Scales
                Dim rad As Single = sc.Radius * s / 100, w As Single = Math.Max(1, sc.Width * s / 100)
                If sc Is gauge.Scales(0) AndAlso Usable(sc) Then
                    For Each rg As Range In gauge.Ranges
                        Dim a1 As Single = AngleOf(sc, rg.StartValue), a2 As Single = AngleOf(sc, rg.EndValue)
                        Using pen As New Pen(rg.FillColor, w)
                            _g.DrawArc(pen, Circle(c, rad - w * 1.6F), Math.Min(a1, a2) + 90, Math.Abs(a2 - a1))
                        End Using
                    Next
                End If
                If sc.ShadowOffset > 0 Then
                    Using pen As New Pen(Color.FromArgb(60, Color.Black), w)
                        _g.DrawArc(pen, RectangleF.Inflate(Circle(c, rad - w / 2), 0, 0), sc.StartAngle + 90, sc.SweepAngle)
                    End Using
                End If
                Using b As Brush = MakeBrush(Circle(c, rad), sc.FillColor, sc.FillGradientEndColor, sc.FillGradientType), pen As New Pen(b, w)
                    _g.DrawArc(pen, Circle(c, rad - w / 2), sc.StartAngle + 90, sc.SweepAngle)
                End Using
                If Not Usable(sc) Then Continue For
                If sc.MinimumPin.Enable Then _g.FillEllipse(Brushes.DimGray, Circle(Polar(c, rad - w / 2, sc.StartAngle - 6), w / 2 + 1))
                For Each major As Boolean In {False, True}
                    Dim tm As CustomTickMark = If(major, sc.MajorTickMark, sc.MinorTickMark)
                    Dim len As Single = s * If(major, 0.06F, 0.03F), thick As Single = s * If(major, 0.015F, 0.008F)
                    Dim across As Single = If(tm.Placement = Placement.Inside, rad - w - len / 2 - 1, If(tm.Placement = Placement.Outside, rad + len / 2 + 1, rad - w / 2))
                    For Each v As Double In Ticks(sc, sc.Interval, sc.IntervalOffset, Not major)
                        DrawTick(tm, c, AngleOf(sc, v) + 90, across, len, thick)
                    Next
                Next
                Dim ls As CircularLabelStyle = sc.LabelStyle
                Dim f As Font = Scaled(ls.Font, s)
                Dim lr As Single = If(ls.Placement = Placement.Inside, rad - w - s * 0.13F, If(ls.Placement = Placement.Outside, rad + s * 0.09F, rad - w / 2))
                For Each v As Double In LabelValues(sc, ls)
                    DrawText(FormatValue(v, ls.FormatString), f, Polar(c, lr, AngleOf(sc, v)), ls.FontAngle)
                Next
                f.Dispose()
            Next
            For Each p As CircularPointer In gauge.Pointers
                Dim sc As CircularScale = If(gauge.Scales.FirstOrDefault(Function(x) x.Name = p.ScaleName), gauge.Scales.FirstOrDefault)
                If sc IsNot Nothing AndAlso Usable(sc) AndAlso Not Double.IsNaN(p.Value) Then DrawNeedle(p, sc, c, s)
            Next
            If gauge.BackFrame.GlassEffect = GlassEffect.Simple Then DrawGlass(gauge.BackFrame, If(gauge.BackFrame.Shape = BackFrameShape.Circular, sq, r), s)
        End Sub

        Private Sub DrawNeedle(p As CircularPointer, sc As CircularScale, c As PointF, s As Single)
            Dim rad As Single = sc.Radius * s / 100, w As Single = Math.Max(2, p.Width * s / 100), sw As Single = sc.Width * s / 100
            Dim ang As Single = PointerAngle(sc, p.Value)
            Dim capD As Single = p.NeedleCapWidth * s / 100
            If p.Type = CircularPointerType.Bar Then
                Using pen As New Pen(Color.OrangeRed, w)
                    _g.DrawArc(pen, Circle(c, rad - sw - w / 2 - 1), Math.Min(sc.StartAngle, ang) + 90, Math.Abs(ang - sc.StartAngle))
                End Using
                Return
            End If
            Dim st As GraphicsState = _g.Save()
            _g.TranslateTransform(c.X, c.Y)
            _g.RotateTransform(ang + 90)
            If p.Type = CircularPointerType.Marker Then
                _g.FillPolygon(Brushes.OrangeRed, {New PointF(rad - sw - 1, 0), New PointF(rad - sw - w * 2, -w), New PointF(rad - sw - w * 2, w)})
                _g.Restore(st)
                Return
            End If
            If p.NeedleCapVisible AndAlso Not p.NeedleCapOnTop Then _g.FillEllipse(Brushes.DimGray, -capD / 2, -capD / 2, capD, capD)
            Dim shape() As PointF
            Select Case p.NeedleStyle
                Case NeedleStyle.Rectangle
                    shape = {New PointF(-rad * 0.15F, -w / 2), New PointF(rad * 0.92F, -w / 2), New PointF(rad * 0.92F, w / 2), New PointF(-rad * 0.15F, w / 2)}
                Case NeedleStyle.Arrow
                    shape = {New PointF(-rad * 0.15F, -w / 4), New PointF(rad * 0.72F, -w / 4), New PointF(rad * 0.72F, -w), New PointF(rad * 0.95F, 0),
                             New PointF(rad * 0.72F, w), New PointF(rad * 0.72F, w / 4), New PointF(-rad * 0.15F, w / 4)}
                Case Else
                    shape = {New PointF(-rad * 0.15F, -w / 2), New PointF(rad * 0.95F, 0), New PointF(-rad * 0.15F, w / 2)}
            End Select
            _g.FillPolygon(Brushes.OrangeRed, shape)
            _g.DrawPolygon(Pens.DarkRed, shape)
            If p.NeedleCapVisible AndAlso p.NeedleCapOnTop Then _g.FillEllipse(Brushes.DimGray, -capD / 2, -capD / 2, capD, capD)
            _g.Restore(st)
        End Sub

        Private Sub DrawLinear(gauge As LinearGauge, r As RectangleF)
            If r.Width < 8 OrElse r.Height < 8 Then Return
            Dim s As Single = Math.Min(r.Width, r.Height)
            DrawFrame(gauge.BackFrame, r, s)
            Dim vertical As Boolean = gauge.Orientation = GaugeOrientation.Vertical OrElse (gauge.Orientation = GaugeOrientation.Auto AndAlso r.Height > r.Width)
            Dim len As Single = If(vertical, r.Height, r.Width), thick As Single = If(vertical, r.Width, r.Height)
            Dim pt = Function(along As Single, acrossV As Single) If(vertical, New PointF(acrossV, along), New PointF(along, acrossV))
            For Each sc As LinearScale In gauge.Scales
                Dim pos = Function(v As Double) AlongOf(sc, v, r, vertical)
                Dim across As Single = If(vertical, r.X, r.Y) + sc.Position * thick / 100, w As Single = Math.Max(1, sc.Width * thick / 100)
                Dim a0 As Single = pos(If(sc.Reversed, sc.Maximum, sc.Minimum)), a1 As Single = pos(If(sc.Reversed, sc.Minimum, sc.Maximum))
                If Not Usable(sc) Then
                    a0 = If(vertical, r.Bottom - sc.StartMargin * len / 100, r.X + sc.StartMargin * len / 100)
                    a1 = If(vertical, r.Y + sc.EndMargin * len / 100, r.Right - sc.EndMargin * len / 100)
                End If
                Dim bar As RectangleF = Span(pt(a0, across - w / 2), pt(a1, across + w / 2))
                If sc Is gauge.Scales(0) AndAlso Usable(sc) Then
                    For Each rg As Range In gauge.Ranges
                        Using b As New SolidBrush(rg.FillColor)
                            _g.FillRectangle(b, Span(pt(pos(rg.StartValue), across - w * 1.5F), pt(pos(rg.EndValue), across - w / 2)))
                        End Using
                    Next
                End If
                If sc.ShadowOffset > 0 Then
                    Using b As New SolidBrush(Color.FromArgb(60, Color.Black))
                        _g.FillRectangle(b, RectangleF.FromLTRB(bar.X + sc.ShadowOffset, bar.Y + sc.ShadowOffset, bar.Right + sc.ShadowOffset, bar.Bottom + sc.ShadowOffset))
                    End Using
                End If
                Using b As Brush = MakeBrush(bar, sc.FillColor, sc.FillGradientEndColor, sc.FillGradientType)
                    _g.FillRectangle(b, bar)
                End Using
                If Not Usable(sc) Then Continue For
                If sc.MinimumPin.Enable Then _g.FillEllipse(Brushes.DimGray, Circle(pt(a0 + If(vertical, 1, -1) * (w + 2), across), w / 2 + 1))
                For Each major As Boolean In {False, True}
                    Dim tm As CustomTickMark = If(major, sc.MajorTickMark, sc.MinorTickMark)
                    Dim tl As Single = s * If(major, 0.12F, 0.06F), tt As Single = Math.Max(1, s * If(major, 0.025F, 0.012F))
                    Dim off As Single = If(tm.Placement = Placement.Inside, -w / 2 - tl / 2 - 1, If(tm.Placement = Placement.Outside, w / 2 + tl / 2 + 1, 0))
                    For Each v As Double In Ticks(sc, sc.Interval, sc.IntervalOffset, Not major)
                        Dim q As PointF = pt(pos(v), across)
                        DrawTick(tm, q, If(vertical, 0, 90), off, tl, tt)
                    Next
                Next
                Dim ls As LinearLabelStyle = sc.LabelStyle
                Dim f As Font = Scaled(ls.Font, s * 2)
                Dim fh As Single = f.GetHeight(_g)
                Dim lo As Single = If(ls.Placement = Placement.Inside, -w / 2 - s * 0.12F - fh * 0.7F, If(ls.Placement = Placement.Outside, w / 2 + s * 0.12F + fh * 0.7F, 0))
                For Each v As Double In LabelValues(sc, ls)
                    DrawText(FormatValue(v, ls.FormatString), f, pt(pos(v), across + lo), ls.FontAngle)
                Next
                f.Dispose()
            Next
            For Each p As LinearPointer In gauge.Pointers
                Dim sc As LinearScale = If(gauge.Scales.FirstOrDefault(Function(x) x.Name = p.ScaleName), gauge.Scales.FirstOrDefault)
                If sc Is Nothing OrElse Not Usable(sc) OrElse Double.IsNaN(p.Value) Then Continue For
                Dim across As Single = If(vertical, r.X, r.Y) + sc.Position * thick / 100, w As Single = Math.Max(1, sc.Width * thick / 100)
                Dim pw As Single = Math.Max(2, p.Width * s / 100)
                Dim v As Double = Math.Max(sc.Minimum, Math.Min(sc.Maximum, p.Value))
                Dim at As Single = AlongOf(sc, v, r, vertical), start As Single = AlongOf(sc, sc.Minimum, r, vertical)
                If p.Type = LinearPointerType.Marker Then
                    _g.FillPolygon(Brushes.OrangeRed, {pt(at, across + w / 2), pt(at - pw / 2, across + w / 2 + pw), pt(at + pw / 2, across + w / 2 + pw)})
                Else
                    _g.FillRectangle(Brushes.OrangeRed, Span(pt(start, across - pw / 4), pt(at, across + pw / 4)))
                    If p.Type = LinearPointerType.Thermometer Then _g.FillEllipse(Brushes.OrangeRed, Circle(pt(start + If(vertical, 1, -1) * pw / 2, across), pw / 2))
                End If
            Next
            If gauge.BackFrame.GlassEffect = GlassEffect.Simple Then DrawGlass(gauge.BackFrame, r, s)
        End Sub

        ''' <summary>Frame and face of a gauge in its shape; nothing for style None.</summary>
        Private Sub DrawFrame(f As BackFrame, r As RectangleF, s As Single)
            If f.Style = BackFrameStyle.None Then Return
            Using path As GraphicsPath = ShapePath(f.Shape, r), b As Brush = MakeBrush(r, f.FrameColor, f.FrameGradientEndColor, f.FrameGradientType)
                _g.FillPath(b, path)
            End Using
            Dim inner As RectangleF = RectangleF.Inflate(r, -s * If(f.Style = BackFrameStyle.Edged, 0.05F, 0.015F), -s * If(f.Style = BackFrameStyle.Edged, 0.05F, 0.015F))
            Using path As GraphicsPath = ShapePath(f.Shape, inner), b As Brush = MakeBrush(inner, f.BackColor, f.BackGradientEndColor, f.BackGradientType)
                _g.FillPath(b, path)
                If f.Style = BackFrameStyle.Edged Then _g.DrawPath(Pens.Black, path)
            End Using
        End Sub

        Private Sub DrawGlass(f As BackFrame, r As RectangleF, s As Single)
            Dim inner As RectangleF = RectangleF.Inflate(r, -s * 0.07F, -s * 0.07F)
            inner.Height /= 2
            If inner.Width < 2 OrElse inner.Height < 2 Then Return
            Using path As GraphicsPath = ShapePath(f.Shape, inner), b As New LinearGradientBrush(RectangleF.Inflate(inner, 0, 1), Color.FromArgb(120, Color.White), Color.FromArgb(0, Color.White), 90)
                _g.FillPath(b, path)
            End Using
        End Sub

        ''' <summary>A tick mark across a scale, drawn rotated by angle (degrees) around p, its centre 'across' along the rotated x axis.</summary>
        Private Sub DrawTick(tm As CustomTickMark, p As PointF, angle As Single, across As Single, len As Single, thick As Single)
            If tm.Shape = MarkerStyle.None Then Return
            Dim st As GraphicsState = _g.Save()
            _g.TranslateTransform(p.X, p.Y)
            _g.RotateTransform(angle)
            Dim r As New RectangleF(across - len / 2, -thick / 2, len, thick)
            Using b As New SolidBrush(tm.FillColor)
                Select Case tm.Shape
                    Case MarkerStyle.Rectangle : _g.FillRectangle(b, r)
                    Case MarkerStyle.Circle : _g.FillEllipse(b, across - thick, -thick, thick * 2, thick * 2)
                    Case MarkerStyle.Triangle : _g.FillPolygon(b, {New PointF(r.Left, -thick), New PointF(r.Left, thick), New PointF(r.Right, 0)})
                    Case MarkerStyle.Diamond : _g.FillPolygon(b, {New PointF(r.Left, 0), New PointF(across, -thick), New PointF(r.Right, 0), New PointF(across, thick)})
                End Select
            End Using
            _g.Restore(st)
        End Sub

        Private Sub DrawText(text As String, f As Font, center As PointF, angle As Single)
            Dim sz As SizeF = _g.MeasureString(text, f)
            Dim st As GraphicsState = _g.Save()
            _g.TranslateTransform(center.X, center.Y)
            _g.RotateTransform(angle)
            _g.DrawString(text, f, Brushes.Black, -sz.Width / 2, -sz.Height / 2)
            _g.Restore(st)
        End Sub

        Private Shared Function Scaled(f As Font, gaugeSize As Single) As Font
            Return New Font(f.FontFamily, Math.Max(5, f.Size * gaugeSize / 300), f.Style)
        End Function

        Private Shared Function Circle(c As PointF, radius As Single) As RectangleF
            Return New RectangleF(c.X - radius, c.Y - radius, radius * 2, radius * 2)
        End Function

        ''' <summary>Point at a dial angle (degrees, 0 = straight down, clockwise).</summary>
        Private Shared Function Polar(c As PointF, radius As Single, angle As Single) As PointF
            Dim a As Double = (angle + 90) * Math.PI / 180
            Return New PointF(c.X + radius * CSng(Math.Cos(a)), c.Y + radius * CSng(Math.Sin(a)))
        End Function

        Private Shared Function Span(p1 As PointF, p2 As PointF) As RectangleF
            Return RectangleF.FromLTRB(Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y), Math.Max(p1.X, p2.X), Math.Max(p1.Y, p2.Y))
        End Function

        Private Shared Function Usable(sc As ScaleBase) As Boolean
            Dim spanV As Double = sc.Maximum - sc.Minimum
            Return spanV > 0 AndAlso Not Double.IsInfinity(spanV) AndAlso Not (sc.Logarithmic AndAlso sc.Minimum <= 0)
        End Function

        ''' <summary>Position of a value along the scale, 0 at the start and 1 at the end.</summary>
        Private Shared Function Fraction(sc As ScaleBase, v As Double) As Double
            Dim f As Double = If(sc.Logarithmic, (Math.Log10(Math.Max(v, Double.Epsilon)) - Math.Log10(sc.Minimum)) / (Math.Log10(sc.Maximum) - Math.Log10(sc.Minimum)),
                                 (v - sc.Minimum) / (sc.Maximum - sc.Minimum))
            Return If(sc.Reversed, 1 - f, f)
        End Function

        Private Shared Function AngleOf(sc As CircularScale, v As Double) As Single
            Return CSng(sc.StartAngle + Math.Max(0, Math.Min(1, Fraction(sc, v))) * sc.SweepAngle)
        End Function

        ''' <summary>Pointer angle; below the minimum the pointer rests on the pin when there is one.</summary>
        Private Shared Function PointerAngle(sc As CircularScale, v As Double) As Single
            If v < sc.Minimum AndAlso sc.MinimumPin.Enable Then Return If(sc.Reversed, sc.StartAngle + sc.SweepAngle + 6, sc.StartAngle - 6)
            Return AngleOf(sc, v)
        End Function

        Private Shared Function AlongOf(sc As LinearScale, v As Double, r As RectangleF, vertical As Boolean) As Single
            Dim f As Single = CSng(Math.Max(0, Math.Min(1, Fraction(sc, v))))
            If vertical Then
                Dim a0 As Single = r.Bottom - sc.StartMargin * r.Height / 100, a1 As Single = r.Y + sc.EndMargin * r.Height / 100
                Return a0 + f * (a1 - a0)
            End If
            Dim b0 As Single = r.X + sc.StartMargin * r.Width / 100, b1 As Single = r.Right - sc.EndMargin * r.Width / 100
            Return b0 + f * (b1 - b0)
        End Function

        ''' <summary>Tick values: powers of ten on a logarithmic scale, otherwise every interval (automatic: about ten per scale) from minimum + offset; minor ticks at a fifth of it.</summary>
        Private Shared Function Ticks(sc As ScaleBase, interval As Double, offset As Double, minor As Boolean) As List(Of Double)
            Dim res As New List(Of Double)
            If sc.Logarithmic Then
                If Not minor Then
                    For e As Integer = CInt(Math.Ceiling(Math.Log10(sc.Minimum))) To CInt(Math.Floor(Math.Log10(sc.Maximum)))
                        res.Add(Math.Pow(10, e))
                    Next
                End If
                Return res
            End If
            Dim spanV As Double = sc.Maximum - sc.Minimum
            Dim stepV As Double = If(Double.IsNaN(interval) OrElse interval <= 0, Nice(spanV / 10), interval) / If(minor, 5, 1)
            Dim off As Double = If(Double.IsNaN(offset), 0, offset)
            If spanV / stepV > 500 Then Return res
            For k As Integer = 0 To CInt(Math.Floor((spanV - off) / stepV + 0.000001))
                res.Add(sc.Minimum + off + k * stepV)
            Next
            Return res
        End Function

        Private Shared Function LabelValues(sc As ScaleBase, ls As LinearLabelStyle) As IEnumerable(Of Double)
            Dim own As Boolean = Not Double.IsNaN(ls.Interval)
            Dim spanV As Double = sc.Maximum - sc.Minimum
            Return Ticks(sc, If(own, ls.Interval, sc.Interval), If(own, ls.IntervalOffset, sc.IntervalOffset), False).
                Where(Function(v) ls.ShowEndLabels OrElse (Math.Abs(v - sc.Minimum) > spanV * 0.000001 AndAlso Math.Abs(v - sc.Maximum) > spanV * 0.000001))
        End Function

        Private Shared Function Nice(raw As Double) As Double
            Dim mag As Double = Math.Pow(10, Math.Floor(Math.Log10(raw)))
            Dim f As Double = raw / mag
            Return mag * If(f <= 1, 1, If(f <= 2, 2, If(f <= 5, 5, 10)))
        End Function

        Private Shared Function FormatValue(v As Double, format As String) As String
            Return If(String.IsNullOrEmpty(format), Math.Round(v, 10).ToString, v.ToString(format).Trim)
        End Function

        Private Shared Function ShapePath(shape As BackFrameShape, r As RectangleF) As GraphicsPath
            Dim path As New GraphicsPath
            Select Case shape
                Case BackFrameShape.Circular
                    path.AddEllipse(r)
                Case BackFrameShape.RoundedRectangular
                    Dim d As Single = Math.Max(1, Math.Min(r.Width, r.Height) * 0.3F)
                    path.AddArc(r.X, r.Y, d, d, 180, 90) : path.AddArc(r.Right - d, r.Y, d, d, 270, 90)
                    path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90) : path.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
                    path.CloseFigure()
                Case Else
                    path.AddRectangle(r)
            End Select
            Return path
        End Function

        Private Shared Function MakeBrush(r As RectangleF, c1 As Color, c2 As Color, t As GradientType) As Brush
            If t = GradientType.None OrElse c2.IsEmpty OrElse r.Width < 1 OrElse r.Height < 1 Then Return New SolidBrush(c1)
            If t = GradientType.Center Then
                Dim path As New GraphicsPath
                path.AddEllipse(RectangleF.Inflate(r, r.Width * 0.2F, r.Height * 0.2F))
                Return New PathGradientBrush(path) With {.CenterColor = c1, .SurroundColors = {c2}}
            End If
            Dim angles() As Single = {0, 0, 90, 0, 45, 135, 90, 0}
            Dim b As New LinearGradientBrush(RectangleF.Inflate(r, 1, 1), c1, c2, angles(t))
            If t = GradientType.HorizontalCenter OrElse t = GradientType.VerticalCenter Then b.SetBlendTriangularShape(0.5F)
            Return b
        End Function

    End Class

End Namespace
