' Stand-in for the Dundas Gauge for WinForms library (Dundas.Gauges.WinControl), written from how this
' program calls it: the GaugeContainer control. It paints its gauges (a dial or a bar with the pointer at its
' value, see GaugePainter) and labels in ZOrder, raises PostPaint afterwards, answers HitTest from the last
' paint, shows pointer and label tooltips, and saves its picture.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Linq

Namespace Dundas.Gauges.WinControl

    Public Class GaugeContainer
        Inherits Control

        ' Drawn items of the last paint in drawing order: what was drawn, where, and what HitTest reports for it.
        Private _drawn As New List(Of Tuple(Of Object, RectangleF, Object))
        Private ReadOnly _tip As New ToolTip
        Private _tipText As String = ""

        Public Event PostPaint(sender As Object, e As GaugePaintEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            CircularGauges = New CircularGaugeCollection(Me)
            LinearGauges = New LinearGaugeCollection(Me)
            Labels = New GaugeLabelCollection(Me)
            NumericIndicators = New NumericIndicatorCollection(Me)
            Serializer = New GaugeSerializer(Me)
        End Sub

        Public ReadOnly Property CircularGauges As CircularGaugeCollection
        Public ReadOnly Property LinearGauges As LinearGaugeCollection
        Public ReadOnly Property Labels As GaugeLabelCollection
        Public ReadOnly Property NumericIndicators As NumericIndicatorCollection
        ''' <summary>True: every paint arranges all gauges in an even grid (writing their Location and Size).</summary>
        Public Property AutoLayout As Boolean = True

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property Serializer As GaugeSerializer

        Public Overrides Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(value As Color)
                MyBase.BackColor = value
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Render(e.Graphics, ClientSize)
            MyBase.OnPaint(e)
        End Sub

        Private Sub Render(g As Graphics, size As Size)
            Dim painter As New GaugePainter(Me, g, New RectangleF(0, 0, Math.Max(1, size.Width), Math.Max(1, size.Height)))
            painter.Draw()
            _drawn = painter.Drawn
            RaiseEvent PostPaint(Me, New GaugePaintEventArgs(New GaugeGraphics(g)))
        End Sub

        ''' <summary>The topmost gauge (or container-level label) at (x, y) in the last paint.</summary>
        Public Function HitTest(x As Integer, y As Integer) As HitTestResult
            Dim hit As Tuple(Of Object, RectangleF, Object) = _drawn.LastOrDefault(Function(d) d.Item2.Contains(x, y))
            Return New HitTestResult With {.Object = If(hit Is Nothing, Nothing, hit.Item3)}
        End Function

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim hit As Tuple(Of Object, RectangleF, Object) = _drawn.LastOrDefault(Function(d) d.Item2.Contains(e.X, e.Y))
            Dim text As String = ""
            If hit IsNot Nothing Then
                If TypeOf hit.Item1 Is GaugeLabel Then text = DirectCast(hit.Item1, GaugeLabel).ToolTip
                If TypeOf hit.Item1 Is CircularGauge AndAlso DirectCast(hit.Item1, CircularGauge).Pointers.Count > 0 Then text = DirectCast(hit.Item1, CircularGauge).Pointers(0).ToolTip
                If TypeOf hit.Item1 Is LinearGauge AndAlso DirectCast(hit.Item1, LinearGauge).Pointers.Count > 0 Then text = DirectCast(hit.Item1, LinearGauge).Pointers(0).ToolTip
            End If
            If text <> _tipText Then
                _tipText = text
                _tip.SetToolTip(Me, text)
            End If
        End Sub

        Public Sub SaveAsImage(fileName As String, format As GaugeImageFormat)
            Using fs As New FileStream(fileName, FileMode.Create)
                SaveAsImage(fs, format)
            End Using
        End Sub

        ''' <summary>Writes the gauges as drawn at the current size; the stream is left at the start of the image.</summary>
        Public Sub SaveAsImage(stream As Stream, format As GaugeImageFormat)
            Dim size As New Size(Math.Max(1, Width), Math.Max(1, Height))
            Dim start As Long = If(stream.CanSeek, stream.Position, 0)
            If format = GaugeImageFormat.Emf Then
                Using bmp As New Bitmap(1, 1), rg As Graphics = Graphics.FromImage(bmp)
                    Dim hdc As IntPtr = rg.GetHdc()
                    Try
                        Using mf As New Metafile(stream, hdc, New Rectangle(Point.Empty, size), MetafileFrameUnit.Pixel, EmfType.EmfPlusDual), g As Graphics = Graphics.FromImage(mf)
                            Render(g, size)
                        End Using
                    Finally
                        rg.ReleaseHdc(hdc)
                    End Try
                End Using
            Else
                Using bmp As New Bitmap(size.Width, size.Height), g As Graphics = Graphics.FromImage(bmp)
                    Render(g, size)
                    bmp.Save(stream, {ImageFormat.Jpeg, ImageFormat.Png, ImageFormat.Gif, ImageFormat.Bmp}(CInt(format)))
                End Using
            End If
            If stream.CanSeek Then stream.Position = start
        End Sub

    End Class

End Namespace
