' Draws the about form's header by hand, animates a thin gradient band under it with a timer, and
' lists the application's company, product name and version on load. The Paint handler fills the
' upper area white, draws the header texts and paints the band with its bright centre at the left
' edge. Each timer tick repaints only that band with the centre moved by one pixel, and count and
' boolChanged keep the position and direction between ticks.
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Helper
Imports Brinolin.Admin.Registration

Public Class frmAbout
#Region "Fields & Properties"
    ''' <summary>
    ''' Horizontal position of the band's bright centre; boolChanged is True while it moves right.
    ''' </summary>
    Dim count As Integer
    Dim boolChanged As Boolean

    ''' <summary>
    ''' Draws through CreateGraphics rather than e.Graphics and swallows exceptions; the inner Try
    ''' means path and g are still disposed when a drawing step fails.
    ''' </summary>
    Private Sub frmLogin_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            Dim g As Graphics = CreateGraphics()
            Dim path As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            Dim colors() As Color = {Color.DarkBlue}
            Try ' To draw the linear gradient to the form
                Dim brush As Brush = New SolidBrush(Color.White)
                ' White covers the area above the band, which starts 38 pixels above the vertical
                ' middle; for a 300 pixel tall form the fill is 112 pixels high and the band
                ' covers rows 112 to 116.
                g.FillRectangle(brush, 0, 0, Convert.ToInt32(Me.Width), Convert.ToInt32(Me.Height / 2 - 38))
                brush.Dispose()
                brush = New SolidBrush(Color.Black)
                Dim font As Font = New Font("Arial", 14)
                g.DrawString("About", font, brush, 7, 10)
                font.Dispose()
                font = New Font("Arial", 20, FontStyle.Bold)
                brush.Dispose()
                ' The blend runs from x 0 to 50 pixels past the form width, so text near the left
                ' gets the darker end.
                brush = New Drawing2D.LinearGradientBrush(New Point(0, 10), New Point(Me.Width + 50, 10), Color.MidnightBlue, Color.LightBlue)

                g.DrawString("Claudia Win 2005", font, brush, 15, 32)
                font.Dispose()
                font = New Font("Arial", 8, FontStyle.Bold)
                brush.Dispose()
                brush = New SolidBrush(Color.LightGray)
                g.DrawString("C O N T O S O", font, brush, Me.Width - 85, 5)
                font.Dispose()
                brush.Dispose()

                ' The 60 pixel path rectangle encloses the 5 pixel band; only the band is filled,
                ' white at the centre point fading to dark blue.
                path.AddRectangle(New Rectangle(0, Convert.ToInt32(Me.Height / 2 - 52), Me.Width, 60))
                Dim pthGrBrush As Drawing2D.PathGradientBrush = New Drawing2D.PathGradientBrush(path)
                pthGrBrush.CenterPoint = New PointF(0, Convert.ToInt32(Me.Height / 2 - 36))
                pthGrBrush.CenterColor = Color.White
                pthGrBrush.SurroundColors = colors
                g.FillRectangle(pthGrBrush, 0, Convert.ToInt32(Me.Height / 2 - 38), Me.Width, 5)
                pthGrBrush.Dispose()
            Catch exp As Exception

            End Try
            path.Dispose()
            g.Dispose()
        Catch exp2 As Exception

        Finally

        End Try
    End Sub


    Private Sub tmrAbout_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAbout.Tick
        Try
            Dim g As Graphics = CreateGraphics()
            Dim path As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            Dim colors() As Color = {Color.DarkBlue}
            Try ' To draw the linear gradient to the form

                ' count moves back and forth between 0 and Width: reaching Width while moving
                ' right turns it back, reaching 0 while moving left turns it forward. Starting at
                ' 0 with False, the first tick sets True and count becomes 1.
                If (boolChanged = True And count = Width) Then
                    boolChanged = False
                End If
                If (boolChanged = False And count = 0) Then
                    boolChanged = True
                End If
                If (boolChanged = True) Then
                    count = count + 1
                Else
                    count = count - 1
                End If
                path.AddRectangle(New Rectangle(0, Convert.ToInt32(Me.Height / 2 - 52), Me.Width, 60))
                Dim pthGrBrush As Drawing2D.PathGradientBrush = New Drawing2D.PathGradientBrush(path)
                ' Only the centre point changes between ticks, so the white highlight sweeps along
                ' the band.
                pthGrBrush.CenterPoint = New PointF(count, Convert.ToInt32(Me.Height / 2 - 36))
                pthGrBrush.CenterColor = Color.White
                pthGrBrush.SurroundColors = colors
                g.FillRectangle(pthGrBrush, 0, Convert.ToInt32(Me.Height / 2 - 38), Me.Width, 5)
                pthGrBrush.Dispose()

            Catch exp As Exception

            End Try
            path.Dispose()
            g.Dispose()
        Catch exp2 As Exception

        Finally

        End Try
    End Sub


#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Text = "Claudia 2005"
    End Sub

#Region "Form Event Handlers"
    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Company, product name and version come from the Application properties, one per
            ' line.
            lblVersion.Text = "Company Name: " & System.Windows.Forms.Application.CompanyName & vbLf & _
                                        "Product Name: " & System.Windows.Forms.Application.ProductName & vbLf & _
                                        "Product Version: " & System.Windows.Forms.Application.ProductVersion & vbLf
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region


End Class
