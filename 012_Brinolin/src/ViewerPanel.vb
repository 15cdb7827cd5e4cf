''' <summary>
''' Tile that draws an image centered at the top with a vertical caption below it. Its background is
''' LightSteelBlue while hovered, Gainsboro otherwise, and LightGray when disabled.
''' </summary>
Public Class ViewerPanel
    Inherits System.Windows.Forms.Panel

    Private _sText As String
    Private _img As System.Drawing.Image
    Private _bMouseEnter As Boolean

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        
        Me.Init()
    End Sub

    ''' <summary>
    ''' Text given here is stored directly rather than through the Text property, so no tooltip is
    ''' set.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal image As System.Drawing.Image)

        MyBase.New()

        'Set variables
        _sText = text
        _img = image

        'Add any initialization after the InitializeComponent() call
        Me.Init()
    End Sub

#End Region

#Region " Private Methods "

    Private Sub Init()
        Try
            'This call is required by the Windows Form Designer.
            Me.InitializeComponent()

            ' ResizeRedraw repaints on resize, keeping the image and caption centered for the new
            ' width.
            Me.SetStyle(ControlStyles.ResizeRedraw, True)

            Me.BorderStyle = System.Windows.Forms.BorderStyle.None

            _bMouseEnter = False
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#End Region

#Region " Public Properties "

    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            Return _sText
        End Get
        Set(ByVal Value As String)
            _sText = Value
            ' Setting Text also sets the tooltip and repaints at once.
            Me.ToolTip.SetToolTip(Me, Value)
            Me.Refresh()
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    Public Property Image() As System.Drawing.Image
        Get
            Return _img
        End Get
        Set(ByVal Value As System.Drawing.Image)
            ' Setting Image does not repaint, so the new image appears on the next paint.
            _img = Value
        End Set
    End Property

#End Region

#Region "Overrides"

    ''' <summary>
    ''' Exceptions from drawing are swallowed here, so painting never throws.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            'Call custom drawing subroutine and pass standard event e
            DrawPanel(e.Graphics)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DrawPanel(ByVal gr As Graphics)
        Try
            'Set text bases on enabled property. If disabled, set background grey
            'and make text semi-transparent, so it will look etched compared to the
            'background. For enabled, just draw black text
            Dim clrFontColor As Color
            If Me.Enabled = True Then
                'Graphics background. If mouse is over panel, draw background steel blue
                'otherwise draw background gainsboro.
                If _bMouseEnter Then
                    gr.Clear(Color.LightSteelBlue)
                Else
                    gr.Clear(Color.Gainsboro)
                End If

                clrFontColor = Color.Black

            Else
                gr.Clear(Color.LightGray)
                clrFontColor = Color.Gray
            End If

            'Define size of text and image
            Dim sz As SizeF

            '   Set text and graphic color based on enable
            If Not _img Is Nothing Then
                ' The image is centered horizontally, 2 px from the top. For example, a panel 40
                ' wide and an image 32 wide give x = 4.
                gr.DrawImage(_img, New PointF(((Me.Width - _img.Width) / 2), 2))
            End If

            If Not _sText Is Nothing Then
                sz = gr.MeasureString(_sText, Me.Font)
                ' Vertical text takes up sz.Height across the panel, so that value is used for
                ' centering. For example, width 40 and height 14 give x = 11. The caption starts 2
                ' px below the image.
                Using br As New SolidBrush(clrFontColor), sf As New StringFormat(StringFormatFlags.DirectionVertical)
                    gr.DrawString(_sText, Me.Font, br, (Me.Width - sz.Height) / 2 - 2, 4 + _img.Height, sf)
                End Using
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


#End Region

#Region " Event Handlers "

    Private Sub ViewerPanel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter

        ' Refresh repaints at once so the hover color changes without waiting.
        _bMouseEnter = True
        Me.Refresh()

    End Sub

    Private Sub ViewerPanel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave

        _bMouseEnter = False
        Me.Refresh()

    End Sub

#End Region

End Class
