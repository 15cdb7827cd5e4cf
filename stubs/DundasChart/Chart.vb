' Stand-in for the Dundas Chart for WinForms library (Dundas.Charting.WinControl), written from how this
' program calls it: the Chart control. It paints its areas, series, legends and titles (see ChartPainter),
' raises PostPaint once per chart area (sender = the ChartArea) and then for the chart itself, answers
' HitTest from the last paint, shows the text GetToolTipText handlers supply, and saves its picture. Adding or
' removing a series makes it draw itself again.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Linq

Namespace Dundas.Charting.WinControl

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Private _hits As New List(Of HitRegion)
        Private ReadOnly _tip As New ToolTip
        Private _tipText As String = ""

        Public Event PostPaint(sender As Object, e As ChartPaintEventArgs)
        Public Event GetToolTipText(sender As Object, e As ToolTipEventArgs)

        ''' <summary>A new chart has a legend named "Default" and no chart area.</summary>
        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            Serializer = New ChartSerializer(Me)
            Series.Chart = Me
            Legends.Add("Default")
            MyBase.BackColor = Color.White
        End Sub

        Public ReadOnly Property ChartAreas As New ChartAreaCollection
        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property Legends As New LegendCollection
        Public ReadOnly Property Titles As New TitleCollection
        Public ReadOnly Property BorderSkin As New BorderSkinAttributes
        Public Property BackGradientType As GradientType
        Public Property BackGradientEndColor As Color = Color.Empty
        ''' <summary>Path of a picture drawn stretched over the background; "" = none.</summary>
        Public Property BackImage As String = ""

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property Serializer As ChartSerializer

        Public Overrides Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(value As Color)
                MyBase.BackColor = value
            End Set
        End Property

        Public Overrides Property Font As Font
            Get
                Return MyBase.Font
            End Get
            Set(value As Font)
                MyBase.Font = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Render(e.Graphics, ClientSize)
            MyBase.OnPaint(e)
        End Sub

        Private Sub Render(g As Graphics, size As Size)
            Dim painter As New ChartPainter(Me, g, size)
            painter.Draw()
            _hits = painter.Hits
            Dim args As New ChartPaintEventArgs(New ChartGraphics(g, New SizeF(Math.Max(1, size.Width), Math.Max(1, size.Height)), Me))
            For Each a As ChartArea In ChartAreas.ToArray
                RaiseEvent PostPaint(a, args)
            Next
            RaiseEvent PostPaint(Me, args)
        End Sub

        ''' <summary>The element drawn topmost at (x, y) in the last paint.</summary>
        Public Function HitTest(x As Integer, y As Integer) As HitTestResult
            For i As Integer = _hits.Count - 1 To 0 Step -1
                If _hits(i).Shape.IsVisible(x, y) Then Return _hits(i).Result
            Next
            Return New HitTestResult
        End Function

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim args As New ToolTipEventArgs(HitTest(e.X, e.Y))
            If args.HitTestResult.ChartElementType <> ChartElementType.Nothing Then RaiseEvent GetToolTipText(Me, args)
            If args.Text <> _tipText Then
                _tipText = args.Text
                _tip.SetToolTip(Me, _tipText)
            End If
        End Sub

        Public Sub SaveAsImage(fileName As String, format As ChartImageFormat)
            Using fs As New FileStream(fileName, FileMode.Create)
                SaveAsImage(fs, format)
            End Using
        End Sub

        ''' <summary>Writes the chart as drawn at its current size; the stream is left at the start of the image.</summary>
        Public Sub SaveAsImage(stream As Stream, format As ChartImageFormat)
            Dim size As New Size(Math.Max(1, Width), Math.Max(1, Height))
            Dim start As Long = If(stream.CanSeek, stream.Position, 0)
            If format = ChartImageFormat.Emf Then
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
