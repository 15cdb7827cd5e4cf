' A button that paints itself flat: a Snow background, or LightSteelBlue while highlighted, with
' centred black text and a SteelBlue border. One flag picks the background; it is set on focus or
' mouse entry and cleared on focus loss or mouse exit, and each change calls Invalidate so OnPaint
' redraws.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Public Class CustomButton
    Inherits System.Windows.Forms.Button
    Private _bGotFocus As Boolean

    ''' <summary>
    ''' This constructor does not call Inititialize, so the UserPaint style and the right-top anchor
    ''' are not set.
    ''' </summary>
    Public Sub New()

        MyBase.New()

    End Sub


    Public Sub New(ByVal text As String)

        MyBase.New()
        Try
            MyBase.Text = text
            Inititialize()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Function Inititialize()
        Try
            MyBase.SetStyle(ControlStyles.UserPaint, True)
            MyBase.Text = Me.Text
            _bGotFocus = False
            Me.Invalidate()
            MyBase.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            Dim b As SolidBrush
            If _bGotFocus Then
                b = New SolidBrush(Color.LightSteelBlue)

            Else
                b = New SolidBrush(Color.Snow)
            End If
            e.Graphics.FillRectangle(b, e.ClipRectangle)
            b.Dispose()

            ' Text is centred by measuring it: for a 75-pixel-wide button and 41-pixel-wide text,
            ' x = (75 - 41) / 2 = 17.
            e.Graphics.DrawString(Me.Text, Me.Font, Brushes.Black, (Me.Width - e.Graphics.MeasureString(Me.Text, Me.Font).Width) / 2, (Me.Height - e.Graphics.MeasureString(Me.Text, Me.Font).Height) / 2)
            ' Width - 1 and Height - 1 keep the border inside the control, since a drawn rectangle
            ' covers one pixel more than its size.
            e.Graphics.DrawRectangle(Pens.SteelBlue, New Rectangle(0, 0, Me.Width - 1, Me.Height - 1))
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        _bGotFocus = True
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        _bGotFocus = False
        Me.Invalidate()
    End Sub
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        _bGotFocus = True
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Whichever event came last decides the colour, so moving the mouse out clears the highlight
    ''' even while the button still has focus.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        _bGotFocus = False
        Me.Invalidate()
    End Sub
End Class
