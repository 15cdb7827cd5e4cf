' A login dialog whose OK button runs Login, records success and closes, while Cancel records
' failure and closes; callers read Successful once the form has closed. Paint draws a white header
' with text and a thin gradient strip across the middle. On each tick the timer redraws that
' strip, moving the gradient's bright centre one pixel at a time. The position and direction of
' that centre are kept in iWaveCount and bupwavefalse between ticks.
Imports Brinolin.OLAP.Constants
Imports Brinolin.GUI.Controls.ClientHelper
Imports Brinolin.General.Attributes
Imports Brinolin.OLAP.Controls



<History("Erik Lund", "2002-07-01", "First version"), _
 Objective("To login user")> _
 Public Class frmLogin

    <Objective("Constructor"), _
     History("Erik Lund", "2002-07-01", "First version")> Public Sub New()
        MyBase.New()

        Try


            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        Catch ex As Exception
            ' The exception is rethrown with the same message, and the original is kept as the
            ' inner exception.
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub


    <History("Erik Lund", "2002-07-01", "First version"), _
     Objective("To call method Login")> Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Login()
            ' The flag is set only when Login returns without throwing. Otherwise the empty Catch
            ' leaves it False and the form stays open.
            _bSuccessful = True
            Me.Close()
        Catch ex As Exception

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The flag defaults to False, so closing the form any other way reports Successful as False.
    ''' </summary>
    Private _bSuccessful As Boolean
    Public ReadOnly Property Successful() As Boolean
        Get
            Return _bSuccessful
        End Get
    End Property

    <History("Erik Lund", "2002-07-01", "First version"), _
     Objective("To close form")> Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            _bSuccessful = False
            Me.Close()
        Catch ex As Exception
            HandleException(ex)
        Finally
        End Try
    End Sub

    <Objective("To build XML document and check whether user exists in db"), _
     History("Erik Lund", "2002-07-01", "First version")> Private Function Login() As Boolean
        Try
            ' Login closes the form itself, and the Finally resets the cursor whether or not
            ' closing throws.
            Me.Close()
        Catch ex As Exception
            HandleException(ex)
        Finally
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try
    End Function

    <Objective("To draw the form"), _
     History("Erik Lund", "2002-07-01", "First version")> Private Sub frmLogin_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            Dim g As Graphics = Me.CreateGraphics
            Dim path As New Drawing2D.GraphicsPath()
            Dim pthGrBrush As Drawing2D.PathGradientBrush
            Dim colors() As Color = {Color.DarkBlue}
            Dim font As Font
            Dim brush As Brush

            Try


                brush = New SolidBrush(Color.White)
                ' The header fills from the top down to the strip. For a height of 300, the fill
                ' covers rows 0 to 111, and the strip starts at row 112.
                g.FillRectangle(brush, 0, 0, Me.Width, CInt((Me.Height / 2) - 38))

                brush.Dispose()
                brush = New SolidBrush(Color.Black)
                font = New Font("Arial", 14)
                g.DrawString("Welcome to", font, brush, 7, 10)

                font.Dispose()
                font = New Font("Arial", 20, FontStyle.Bold)
                brush.Dispose()
                ' The gradient runs 50 pixels beyond the right edge, so the title never shows the
                ' full end colour.
                brush = New Drawing2D.LinearGradientBrush(New Point(0, 10), New Point(Me.Width + 50, 10), Color.MidnightBlue, Color.LightBlue)
                g.DrawString("Claudia Win 2005", font, brush, 15, 32)

                font.Dispose()
                font = New Font("Arial", 8, FontStyle.Bold)
                brush.Dispose()
                brush = New SolidBrush(Color.LightGray)
                ' This text is anchored 85 pixels from the right edge, so it moves when the form's
                ' width changes.
                g.DrawString("C O N T O S O", font, brush, Me.Width - 85, 5)

                path.AddRectangle(New Rectangle(0, ((Me.Height / 2) - 52), Me.Width, 60))
                pthGrBrush = New Drawing2D.PathGradientBrush(path)
                ' The centre starts at x = 0, which is also where iWaveCount starts, so the first
                ' timer frames continue from this picture.
                pthGrBrush.CenterPoint = New PointF(0, CInt((Me.Height / 2) - 36))
                pthGrBrush.CenterColor = Color.White
                pthGrBrush.SurroundColors = colors
                ' The 60-pixel path only sets the gradient's extent. Just a 5-pixel slice is
                ' filled, next to the centre row: for a height of 300, rows 112 to 116 against a
                ' centre at 114.
                g.FillRectangle(pthGrBrush, 0, CInt((Me.Height / 2) - 38), Me.Width, 5)
            Catch w As Exception

            Finally
                ' Each earlier brush and font was disposed before it was replaced, so only the
                ' last ones are left to dispose here.
                If Not brush Is Nothing Then brush.Dispose()
                If Not font Is Nothing Then font.Dispose()
                If Not pthGrBrush Is Nothing Then pthGrBrush.Dispose()
                path.Dispose()
                g.Dispose()
            End Try


        Catch ex As Exception

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' This holds the x position of the strip's bright centre between ticks.
    ''' </summary>
    Dim iWaveCount As Integer
    ''' <summary>
    ''' When True, the centre moves right; when False, it moves left.
    ''' </summary>
    Dim bupwavefalse As Boolean
    <History("Erik Lund", "2002-07-01", "First version"), _
     Objective("To draw the rectangle in the middle of the form")> Private Sub tmrLogin_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrLogin.Tick
        Try
            Dim g As Graphics = Me.CreateGraphics
            Dim path As New Drawing2D.GraphicsPath()
            Dim pthGrBrush As Drawing2D.PathGradientBrush
            Dim colors() As Color = {Color.DarkBlue}

            Try


                ' Direction flips only at the exact bounds 0 and Width. From 0 the centre climbs
                ' 1, 2, … to Width, then goes back down to 0.
                If bupwavefalse = True And iWaveCount = Me.Width Then
                    bupwavefalse = False
                End If
                If bupwavefalse = False And iWaveCount = 0 Then
                    bupwavefalse = True
                End If

                If bupwavefalse = True Then
                    iWaveCount = iWaveCount + 1
                Else
                    iWaveCount = iWaveCount - 1
                End If

                path.AddRectangle(New Rectangle(0, ((Me.Height / 2) - 52), Me.Width, 60))
                pthGrBrush = New Drawing2D.PathGradientBrush(path)
                ' Unlike Paint, the centre x follows the moving counter, so each tick shifts the
                ' highlight by one pixel.
                pthGrBrush.CenterPoint = New PointF(iWaveCount, CInt((Me.Height / 2) - 36))
                pthGrBrush.CenterColor = Color.White
                pthGrBrush.SurroundColors = colors
                g.FillRectangle(pthGrBrush, 0, CInt((Me.Height / 2) - 38), Me.Width, 5)
            Catch w As Exception

            Finally
                If Not pthGrBrush Is Nothing Then pthGrBrush.Dispose()
                path.Dispose()
                g.Dispose()
            End Try


        Catch ex As Exception

        Finally
        End Try
    End Sub

End Class
