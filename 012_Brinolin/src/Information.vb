''' <summary>
''' Draws a one-line white caption on a SteelBlue panel with a single-pixel border and an Arial 10
''' font. Init runs once from the constructor and sizes the panel to the measured text plus 12
''' pixels wide and 6 high. OnPaint measures again, fills the whole client area with a path gradient
''' whose centre and surround colours are both SteelBlue, and draws the text about 6 pixels in and 1
''' pixel down. Setting Text only stores the string; the panel keeps the size Init gave it.
''' </summary>
Class Information
    Inherits System.Windows.Forms.Panel

#Region " Declarations "

    Private _sText As String

#End Region

#Region " Construction "

    Public Sub New(ByVal text As String)
        MyBase.New()

        Me._sText = text
        Me.BorderStyle = BorderStyle.FixedSingle
        Me.Font = New Font("Arial", 10, FontStyle.Regular)

        Init()
    End Sub

    Private Sub Init()
        Try
            Dim w, h As Integer
            Dim c1 As Drawing.SizeF
            Using g As Drawing.Graphics = Me.CreateGraphics
                c1 = g.MeasureString(Me._sText, Me.Font)
            End Using

            w = c1.Width + 12
            h = c1.Height + 6
            Me.Height = h
            Me.Width = w

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region " Overrides "

    Public Overrides Property Text() As String
        Get
            Return Me._sText
        End Get
        Set(ByVal Value As String)
            Me._sText = Value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Try
            Dim h, w, x, y As Integer
            Dim iPath As New System.Drawing.Drawing2D.GraphicsPath
            Dim bg As System.Drawing.Drawing2D.PathGradientBrush
            Dim color() As Drawing.Color = New Drawing.Color() {Drawing.Color.SteelBlue}
            Dim c1 As Drawing.SizeF = e.Graphics.MeasureString(Me._sText, Me.Font)

            w = c1.Width + 12
            h = c1.Height + 6
            x = ((w) - (c1.Width)) / 2
            y = ((h - c1.Height) / 2) - 2
            iPath.AddRectangle(New RectangleF(0, 0, Me.Width, Me.Height))
            bg = New System.Drawing.Drawing2D.PathGradientBrush(iPath)
            bg.CenterColor = System.Drawing.Color.SteelBlue
            bg.SurroundColors = color
            e.Graphics.FillRectangle(bg, New RectangleF(0, 0, Me.Width, Me.Height))
            bg.Dispose()
            iPath.Dispose()
            e.Graphics.DrawString(Me._sText, Me.Font, Drawing.Brushes.White, x, y)
        Catch ex As Exception

        End Try
    End Sub

#End Region
End Class
