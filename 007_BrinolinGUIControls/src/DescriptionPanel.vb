' A header panel that paints a description string in bold Arial over a white-to-tan path gradient
' on a Gainsboro base, with a black line along its bottom edge. The constructor that takes a
' description docks the panel to the top at 40 pixels. Every size change forces a full repaint, so
' the gradient and the vertically centred text follow the new size.
Imports System.Drawing.Drawing2D
Imports Brinolin.GUI.Helper

Public Class DescriptionPanel
    Inherits System.Windows.Forms.Panel

    Dim _sDesc As String
    Dim _foreColor As Color
    Dim _foreGradientColor As Color

    Public Sub New()
        MyBase.New()
        _foreColor = Color.White
        _foreGradientColor = Color.Tan
    End Sub

    Public Sub New(ByVal Description As String)
        _sDesc = Description
        Dock = DockStyle.Top
        Height = 40
    End Sub

    Property ForeGradientColor() As Color
        Get
            Return _foreGradientColor
        End Get
        Set(ByVal value As Color)
            _foreGradientColor = value
        End Set
    End Property

    ''' <summary>
    ''' Overrides ForeColor with a private field, so a value set here is not passed on to the base
    ''' control.
    ''' </summary>
    Overrides Property ForeColor() As Color
        Get
            Return _foreColor
        End Get
        Set(ByVal value As Color)
            _foreColor = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    Property Description() As String
        Get
            Return _sDesc
        End Get
        Set(ByVal value As String)
            _sDesc = value
        End Set
    End Property

    ''' <summary>
    ''' The gradient path is a rectangle that reaches 20 pixels past the left edge and 30 past the
    ''' right edge, so its outer colours lie partly outside the visible area. The text starts 6
    ''' pixels from the left and is centred vertically: on a 40-pixel panel with a 16-pixel line
    ''' height it starts at y = 12.
    ''' </summary>
    Private Sub pnlDescription_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim shadowBrush As PathGradientBrush
        Dim gPath As GraphicsPath
        Dim g As Graphics
        Dim gBackgroundFont As Font
        Dim colors() As Color = {Color.White, Color.Tan}
        Dim strTexSZ As SizeF
        Try
            gPath = New GraphicsPath
            gBackgroundFont = New Font("Arial", 10.0!, FontStyle.Bold)

            g = e.Graphics
            g.Clear(Color.Gainsboro)

            gPath.AddRectangle(New Rectangle(-20, 0, Width + 50, Height))
            shadowBrush = New PathGradientBrush(gPath)
            shadowBrush.CenterPoint = New PointF(Height, Width)
            shadowBrush.SurroundColors = colors
            g.FillRectangle(shadowBrush, 0, 0, Width, Height)
            g.DrawLine(System.Drawing.Pens.Black, 0, Height - 1, Width, Height - 1)
            strTexSZ = g.MeasureString(_sDesc, gBackgroundFont)
            g.DrawString(_sDesc, gBackgroundFont, Brushes.Black, 6, ((Height - strTexSZ.Height) / 2))
        Catch ex As Exception
            HandleException(ex)
        Finally
            ' Frees the brush, the font and the path even when painting throws.
            If shadowBrush IsNot Nothing Then shadowBrush.Dispose()
            If gBackgroundFont IsNot Nothing Then gBackgroundFont.Dispose()
            If gPath IsNot Nothing Then gPath.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Refresh repaints the whole panel at once after a size change; any exception is caught and
    ''' ignored.
    ''' </summary>
    Private Sub pnlDescription_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Try
            Refresh()
        Catch ex As Exception

        End Try

    End Sub

End Class
