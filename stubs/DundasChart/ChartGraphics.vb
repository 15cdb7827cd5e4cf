' Stand-in for the Dundas Chart for WinForms library (Dundas.Charting.WinControl), written from how this
' program calls it: the graphics handed to PostPaint handlers, hit-test results and event arguments.
Namespace Dundas.Charting.WinControl

    ''' <summary>
    ''' Drawing in pixel coordinates plus conversions between pixels and the relative (percent of the chart)
    ''' coordinates. The conversions keep working after the paint that supplied this object.
    ''' </summary>
    Public Class ChartGraphics
        Private ReadOnly _g As Graphics
        Private ReadOnly _size As SizeF
        Private ReadOnly _chart As Chart

        Friend Sub New(g As Graphics, size As SizeF, chart As Chart)
            _g = g : _size = size : _chart = chart
        End Sub

        Public Sub DrawLine(pen As Pen, x1 As Single, y1 As Single, x2 As Single, y2 As Single)
            _g.DrawLine(pen, x1, y1, x2, y2)
        End Sub

        Public Sub DrawRectangle(pen As Pen, x As Single, y As Single, width As Single, height As Single)
            _g.DrawRectangle(pen, x, y, width, height)
        End Sub

        Public Sub DrawString(s As String, font As Font, brush As Brush, point As PointF, format As StringFormat)
            _g.DrawString(s, font, brush, point, format)
        End Sub

        Public Sub DrawString(s As String, font As Font, brush As Brush, layout As RectangleF, format As StringFormat)
            _g.DrawString(s, font, brush, layout, format)
        End Sub

        Public Sub FillRectangle(brush As Brush, rect As RectangleF)
            _g.FillRectangle(brush, rect)
        End Sub

        Public Sub FillRectangle(brush As Brush, x As Single, y As Single, width As Single, height As Single)
            _g.FillRectangle(brush, x, y, width, height)
        End Sub

        Public Function MeasureString(s As String, font As Font) As SizeF
            Return _g.MeasureString(s, font)
        End Function

        Public Function GetAbsolutePoint(p As PointF) As PointF
            Return New PointF(p.X * _size.Width / 100, p.Y * _size.Height / 100)
        End Function

        Public Function GetRelativePoint(p As PointF) As PointF
            Return New PointF(p.X * 100 / _size.Width, p.Y * 100 / _size.Height)
        End Function

        Public Function GetAbsoluteRectangle(r As RectangleF) As RectangleF
            Return New RectangleF(GetAbsolutePoint(r.Location), New SizeF(r.Width * _size.Width / 100, r.Height * _size.Height / 100))
        End Function

        Public Function GetRelativeRectangle(r As RectangleF) As RectangleF
            Return New RectangleF(GetRelativePoint(r.Location), New SizeF(r.Width * 100 / _size.Width, r.Height * 100 / _size.Height))
        End Function

        ''' <summary>Relative position (percent of the chart width for a horizontal axis, height for a vertical one) of an axis value.</summary>
        Public Function GetPositionFromAxis(chartAreaName As String, axis As AxisName, axisValue As Double) As Double
            Dim a As Axis = _chart.ChartAreas(chartAreaName).GetAxis(axis)
            Return a.ToPixel(axisValue) * 100 / If(a.Vertical, _size.Height, _size.Width)
        End Function
    End Class

    Public Class ChartPaintEventArgs
        Inherits EventArgs

        Friend Sub New(g As ChartGraphics)
            ChartGraphics = g
        End Sub

        Public ReadOnly Property ChartGraphics As ChartGraphics
    End Class

    ''' <summary>What lies under a position. PointIndex is -1 and Series/Object are Nothing where there is nothing of that kind.</summary>
    Public Class HitTestResult
        Public Property ChartElementType As ChartElementType = ChartElementType.Nothing
        Public Property ChartArea As ChartArea
        Public Property Series As Series
        Public Property PointIndex As Integer = -1
        Public Property [Object] As Object
    End Class

    Public Class ToolTipEventArgs
        Inherits EventArgs

        Friend Sub New(result As HitTestResult)
            HitTestResult = result
        End Sub

        Public ReadOnly Property HitTestResult As HitTestResult
        ''' <summary>The tooltip to show; empty = none.</summary>
        Public Property Text As String = ""
    End Class

End Namespace
