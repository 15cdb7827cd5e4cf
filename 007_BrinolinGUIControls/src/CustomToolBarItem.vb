' A round tool bar button. Each item is a panel that paints a radial-gradient ellipse, with an
' optional image centred in it and a caption below. All its colours, the highlight switch, the
' text switch and the ellipse scale come from the owning CustomToolBar at paint time. Mouse enter
' and leave set a hover flag and repaint, but only while the bar allows highlighting. A
' left-button release runs the action in MethodInfo against Instance through reflection: a method
' is called with no arguments, and a property is toggled by reading it and writing back its
' negation.
Imports System.Reflection
Imports Brinolin.GUI.Helper

Public Class CustomToolBarItem
    Inherits System.Windows.Forms.Panel

    Friend WithEvents toolTip As System.Windows.Forms.ToolTip
    Dim _sText As String
    Dim _sDescription As String
    Dim _img As Image
    Dim _iIndex As Int32
    ''' <summary>
    ''' The owning bar; paint and mouse handlers read it on every event.
    ''' </summary>
    Dim _ToolBar As CustomToolbar
    Dim _bMouseEnter As Boolean
    Dim _bSeparator As Boolean
    Dim _sMethod As String
    ''' <summary>
    ''' Holds either a MethodInfo or a PropertyInfo; MouseUp chooses what to do from the runtime
    ''' type name.
    ''' </summary>
    Dim _MethodInfo As Object
    Private components As System.ComponentModel.IContainer
    Dim _instance As Object

    ''' <summary>
    ''' Of the two constructors, only this one builds the tooltip and sets the text as its tip.
    ''' </summary>
    Public Sub New(ByVal toolbar As CustomToolBar, _
                   ByVal text As String, _
                   ByVal image As Image)

        _ToolBar = toolbar
        _sText = text
        _img = image
        InitializeComponent()
        toolTip.SetToolTip(Me, text)
        Init()
    End Sub
    Public Sub New(ByVal toolbar As CustomToolBar, _
                      ByVal text As String, _
                      ByVal description As String, _
                      ByVal image As Image)

        _ToolBar = toolbar
        _sText = text
        _sDescription = description
        _img = image
        Init()
    End Sub


    Private Sub Init()

        Try
            SetStyle(ControlStyles.ResizeRedraw, True)
            SetStyle(ControlStyles.UserPaint, True)
            SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            SetStyle(ControlStyles.DoubleBuffer, True)

            _bMouseEnter = False
            _bSeparator = False
            Me.Font = New Font(Me.Font.Name, 8, FontStyle.Regular)

        Catch ex As Exception
            HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The ellipse is sized from the item height. When the bar shows text, the caption's measured
    ''' height plus 4 pixels is kept free; otherwise 8 pixels are. Example: height 35 without text
    ''' gives a 27-pixel circle at x = (Width - 27) / 2, y = 2. With ScaleFactorEllipse 0.8 the
    ''' circle becomes 21.6 pixels.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim nHeight As Int32

        Try

            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            Dim brushText As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.White)
            Dim rctButton As RectangleF

            rctButton = New RectangleF(0, 0, Me.Width, Me.Height)

            If _ToolBar.ShowText Then
                nHeight = Me.Height - (e.Graphics.MeasureString(_sText, Font).Height) - 4
            Else
                nHeight = Me.Height - 8
            End If

            Me.BackColor = Color.Transparent
            Using brushBack As New SolidBrush(BackColor)
                e.Graphics.FillRectangle(brushBack, rctButton)
            End Using
            rctButton = New RectangleF(0, 0, Me.Width, Me.Height)

            ' The gradient path is the ellipse that fills the whole item, so the centre colour
            ' sits at the item's centre and the surround colour at its edge, even though the
            ' ellipse drawn is smaller.
            Dim path As New Drawing2D.GraphicsPath
            path.AddEllipse(rctButton)
            Dim pthGradientBrush As New Drawing2D.PathGradientBrush(path)

            ' Hovering uses the bar's highlight colour pair; a disabled item uses flat Gainsboro.
            If Me.Enabled Then

                If _bMouseEnter Then
                    pthGradientBrush.CenterColor = _ToolBar.InnerColorHighlight
                    Dim colors As Color() = {_ToolBar.OuterColorHighlight}
                    pthGradientBrush.SurroundColors = colors
                Else
                    pthGradientBrush.CenterColor = _ToolBar.InnerColor
                    Dim colors As Color() = {_ToolBar.OuterColor}
                    pthGradientBrush.SurroundColors = colors
                End If

            Else
                pthGradientBrush.CenterColor = Color.Gainsboro
                Dim colors As Color() = {Color.Gainsboro}
                pthGradientBrush.SurroundColors = colors
            End If

            ' -1 is the bar's unscaled value.
            If _ToolBar.ScaleFactorEllipse = -1 Then
                rctButton = New RectangleF((Me.Width - nHeight) / 2, 2, nHeight, nHeight)
            Else
                rctButton = New RectangleF((Me.Width - nHeight * _ToolBar.ScaleFactorEllipse) / 2, 2, nHeight * _ToolBar.ScaleFactorEllipse, nHeight * _ToolBar.ScaleFactorEllipse)
            End If

            ' Fill it and draw it to screen.
            e.Graphics.FillEllipse(pthGradientBrush, rctButton)
            pthGradientBrush.Dispose()
            path.Dispose()

            If Me.Enabled Then
                If _bMouseEnter Then
                    e.Graphics.DrawEllipse(System.Drawing.Pens.LightGray, rctButton)
                Else
                    e.Graphics.DrawEllipse(System.Drawing.Pens.LightGray, rctButton)
                End If
            Else
                e.Graphics.DrawEllipse(System.Drawing.Pens.Gainsboro, rctButton)
            End If

            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.None
            ' The image is drawn at its own size, centred in the ellipse, with antialiasing
            ' already off.
            If _img Is Nothing = False Then
                e.Graphics.DrawImage(_img, rctButton.X + (rctButton.Width - _img.Width) / 2, rctButton.Y + (rctButton.Height - _img.Height) / 2)
            End If

            ' A translucent Gainsboro layer with alpha 120 over the disabled ellipse also greys
            ' out the image.
            If Not Me.Enabled Then
                Using brushDim As New SolidBrush(Color.FromArgb(120, Color.Gainsboro))
                    e.Graphics.FillEllipse(brushDim, rctButton)
                End Using
            End If

            ' The caption is shortened to fit the item width, then centred horizontally with its
            ' bottom 2 pixels above the item's bottom edge.
            Dim str As String = GetString(e.Graphics, Me.Width, _sText)

            Dim x As Int32 = (Me.Width - e.Graphics.MeasureString(str, Font).Width) / 2
            Dim y As Int32 = Me.Height - (e.Graphics.MeasureString(str, Font).Height) - 2

            If _ToolBar.ShowText Then
                Using brushLabel As New SolidBrush(_ToolBar.TextColor)
                    e.Graphics.DrawString(str, Font, brushLabel, x, y)
                End Using
            End If
            brushText.Dispose()

        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return _sText
        End Get
    End Property
    ''' <summary>
    ''' Returns text unchanged when it is narrower than width. Otherwise it drops one character from
    ''' the end per step until what is left is narrower than width minus the width of "..", then
    ''' appends "..". Example: if "Settings" is too wide and "Sett" is the first prefix that fits,
    ''' the result is "Sett..". If no single character fits, the loop ends with an empty string and
    ''' only ".." is returned.
    ''' </summary>
    Private Function GetString(ByVal gr As Graphics, ByVal width As Int32, ByVal text As String) As String
        Dim pos As Int32
        Dim temp As String
        Try
            temp = text
            If gr.MeasureString(text, Font).Width >= width Then
                For pos = temp.Length - 1 To 0 Step -1
                    If gr.MeasureString(temp, Font).Width < width - (gr.MeasureString("..", Font).Width) Then
                        Exit For
                    Else
                        temp = temp.Substring(0, pos)
                    End If
                Next
                Return temp & ".."
            Else

                Return temp
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Zero-based position, set by CustomToolBarItems.Add.
    ''' </summary>
    Public Property Index() As Integer
        Get
            Return _iIndex
        End Get
        Set(ByVal value As Integer)
            _iIndex = value
        End Set
    End Property


    ''' <summary>
    ''' The hover state changes only while the bar's Highlight is True; Refresh repaints at once, so
    ''' OnPaint picks up the new colours.
    ''' </summary>
    Protected Overloads Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)

        If _ToolBar.Highlight Then
            _bMouseEnter = True
            Refresh()
        End If
    End Sub

    Protected Overloads Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        If _ToolBar.Highlight Then
            _bMouseEnter = False
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Shows the wait cursor while the action runs, and the Finally block restores the default
    ''' cursor, including when the action throws or the button is not the left one. The type-name
    ''' checks match the runtime reflection classes; any other object in MethodInfo does nothing.
    ''' </summary>
    Private Sub CustomToolBarItem_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Dim methInfo As System.Reflection.MethodInfo
        Dim params As Object()
        Dim bolValue As Boolean = False
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Parsed as (e.Button = MouseButtons.Left) = False, so any button other than the left
            ' one returns here.
            If e.Button = MouseButtons.Left = False Then
                Return
            End If
            If _MethodInfo Is Nothing Then

            Else
                If _MethodInfo.GetType.Name = "RuntimeMethodInfo" Then
                    _MethodInfo.Invoke(_instance, Nothing)
                ElseIf _MethodInfo.GetType.Name = "RuntimePropertyInfo" Then
                    methInfo = CType(_MethodInfo, PropertyInfo).GetGetMethod
                    ' The getter's result is converted to Boolean and negated, then passed to the
                    ' setter, so the property needs both accessors and a Boolean type.
                    bolValue = methInfo.Invoke(_instance, Nothing)
                    params = New Object() {Not bolValue}
                    Dim MethInfoSet As System.Reflection.MethodInfo
                    MethInfoSet = CType(_MethodInfo, PropertyInfo).GetSetMethod
                    MethInfoSet.Invoke(_instance, params)
                End If
            End If
        Catch ex As Exception
            HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Property Method() As String
        Get
            Return _sMethod
        End Get
        Set(ByVal value As String)
            _sMethod = value
        End Set
    End Property

    Property Instance() As Object
        Get
            Return _instance
        End Get
        Set(ByVal value As Object)
            _instance = value
        End Set
    End Property

    Property MethodInfo() As Object

        Get
            Return _MethodInfo
        End Get
        Set(ByVal value As Object)
            _MethodInfo = value
        End Set
    End Property
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
    End Sub

End Class
