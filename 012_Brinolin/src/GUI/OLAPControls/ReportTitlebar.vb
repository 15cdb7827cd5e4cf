' Paints a custom title bar for a report: a path-gradient background whose colours depend on
' whether the report is selected, the report's text cut off with an ellipsis, and small close,
' maximize/restore and minimize glyphs along the right edge. OnPaint calls PaintTitleBar, which
' fills the background and calls DrawTitleText, and then draws the text and glyphs itself. Every
' drawing step reads the shared Report field, so it must be set before the control is first
' painted.
Imports System.Drawing


Namespace GUI.OLAPControls
Partial Public Class ReportTitlebar
    Inherits System.Windows.Forms.Panel

#Region " Private Member Variables "
    ''' <summary>
    ''' Report whose Dock, Selected, Text and OlapDataContainer decide what is painted; while it is
    ''' Nothing, every paint fails and OnPaint swallows the error.
    ''' </summary>
    Private _rpt As Report

#End Region

#Region " Overrides "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' UserPaint, AllPaintingInWmPaint and DoubleBuffer route all drawing through OnPaint into
        ' an off-screen buffer, which stops flicker; ResizeRedraw repaints the whole bar on resize
        ' so the glyphs, placed from Width, follow the right edge.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)

    End Sub

    Protected Overloads Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            PaintTitleBar(e.Graphics)
            ' Anti-aliasing is switched on only after the background fill, so it affects the text
            ' and glyph lines but not the gradient.
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            DrawTitleText(e.Graphics)

            ' Draw the close Icon
            e.Graphics.DrawLine(Pens.Black, Me.Width - 10, 8, Me.Width - 4, Me.Height - 8)
            ' Together with the previous line this forms an X from (Width-10, 8) to (Width-4,
            ' Height-8); on a 20 px high bar it is 6 px wide and 4 px tall.
            e.Graphics.DrawLine(Pens.Black, Me.Width - 4, 8, Me.Width - 10, Me.Height - 8)

            ' When the report is not docked Fill, one 8x8 window outline with a 2 px title strip
            ' is drawn (maximize); when it fills its parent, two 6x6 outlines offset by 2 px are
            ' drawn (restore), with smoothing turned off for the filled strips so they stay sharp.
            If _rpt.Dock <> DockStyle.Fill Then
                e.Graphics.DrawRectangle(Pens.Black, Me.Width - 22, 7, 8, 8)
                e.Graphics.FillRectangle(Brushes.Black, Me.Width - 22, 7, 8, 2)
            Else
                e.Graphics.DrawRectangle(Pens.Black, Me.Width - 20, 6, 6, 6)
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.None
                e.Graphics.FillRectangle(Brushes.Black, Me.Width - 20, 6, 6, 2)
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                e.Graphics.DrawRectangle(Pens.Black, Me.Width - 22, 9, 6, 6)
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.None
                e.Graphics.FillRectangle(Brushes.Black, Me.Width - 22, 9, 6, 2)
            End If

            ' Draw the minimize icon
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' Minimize glyph: a 6x2 bar 9 px above the bottom edge, left of the other two glyphs.
            e.Graphics.FillRectangle(Brushes.Black, Me.Width - 32, Me.Height - 9, 6, 2)
        Catch ex As Exception
            ' Any failure, including a Report of Nothing, ends the paint silently and leaves the
            ' rest of the bar undrawn.
            Return
        Finally

        End Try

    End Sub
#End Region


#Region " Private Methods "
    ''' <summary>
    ''' Draws the report text in white 10 pt Arial on a single line, starting at x = 2 and clipped
    ''' 34 px short of the right edge so it stops before the glyphs, which begin at Width-32; it
    ''' draws only when the report's data container has content.
    ''' </summary>
    Private Sub DrawTitleText(ByVal oGraphics As System.Drawing.Graphics)
        Try
            Dim pen As Pen
            Dim x, y As Short
            Dim f As Font
            Dim sCaption As String
            Dim s As StringFormat

            pen = New Pen(Color.White)
            f = New Font("Arial", 10, FontStyle.Regular)
            x = 2

            s = New StringFormat()

            Try
                s.Dispose()
                s = New StringFormat
                s.Trimming = StringTrimming.EllipsisCharacter
                s.Alignment = StringAlignment.Near
                s.LineAlignment = StringAlignment.Near
                s.FormatFlags = StringFormatFlags.NoWrap

                If Not (_rpt.OlapDataContainer.Content Is Nothing) Then
                    sCaption = _rpt.Text

                    ' Centres vertically using the height measured in the drawing font. For
                    ' example, a 20 px bar with 14 px text gives y = 3.
                    y = CType((Me.Height - oGraphics.MeasureString(sCaption, f).Height) / 2, Int16)

                    Using br As New SolidBrush(Color.White)
                        oGraphics.DrawString(sCaption, f, br, New RectangleF(x, y, Me.Width - 34, Me.Height), s)
                    End Using
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
                ' The font and format are created on every call and released here whether or not
                ' drawing succeeded.
                pen.Dispose()
                f.Dispose()
                s.Dispose()
            End Try
        Catch ex2 As Exception
            Throw New Exception(ex2.Message, ex2)
        Finally
        End Try
    End Sub
#End Region

#Region " Public Properties "
    Public Property Report() As Report
        Get
            Report = _rpt
        End Get
        Set(ByVal Value As Report)
            _rpt = Value
        End Set
    End Property
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Fills the whole bar with a path-gradient brush, blue shades when the report is selected and
    ''' gray otherwise, then draws the caption; it does nothing except create and release the path
    ''' when the report's data container has no content.
    ''' </summary>
    Public Sub PaintTitleBar(ByVal oGraphics As System.Drawing.Graphics)
        Try
            Dim g As Drawing2D.GraphicsPath
            Dim b As Drawing2D.PathGradientBrush
            Dim selectColors(), colors() As Color

            g = New Drawing2D.GraphicsPath()
            colors = New Color() {Color.DarkSlateGray, Color.LightGray}
            selectColors = New Color() {Color.DarkBlue, Color.LightBlue}

            If Not (_rpt.OlapDataContainer.Content Is Nothing) Then
                ' The path runs from x = -20 to Width+30, so for a 200 px bar it spans -20 to 230
                ' and its edges fall outside the visible area.
                g.AddRectangle(New Rectangle(-20, 0, Me.Width + 50, Me.Height))

                b = New Drawing2D.PathGradientBrush(g)
                b.CenterPoint = New PointF(Me.Height, Me.Width)

                If _rpt.Selected Then
                    b.SurroundColors = selectColors
                Else
                    b.SurroundColors = colors
                End If

                ' Only the visible area, 0..Width by 0..Height, is filled, even though the brush
                ' path is wider.
                oGraphics.FillRectangle(b, 0, 0, Convert.ToInt32(Me.Width), Convert.ToInt32(Me.Height))
                DrawTitleText(oGraphics)
                b.Dispose()
            End If
            g.Dispose()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally

        End Try
    End Sub
#End Region

End Class
End Namespace
