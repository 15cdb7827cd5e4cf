' Draws a tool bar whose background is a solid or linear-gradient fill, with a band at the top and
' bottom edges that blends between white and the system control colour. It also hosts a help combo
' box kept against its right edge. The colours, the highlight flag, the text flag and the ellipse
' scale held here are read by each CustomToolBarItem whenever it paints or handles the mouse, so
' the bar is shared style state for all its items. Items are added through CustomToolBarItems.Add,
' which records them in the list and also makes them child controls of the bar. RefreshItems then
' lays them out with ArrangeItems and places the combo box again, and OnResize calls it after
' every size change.
Imports Brinolin.GUI.Helper
Imports Brinolin.GUI.Helper.ContainerArranger

Public Class CustomToolBar
    Inherits System.Windows.Forms.ToolBar

    ''' <summary>
    ''' Side length of the square ButtonSize; Initialize and the ButtonHeight setter both keep
    ''' ButtonSize equal to it.
    ''' </summary>
    Dim _iButtonHeight As Int32
    Dim _StartColor As Color
    Dim _EndColor As Color
    Dim _InnerColor As Color
    Dim _OuterColor As Color
    Dim _InnerColorHighlight As Color
    Dim _OuterColorHighlight As Color
    Dim _bGradient As Boolean
    ''' <summary>
    ''' Only the gradient constructors set this; otherwise it keeps the enum's default, which still
    ''' goes into the brush OnPaint builds.
    ''' </summary>
    Dim _enmlinGradientMode As Drawing2D.LinearGradientMode
    Dim _ToolBarItems As CustomToolBarItems
    ''' <summary>
    ''' Read by each item's mouse enter and leave handlers; while False, hovering never switches an
    ''' item to the highlight colours.
    ''' </summary>
    Dim _bHighlight As Boolean = False
    Dim _sImagePath As String
    Dim _bShowText As Boolean
    Dim _TextColor As Color
    ''' <summary>
    ''' Declared WithEvents so that _cmbHelp_TextChanged can resize the box as its text changes.
    ''' </summary>
    Dim WithEvents _cmbHelp As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' -1 is the value items test for: it means the ellipse diameter is the computed height with no
    ''' scaling.
    ''' </summary>
    Dim _dScaleFactorEllipse As Double = -1


    ''' <summary>
    ''' Solid-fill constructor; the item inner and outer colours keep their default Color values
    ''' until they are set through the properties.
    ''' </summary>
    Public Sub New(ByVal BackColor As Color)
        _StartColor = BackColor
        _bGradient = False
        Initialize()
    End Sub

    Public Sub New(ByVal BackColor As Color, _
                                    InnerColor As Color, _
                                    OuterColor As Color)

        _StartColor = BackColor
        _InnerColor = InnerColor
        _OuterColor = OuterColor
        _bGradient = False
        Initialize()
    End Sub

    ''' <summary>
    ''' Gradient constructor with item colours; startColor and endColor are the two ends of the
    ''' background LinearGradientBrush.
    ''' </summary>
    Public Sub New(ByVal startColor As Color, _
           ByVal endColor As Color, _
           ByVal lineargradientMode As System.Drawing.Drawing2D.LinearGradientMode, _
           InnerColor As Color, _
            OuterColor As Color)

        _StartColor = startColor
        _EndColor = endColor
        _InnerColor = InnerColor
        _OuterColor = OuterColor
        _enmlinGradientMode = lineargradientMode
        _bGradient = True
        Initialize()
    End Sub

    Public Sub New(ByVal startColor As Color, _
           ByVal endColor As Color, _
           ByVal linearGradientMode As System.Drawing.Drawing2D.LinearGradientMode)

        _StartColor = startColor
        _EndColor = endColor
        _enmlinGradientMode = linearGradientMode
        _bGradient = True
        Initialize()
    End Sub

    ''' <summary>
    ''' Turns on user painting with double buffering, so OnPaint draws the whole surface without
    ''' flicker. Sets the 35-pixel default button size and adds the help combo box as a child
    ''' control. Any exception goes to HandleException instead of leaving the constructor.
    ''' </summary>
    Private Sub Initialize()
        Try
            SetStyle(ControlStyles.ResizeRedraw, True)
            SetStyle(ControlStyles.UserPaint, True)
            SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            SetStyle(ControlStyles.DoubleBuffer, True)

            _ToolBarItems = New CustomToolBarItems()
            _bShowText = False
            _iButtonHeight = 35
            ButtonSize = New Size(_iButtonHeight, _iButtonHeight)

            _cmbHelp = New System.Windows.Forms.ComboBox()
            _cmbHelp.Width = 200
            ' _cmbHelp is already assigned at this point, so a TextChanged raised by this line is
            ' handled by _cmbHelp_TextChanged.
            _cmbHelp.Text = "Type your question here"
            _cmbHelp.ForeColor = System.Drawing.Color.Gray
            Controls.Add(_cmbHelp)

        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    Public Property ShowHelpCombobox() As Boolean
        Get
            Return _cmbHelp.Visible
        End Get
        Set(ByVal value As Boolean)
            _cmbHelp.Visible = value
        End Set
    End Property

    Public ReadOnly Property ToolBarItems() As CustomToolBarItems
        Get
            Return _ToolBarItems
        End Get
    End Property

    Public Property ImagePath() As String
        Get
            Return Me._sImagePath
        End Get
        Set(ByVal value As String)
            Me._sImagePath = value
        End Set
    End Property

    Public Property ButtonHeight() As Int32
        Get
            Return _iButtonHeight
        End Get
        Set(ByVal value As Int32)
            ' Keeps ButtonSize square at the new height.
            _iButtonHeight = value
            ButtonSize = New Size(_iButtonHeight, _iButtonHeight)
        End Set
    End Property

    Public Property ShowText() As Boolean
        Get
            Return _bShowText
        End Get
        Set(ByVal value As Boolean)
            _bShowText = value
        End Set
    End Property

    ''' <summary>
    ''' -1 means unscaled; any other value multiplies the diameter of the ellipse that each item
    ''' draws in its OnPaint.
    ''' </summary>
    Public Property ScaleFactorEllipse() As Double
        Get
            Return _dScaleFactorEllipse
        End Get
        Set(ByVal value As Double)
            _dScaleFactorEllipse = value
        End Set
    End Property


    Public Property StartColor() As Color
        Get
            Return _StartColor
        End Get
        Set(ByVal value As Color)
            _StartColor = Value

        End Set
    End Property

    Public Property EndColor() As Color
        Get
            Return _EndColor
        End Get
        Set(ByVal value As Color)
            _EndColor = Value
        End Set
    End Property


    Public Property InnerColor() As Color
        Get
            Return _InnerColor
        End Get
        Set(ByVal value As Color)
            _InnerColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Linear search for the first item whose Text matches exactly; returns Nothing when no item
    ''' matches or the list is empty. The found flag is needed because after a full For Each the
    ''' loop variable still holds the last item. No return type is declared, so callers receive
    ''' Object.
    ''' </summary>
    Public Function GetToolbarItem(ByVal text As String)
        Dim item As CustomToolBarItem
        Dim found As Boolean = False
        Try
            For Each item In _ToolBarItems
                If item.Text = text Then
                    found = True
                    Exit For
                End If
            Next
            If found Then
                Return item
            End If
            Return Nothing
        Catch ex As Exception
            ' Wraps any failure, keeping its message and passing the original as InnerException.
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Property OuterColor() As Color
        Get
            Return _OuterColor
        End Get
        Set(ByVal value As Color)
            _OuterColor = value
        End Set
    End Property

    Public Property OuterColorHighlight() As Color
        Get
            Return _OuterColorHighlight
        End Get
        Set(ByVal value As Color)
            _OuterColorHighlight = value
        End Set
    End Property

    Public Property InnerColorHighlight() As Color
        Get
            Return _InnerColorHighlight
        End Get
        Set(ByVal value As Color)
            _InnerColorHighlight = value
        End Set
    End Property

    Public Property Gradient() As Boolean
        Get
            Return _bGradient
        End Get
        Set(ByVal value As Boolean)
            _bGradient = value
        End Set
    End Property

    Public Property TextColor() As Color
        Get
            Return _TextColor
        End Get
        Set(ByVal value As Color)
            _TextColor = value
        End Set
    End Property

    Public Property Highlight() As Boolean
        Get
            Return _bHighlight
        End Get
        Set(ByVal value As Boolean)
            _bHighlight = value
        End Set
    End Property

    ''' <summary>
    ''' Lays out the CustomToolBarItem children through ArrangeItems, then centres the help combo
    ''' box vertically and pins it 4 pixels from the right edge. Example: a bar 35 pixels high with
    ''' a combo box 21 pixels high gives Top = (35 - 21) / 2 = 7.
    ''' </summary>
    Sub RefreshItems()
        Try
            ArrangeItems(Me, GetType(CustomToolBarItem), True, True, True)
            _cmbHelp.Top = (Me.Height - _cmbHelp.Height) / 2
            _cmbHelp.Left = (Me.Width - _cmbHelp.Width) - 4
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Paints in three passes. First the full area gets the solid or gradient background. Then a
    ''' 6-pixel band at the top fades from white to the control colour, and a 10-pixel band at the
    ''' bottom fades from the control colour to white.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim rctButton As RectangleF
        Dim brush As SolidBrush
        Dim myGradientBrush As Drawing2D.LinearGradientBrush

        Try

            rctButton = New RectangleF(0, 0, Me.Width, Me.Height)
            brush = New SolidBrush(_StartColor)
            ' Built in both cases; if the bar has zero width or height the LinearGradientBrush
            ' constructor throws, HandleException receives it and nothing is painted.
            myGradientBrush = New Drawing2D.LinearGradientBrush(rctButton, _StartColor, _EndColor, _enmlinGradientMode)

            If _bGradient = False Then
                e.Graphics.FillRectangle(brush, rctButton)
            Else
                e.Graphics.FillRectangle(myGradientBrush, rctButton)
            End If
            brush.Dispose()
            myGradientBrush.Dispose()

            rctButton = New RectangleF(0, 0, Me.Width, 6)
            myGradientBrush = New Drawing2D.LinearGradientBrush(rctButton, Color.White, SystemColors.Control, Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(myGradientBrush, rctButton)
            myGradientBrush.Dispose()

            rctButton = New RectangleF(0, Me.Height - 10, Me.Width, 10)
            myGradientBrush = New Drawing2D.LinearGradientBrush(rctButton, SystemColors.Control, Color.White, Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(myGradientBrush, rctButton)
            myGradientBrush.Dispose()

        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The items follow the bar's size. Windows gives the auto-sized, docked bar its button height
    ''' and the maximized window's width before frmMain arranges the items; Mono does so later.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' The base call runs first, so the size is settled before the items and the combo box are
        ' placed from Me.Width and Me.Height.
        MyBase.OnResize(e)
        RefreshItems()
    End Sub

    ''' <summary>
    ''' Sets only the horizontal position, which is all that changes when the combo box width
    ''' changes.
    ''' </summary>
    Private Sub LocateHelp()
        _cmbHelp.Left = (Me.Width - _cmbHelp.Width) - 4
    End Sub

    ''' <summary>
    ''' Widens the combo box to fit its text measured in the bar's font plus a 20-pixel margin,
    ''' clamped to 200–350 pixels, then anchors it to the right edge again so it grows to the left.
    ''' Example: text measuring 250.6 pixels rounds to 251, giving a width of 271.
    ''' </summary>
    Private Sub _cmbHelp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cmbHelp.TextChanged
        Dim width As Int32
        Try
            Using g As Graphics = _cmbHelp.CreateGraphics()
                width = CType(g.MeasureString(_cmbHelp.Text, Me.Font).Width, Int32) + 20
            End Using
            If width < 200 Then
                width = 200
            End If
            If width > 350 Then
                width = 350
            End If
            _cmbHelp.Width = width
            LocateHelp()
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

End Class


''' <summary>
''' Item list that also makes each added item a child control of the bar.
''' </summary>
Public Class CustomToolBarItems
    Inherits ArrayList
    ''' <summary>
    ''' Appends the item, adds it to toolBar's controls and stores its zero-based list position in
    ''' Index, which is also the return value. Example: the third item added gets Index 2. The
    ''' inherited Add(Object) can still be called, and it does neither of the extra steps.
    ''' </summary>
    Public Overloads Function Add(ByVal toolBar As CustomToolBar, _
                                   ByVal value As CustomToolBarItem) As Integer
        Try
            MyBase.Add(value)
            toolBar.Controls.Add(value)
            ' MyBase.Add has already run, so Count includes the new item.
            value.Index = Count - 1
            Return Count - 1
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
End Class
