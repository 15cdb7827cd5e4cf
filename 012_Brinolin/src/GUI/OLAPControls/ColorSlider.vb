' Shows a vertical scale bar that maps numbers onto a color gradient, with two draggable sliders
' for a lower and an upper value, text boxes beside them for typing values, and color pickers at
' both ends that set the gradient's end colors. The scale range (_dblMinValue to _dblMaxValue) and
' the slider values (_dSliderMinValue, _dSliderMaxValue) are separate state, and each accepted
' range change passes the visible sliders back through SetSliderMinValue or SetSliderMaxValue.
' Those setters clamp the value, move the sliders and text boxes, and raise ValueChanged. Pixels
' and values convert through GetPosOnScale and GetValue against the bar rectangle _rect, which
' OnPaint and OnSizeChanged rebuild from the current size. GetMarkerDistance sets the tick
' spacing, and the label format and the decimals shown while editing follow from it. Dragging on
' the background pans the range with the left button and zooms it with the right, and GetColor
' turns a value into a color between the two end colors.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.Controls.ClientHelper

Namespace GUI.OLAPControls
Public Class ColorSlider
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Raised when an end color changes, and on each background mouse move with the left or right
    ''' button held, because the range change alters which color a value maps to.
    ''' </summary>
    Public Event ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised by SetSliderMinValue, SetSliderMaxValue and once when a slider drag ends; the
    ''' per-pixel PositionChanged updates during a drag do not raise it.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Lower and upper bound of the scale, drawn at the top and bottom of the bar; SetMinValue and
    ''' SetMaxValue accept only values that keep the min below the max by at least 0.000001 and both
    ''' within ±50,000,000.
    ''' </summary>
    Friend _dblMinValue As Double
    Friend _dblMaxValue As Double
    Private _colorMax As System.Drawing.Color
    Private _colorMin As System.Drawing.Color
    Private _iMarkerInterval As Integer
    ''' <summary>
    ''' Y of the previous mouse move, from which OnMouseMove takes the drag direction and distance.
    ''' </summary>
    Private _iYPos As Integer
    Private WithEvents _colorSelectorMin As ColorSelector
    Private WithEvents _colorSelectorMax As ColorSelector
    ''' <summary>
    ''' Stays False until Init has created the child controls, so OnSizeChanged does no layout
    ''' before they exist.
    ''' </summary>
    Private _bCtrlsAdded As Boolean = False
    Private _bEnabled As Boolean
    ''' <summary>
    ''' Scale bar in client pixels; its Height is the pixel span that GetPosOnScale and GetValue map
    ''' the range onto.
    ''' </summary>
    Private _rect As Rectangle
    Private _rectF As RectangleF
    ''' <summary>
    ''' Slider values kept as Decimal; the slider setters clamp them into the scale range, but the
    ''' drag handler writes them directly and they may cross, which is why GetSliderMinValue and
    ''' GetSliderMaxValue order them.
    ''' </summary>
    Private _dSliderMinValue As Decimal
    Private _dSliderMaxValue As Decimal
    ''' <summary>
    ''' Extra vertical pixels per tick label, added to the font height in GetMaxLargeMarker.
    ''' </summary>
    Private Const _iMarkerDistance As Integer = 10
    Private Const _iTopMargin As Integer = 14
    Private Const _iBottomMargin As Integer = 14
    Private Const _iRightMargin As Integer = 18
    Private Const _iWidth As Integer = 30
    ''' <summary>
    ''' Limits for the scale bounds accepted by SetMinValue and SetMaxValue.
    ''' </summary>
    Private Const MAX As Integer = 50000000
    Private Const MIN As Integer = -50000000
    ''' <summary>
    ''' Pan step for left-button drags while an end is locked, captured from the marker distance
    ''' when the lock is set.
    ''' </summary>
    Private _dblScaleIncrease As Double
    Private _bLockedMin As Boolean
    Private _bLockedMax As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Init()
    End Sub

    Private WithEvents _sliderMin As Slider
    Private WithEvents _sliderMax As Slider
    Private WithEvents _txtMinValue As TextBox
    Private WithEvents _txtMaxValue As TextBox
    ''' <summary>
    ''' Switches a text box to its editing look and replaces the formatted text with the plain
    ''' value, rounded to the decimals the tick spacing implies, so the user edits the number
    ''' without group spaces; the box is identified by the Name set in Init.
    ''' </summary>
    Private Sub txtValue_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim iDecimals As Byte = GetNoOfDecimals()
            CType(sender, TextBox).BackColor = Color.White
            CType(sender, TextBox).BorderStyle = BorderStyle.Fixed3D
            If CType(sender, Control).Name = "txtMinValue" Then
                CType(sender, TextBox).Text = System.Math.Round(_dSliderMinValue, iDecimals)
            ElseIf CType(sender, Control).Name = "txtMaxValue" Then
                CType(sender, TextBox).Text = System.Math.Round(_dSliderMaxValue, iDecimals)
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Decimals for displaying a value, taken from the tick spacing: 1 and above gives 0, 0.1 up to
    ''' 1 gives 1, and so on down to 6 decimals for spacing from 0.000001; smaller spacing leaves 0.
    ''' The bands match the decimal places in GetMarkerFormat.
    ''' </summary>
    Private Function GetNoOfDecimals() As Byte
        Dim bDecimals As Byte
        Try
            Dim dbl As Double = CDbl(GetMarkerDistance)
            If dbl >= 1 Then : bDecimals = 0
            ElseIf dbl >= 0.1 And dbl < 1 Then : bDecimals = 1
            ElseIf dbl >= 0.01 And dbl < 0.1 Then : bDecimals = 2
            ElseIf dbl >= 0.001 And dbl < 0.01 Then : bDecimals = 3
            ElseIf dbl >= 0.0001 And dbl < 0.001 Then : bDecimals = 4
            ElseIf dbl >= 0.00001 And dbl < 0.0001 Then : bDecimals = 5
            ElseIf dbl >= 0.000001 And dbl < 0.00001 Then : bDecimals = 6
            End If
            Return bDecimals
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Commits a typed value when the box loses focus: restores the display look and hands the
    ''' value to the matching slider setter, which clamps it into the scale range; the range itself
    ''' is not widened here. Text that IsNumberValid rejects leaves the box in its editing look.
    ''' </summary>
    Private Sub txtValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim dblValue As Double
            If ClientHelper.IsNumberValid(Globalization.NumberStyles.Float, sender.text, dblValue) Then
                CType(sender, TextBox).BackColor = Me.BackColor
                CType(sender, TextBox).BorderStyle = BorderStyle.FixedSingle
                If CType(sender, Control).Name = "txtMinValue" Then
                    SetSliderMinValue(CType(dblValue, Decimal))
                Else
                    SetSliderMaxValue(CType(dblValue, Decimal))
                End If
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Enter commits like txtValue_Leave but first widens the scale so the typed value fits: a
    ''' value above the max becomes the new max, one below the min the new min, subject to the
    ''' limits and locks in SetMaxValue and SetMinValue. Example: with range 0..100000, typing
    ''' 150000 moves the max to 150000 first, so the slider lands on 150000 instead of being clamped
    ''' to 100000.
    ''' </summary>
    Private Sub txtValue_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = 13 Then
                Dim dblValue As Double
                If ClientHelper.IsNumberValid(Globalization.NumberStyles.Float, sender.text, dblValue) Then
                    CType(sender, TextBox).BackColor = Me.BackColor
                    CType(sender, TextBox).BorderStyle = BorderStyle.FixedSingle
                    If GetMaxValue() < dblValue Then
                        SetMaxValue(dblValue)
                    End If
                    If GetMinValue() > dblValue Then
                        SetMinValue(dblValue)
                    End If
                    ' Repaints the scale for the possibly widened range before the slider is
                    ' placed.
                    Refresh()
                    If CType(sender, Control).Name = "txtMinValue" Then
                        SetSliderMinValue(CType(dblValue, Decimal))
                    Else
                        SetSliderMaxValue(CType(dblValue, Decimal))
                    End If
                End If
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub
    Property MinColor() As System.Drawing.Color
        Get
            Return _colorMin
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _colorMin = Value
            _colorSelectorMin.ColorSelected = Value
            Refresh()
            RaiseEvent ColorChanged(Me, New System.EventArgs)
        End Set
    End Property
    ''' <summary>
    ''' Locking an end makes SetMinValue (or SetMaxValue for LockedMax) ignore every change to it;
    ''' setting a lock also freezes the current marker distance as the left-drag step, so a left
    ''' drag with one end fixed moves the other end by a constant amount.
    ''' </summary>
    Property LockedMin() As Boolean
        Get
            LockedMin = _bLockedMin
        End Get
        Set(ByVal Value As Boolean)
            _bLockedMin = Value
            If Value Then
                _dblScaleIncrease = CDbl(GetMarkerDistance)
            End If
        End Set
    End Property
    Property LockedMax() As Boolean
        Get
            LockedMax = _bLockedMax
        End Get
        Set(ByVal Value As Boolean)
            _bLockedMax = Value
            If Value Then
                _dblScaleIncrease = CDbl(GetMarkerDistance)
            End If
        End Set
    End Property
    Property MaxColor() As System.Drawing.Color
        Get
            MaxColor = _colorMax
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _colorMax = Value
            _colorSelectorMax.ColorSelected = Value
            Refresh()
            RaiseEvent ColorChanged(Me, New System.EventArgs)
        End Set
    End Property
    ''' <summary>
    ''' Enables or disables the sliders and text boxes together and repaints; the color pickers are
    ''' not touched.
    ''' </summary>
    Property Enabled() As Boolean
        Get
            Enabled = _bEnabled
        End Get
        Set(ByVal Value As Boolean)
            _bEnabled = Value
            _txtMaxValue.Enabled = Value
            _txtMinValue.Enabled = Value
            _sliderMax.Enabled = Value
            _sliderMin.Enabled = Value
            Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Maps a value to a y pixel: the top margin plus the value's fraction of the range times the
    ''' bar height, so the min sits at the top of the bar and the max at its bottom. Example: range
    ''' 0..100000, bar height 272, value 25000 gives 14 + 272 × 0.25 = 82. GetValue is its inverse.
    ''' </summary>
    Private Function GetPosOnScale(ByVal value As Decimal) As Integer
        Try
            Dim iPos As Integer = 0
            iPos += _iTopMargin
            iPos += _rect.Height * ((CDbl(value) - _dblMinValue) / (_dblMaxValue - _dblMinValue))
            Return iPos
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Creates the child controls and sets their start state; the controls must exist before
    ''' SetMinValue and SetMaxValue run, since both read SliderMin.Visible and SliderMax.Visible.
    ''' </summary>
    Private Sub Init()
        Try
            _bLockedMin = False
            _bLockedMax = False

            _txtMinValue = New TextBox
            _txtMaxValue = New TextBox
            _colorSelectorMin = New ColorSelector()
            _colorSelectorMax = New ColorSelector()
            _sliderMin = New Slider(Slider.SliderType.Min)
            _sliderMax = New Slider(Slider.SliderType.Max)

            _bCtrlsAdded = True
            _bEnabled = True
            Controls.Add(_sliderMin)
            Controls.Add(_sliderMax)
            Controls.Add(_txtMinValue)
            Controls.Add(_txtMaxValue)
            Controls.Add(_colorSelectorMax)
            Controls.Add(_colorSelectorMin)
            _colorMax = Color.Transparent
            _colorMin = Color.Transparent
            ' With the max still at its default 0, SetMinValue(0) fails its min-below-max test, so
            ' the min stays 0; SetMaxValue(100000) then gives the start range 0..100000.
            SetMinValue(0)
            SetMaxValue(100000)
            ' Double buffering with all painting in WM_PAINT avoids flicker, and ResizeRedraw
            ' repaints the whole control on resize, which OnPaint needs because it rebuilds the
            ' scale from the size.
            Me.SetStyle(ControlStyles.DoubleBuffer, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            Me.SetStyle(ControlStyles.ResizeRedraw, True)
            ' The shared text-box handlers test these names to tell the min box from the max box.
            _txtMinValue.Name = "txtMinValue"
            _txtMaxValue.Name = "txtMaxValue"
            AddHandler _txtMinValue.MouseDown, AddressOf txtValue_MouseDown
            AddHandler _txtMaxValue.MouseDown, AddressOf txtValue_MouseDown
            AddHandler _txtMinValue.KeyDown, AddressOf txtValue_KeyDown
            AddHandler _txtMaxValue.KeyDown, AddressOf txtValue_KeyDown
            AddHandler _txtMinValue.Leave, AddressOf txtValue_Leave
            AddHandler _txtMaxValue.Leave, AddressOf txtValue_Leave
            _txtMinValue.BackColor = BackColor
            _txtMaxValue.BackColor = BackColor
            _txtMinValue.TextAlign = HorizontalAlignment.Right
            _txtMaxValue.TextAlign = HorizontalAlignment.Right
            _txtMinValue.BorderStyle = BorderStyle.FixedSingle
            _txtMaxValue.BorderStyle = BorderStyle.FixedSingle
            LocateColorSelectors()
            CreateScaleRectangle()
            ' Places the sliders at the two ends of the start range.
            SetSliderMaxValue(_dblMaxValue)
            SetSliderMinValue(_dblMinValue)
            _colorSelectorMax.ColorSelected = _colorMax
            _colorSelectorMin.ColorSelected = _colorMin
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The bar is 30 pixels wide and ends 18 pixels from the right edge (48 = 30 + 18); it spans
    ''' the height minus 14-pixel top and bottom margins. Example: a 120×300 control gives a bar at
    ''' x 72, y 14, sized 30×272.
    ''' </summary>
    Private Sub CreateScaleRectangle()
        Try
            _rectF = New RectangleF(Width - 48, _iTopMargin, _iWidth, Height - 28)
            _rect = New Rectangle(Width - 48, _iTopMargin, _iWidth, Height - 28)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Raw stored values; unlike GetSliderMinValue and GetSliderMaxValue, these are not reordered
    ''' when the sliders have crossed.
    ''' </summary>
    Public Function GetSliderMinValueInternal() As Decimal
        Try
            Return _dSliderMinValue
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns the larger of the two slider values, so crossed sliders still give an upper bound.
    ''' Example: min slider at 700 and max slider at 300 gives 700.
    ''' </summary>
    Public Function GetSliderMaxValue() As Decimal
        Try
            If _dSliderMaxValue > _dSliderMinValue Then
                Return _dSliderMaxValue
            Else
                Return _dSliderMinValue
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' With the max slider visible, returns the smaller of the two values; when it is hidden, only
    ''' the min slider counts and its value is returned as is.
    ''' </summary>
    Public Function GetSliderMinValue() As Decimal
        Try
            If _sliderMax.Visible Then
                If _dSliderMinValue < _dSliderMaxValue Then
                    Return _dSliderMinValue
                Else
                    Return _dSliderMaxValue
                End If
            End If
            Return _dSliderMinValue
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    Public Function GetSliderMaxValueInternal() As Decimal
        Try
            Return _dSliderMaxValue
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Function GetMinValue() As Double
        Try
            Return _dblMinValue
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    Public Function GetMaxValue() As Double
        Try
            Return _dblMaxValue
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Sets the lower bound only if the min is unlocked, the value lies within ±50,000,000, and it
    ''' stays below the max by at least 0.000001; otherwise the call does nothing. Each visible
    ''' slider then gets its own value passed again, which clamps it into the new range, repositions
    ''' it and raises ValueChanged.
    ''' </summary>
    Public Sub SetMinValue(ByVal value As Double)
        If Not _bLockedMin Then
            If value <= MAX And value >= MIN Then
                If value < GetMaxValue() Then
                    If System.Math.Abs(GetMaxValue() - value) >= 0.000001 Then
                        _dblMinValue = value
                        If SliderMin.Visible Then
                            SetSliderMinValue(_dSliderMinValue)
                        End If
                        If SliderMax.Visible Then
                            SetSliderMaxValue(_dSliderMaxValue)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirror of SetMinValue for the upper bound: ignored when locked, outside ±50,000,000, or not
    ''' above the min by at least 0.000001.
    ''' </summary>
    Public Sub SetMaxValue(ByVal value As Double)
        If Not _bLockedMax Then
            If value <= MAX And value >= MIN Then
                If value > GetMinValue() Then
                    If System.Math.Abs(value - GetMinValue()) >= 0.000001 Then
                        _dblMaxValue = value
                        If SliderMin.Visible Then
                            SetSliderMinValue(_dSliderMinValue)
                        End If
                        If SliderMax.Visible Then
                            SetSliderMaxValue(_dSliderMaxValue)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the min slider together with its text box; on an actual change the slider is
    ''' put at 10% of the range, e.g. 10000 for 0..100000, and this placement also runs when hiding.
    ''' </summary>
    Public Sub SetSliderMinVisibility(ByVal visible As Boolean)
        Dim change As Boolean = False
        Try
            If SliderMin.Visible <> visible Then change = True
            _sliderMin.Visible = visible
            _txtMinValue.Visible = visible
            If change Then
                SetSliderMinValue(GetMinValue() + (GetMaxValue() - GetMinValue()) * 0.1)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same as SetSliderMinVisibility for the max slider, which is placed at 90% of the range, e.g.
    ''' 90000 for 0..100000.
    ''' </summary>
    Public Sub SetSliderMaxVisibility(ByVal visible As Boolean)
        Dim change As Boolean = False
        Try
            If SliderMax.Visible <> visible Then change = True
            _sliderMax.Visible = visible
            _txtMaxValue.Visible = visible
            If change Then
                SetSliderMaxValue(GetMinValue() + (GetMaxValue() - GetMinValue()) * 0.9)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Clamps the value into the scale range, stores it, shows it with the tick format, moves both
    ''' sliders and text boxes, and raises ValueChanged. It does not compare against the max slider,
    ''' so the sliders can cross.
    ''' </summary>
    Public Sub SetSliderMinValue(ByVal value As Decimal)
        Try
            Dim s As String = GetMarkerFormat()
            If value > GetMaxValue() Then
                value = GetMaxValue()
            End If
            If value < GetMinValue() Then
                value = GetMinValue()
            End If
            _dSliderMinValue = value
            _txtMinValue.Text = value.ToString(s)
            SetSliderLocation()
            SetTextBoxLocation()
            RaiseEvent ValueChanged(Me, New System.EventArgs)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Centers each slider vertically on its value's pixel and fits it inside the bar, one pixel in
    ''' from its left edge.
    ''' </summary>
    Private Sub SetSliderLocation()
        Try
            Dim iTop As Integer = GetPosOnScale(_dSliderMinValue)
            _sliderMin.Top = iTop - _sliderMin.Height / 2
            _sliderMin.Left = _rect.Left + 1
            _sliderMin.Width = _rect.Width - 1
            iTop = GetPosOnScale(_dSliderMaxValue)
            _sliderMax.Top = iTop - _sliderMax.Height / 2
            _sliderMax.Left = _rect.Left + 1
            _sliderMax.Width = _rect.Width - 1
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same clamping and update path as SetSliderMinValue, applied to the max slider.
    ''' </summary>
    Public Sub SetSliderMaxValue(ByVal value As Decimal)
        Try
            Dim s As String = GetMarkerFormat()
            If value > GetMaxValue() Then
                value = GetMaxValue()
            End If
            If value < GetMinValue() Then
                value = GetMinValue()
            End If
            _dSliderMaxValue = value
            _txtMaxValue.Text = value.ToString(s)
            SetSliderLocation()
            SetTextBoxLocation()
            RaiseEvent ValueChanged(Me, New System.EventArgs)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Converts a y pixel back to a value. Example: range 0..100000, bar height 272, y 82 gives (82
    ''' − 14) / 272 × 100000 = 25000. Pixels above or below the bar give values outside the range,
    ''' and IsSliderPosValid uses this to reject them.
    ''' </summary>
    Private Function GetValue(ByVal top As Integer) As Decimal
        Try
            Dim iHeight As Integer = _rect.Height
            GetValue = GetMinValue() + ((top - (_iTopMargin)) / iHeight) * (_dblMaxValue - _dblMinValue)
            Return GetValue
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Text boxes fill the strip left of the bar with 2-pixel margins and are vertically centered
    ''' on their sliders, so this must run after the slider tops have been set.
    ''' </summary>
    Private Sub SetTextBoxLocation()
        Try
            _txtMaxValue.Left = 2
            _txtMaxValue.Width = _rect.Left - 4
            _txtMaxValue.Top = _sliderMax.Top + 2 - _txtMaxValue.Height / 2
            _txtMinValue.Left = 2
            _txtMinValue.Width = _rect.Left - 4
            _txtMinValue.Top = _sliderMin.Top + 2 - _txtMinValue.Height / 2
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public ReadOnly Property SliderMin() As Slider
        Get
            SliderMin = _sliderMin
        End Get
    End Property

    Public ReadOnly Property SliderMax() As Slider
        Get
            SliderMax = _sliderMax
        End Get
    End Property

    ''' <summary>
    ''' Centers the min color picker on the top edge of the bar and the max picker on the bottom
    ''' edge, both right-aligned 2 pixels from the control edge; it reads _rectF, so OnPaint
    ''' rebuilds the rectangles before calling it.
    ''' </summary>
    Private Sub LocateColorSelectors()
        Try
            If Not (_colorSelectorMin Is Nothing) And Not (_colorSelectorMax Is Nothing) Then
                _colorSelectorMin.Top = _iTopMargin - _colorSelectorMin.Height / 2
                _colorSelectorMin.Left = Me.Width - 2 - _colorSelectorMin.Width
                _colorSelectorMax.Top = _iTopMargin + _rectF.Height - _colorSelectorMax.Height / 2
                _colorSelectorMax.Left = Me.Width - 2 - _colorSelectorMax.Width
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the number format from the tick spacing, with spaces between digit groups and the
    ''' same decimal bands as GetNoOfDecimals, e.g. spacing 0.05 gives two decimals. For spacing
    ''' below 0.000001 the format stays Nothing, and ToString then uses the general format.
    ''' </summary>
    Public Function GetMarkerFormat() As String
        Dim dblDistance As Double
        Dim sFormat As String
        Try
            dblDistance = CDbl(GetMarkerDistance)
            If dblDistance >= 1 Then
                sFormat = "# ### ### ##0"
            ElseIf dblDistance >= 0.1 And dblDistance < 1 Then
                sFormat = "# ### ### ##0.0"
            ElseIf dblDistance >= 0.01 And dblDistance < 0.1 Then
                sFormat = "# ### ### ##0.00"
            ElseIf dblDistance >= 0.001 And dblDistance < 0.01 Then
                sFormat = "# ### ### ##0.000"
            ElseIf dblDistance >= 0.0001 And dblDistance < 0.001 Then
                sFormat = "# ### ### ##0.0000"
            ElseIf dblDistance >= 0.00001 And dblDistance < 0.0001 Then
                sFormat = "# ### ### ##0.00000"
            ElseIf dblDistance >= 0.000001 And dblDistance < 0.00001 Then
                sFormat = "# ### ### ##0.000000"
            End If
            GetMarkerFormat = sFormat
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Fills the bar with a vertical gradient from the min color at the top to the max color at the
    ''' bottom, or plain LightSteelBlue when both are Transparent. It then draws the outline, a
    ''' center line, and a tick with a label at every marker distance from the min up to the max.
    ''' </summary>
    Private Sub DrawSlider(ByVal gr As Graphics)
        Try
            Dim sFormat As String
            Dim br As LinearGradientBrush
            Dim A As Decimal
            Dim iDiff As Decimal
            Dim iCount As Integer
            Dim dblDistance As Double
            Dim sb As SolidBrush = New SolidBrush(Color.Black)
            Dim pn As Pen = New Pen(Color.Black)
            ' Colors are compared by Name, so only the named Transparent color counts as unset.
            If _colorMax.Name = Color.Transparent.Name And _colorMin.Name = Color.Transparent.Name Then
                br = New LinearGradientBrush(_rect, Color.LightSteelBlue, Color.LightSteelBlue, LinearGradientMode.Vertical)
            Else
                br = New LinearGradientBrush(_rect, _colorMin, _colorMax, LinearGradientMode.Vertical)
            End If

            gr.FillRectangle(br, _rectF)
            gr.DrawRectangle(pn, _rect)
            gr.DrawLine(pn, _rectF.X + _rectF.Width / 2, _rectF.Y, _rectF.X + _rectF.Width / 2, _rectF.Y + _rectF.Height)
            dblDistance = CDbl(GetMarkerDistance)
            sFormat = GetMarkerFormat()
            iCount = (_dblMaxValue - _dblMinValue) / dblDistance
            iDiff = _rectF.Height / iCount
            ' Ticks start at the min itself rather than at a multiple of the spacing; range
            ' 0..100000 with spacing 10000 gives 11 ticks from 0 to 100000.
            For A = _dblMinValue To _dblMaxValue Step dblDistance
                gr.DrawLine(pn, _rectF.X + 6, GetPosOnScale(A), _rectF.X + _rectF.Width - 6, GetPosOnScale(A))
                ' The label is right-aligned 2 pixels left of the bar and vertically centered on
                ' its tick.
                gr.DrawString(A.ToString(sFormat), Font, sb, _rectF.X - 2 - gr.MeasureString(A.ToString(sFormat), Font).Width, GetPosOnScale(A) - gr.MeasureString(A.ToString(sFormat), Font).Height / 2)
            Next
            sb.Dispose()
            pn.Dispose()
            br.Dispose()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Interpolates each RGB channel linearly between the min and max colors by the value's
    ''' fraction of the range, clamped to 0..1, so values outside the range give the end colors. The
    ''' fraction comes from the pixel position and so changes in one-pixel steps. Example: min
    ''' (0,0,255), max (255,0,0) and fraction 0.25 give (64,0,191). The result is opaque, and
    ''' end-color alpha is not used.
    ''' </summary>
    Public Function GetColor(ByVal value As Decimal) As Color
        Try
            Dim R, G, B As Int16
            Dim c As Color
            Dim factor As Decimal
            Dim iPos As Integer = GetPosOnScale(value)
            factor = (iPos - _iTopMargin) / _rect.Height
            If factor > 1 Then factor = 1
            If factor < 0 Then factor = 0
            Dim R1, R2 As Int16
            Dim G1, G2 As Int16
            Dim B1, B2 As Int16
            R1 = _colorMin.R
            G1 = _colorMin.G
            B1 = _colorMin.B
            R2 = _colorMax.R
            G2 = _colorMax.G
            B2 = _colorMax.B
            R = (R2 - R1) * factor + R1
            G = (G2 - G1) * factor + G1
            B = (B2 - B1) * factor + B1
            c = System.Drawing.Color.FromArgb(R, G, B)
            Return c
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Picks the tick spacing from a 1-2-5 series: the first step whose number of intervals across
    ''' the range fits within GetMaxLargeMarker. Example: range 0..100000 with 12 allowed gives
    ''' 10000, since 5000 would need 20 intervals. If no step fits, 0 is returned.
    ''' </summary>
    Private Function GetMarkerDistance() As Decimal
        Try
            Dim iMaxLargeMarker As Integer
            Dim i As Integer
            Dim dblID As Double
            iMaxLargeMarker = GetMaxLargeMarker()
            Dim o() = New Object() {0.0000001, 0.0000002, 0.0000005, 0.000001, 0.000002, 0.000005, 0.00001, 0.00002, 0.00005, 0.0001, 0.0002, 0.0005, 0.001, _
            0.002, 0.005, 0.01, 0.02, 0.05, 0.1, 0.2, 0.5, 1, 2, 5, 10, 20, 50, 100, 200, 500, 1000, 2000, 5000, 10000, _
            20000, 50000, 100000, 200000, 500000, 1000000, 2000000, 5000000, 10000000, 20000000, 50000000, 100000000, 200000000, 500000000, 100000000}
            For i = 0 To o.Length - 1
                If (_dblMaxValue - _dblMinValue) / o(i) <= iMaxLargeMarker Then
                    dblID = o(i)
                    Exit For
                End If
            Next
            Return dblID
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Number of tick labels that fit on the bar, each needing the font height plus 10 pixels.
    ''' Example: bar height 272 and font height 13 give 272 / 23 ≈ 11.8, rounded to 12 on assignment
    ''' to Integer.
    ''' </summary>
    Private Function GetMaxLargeMarker() As Integer
        Try
            Dim iMaxLargeMarker As Integer
            Dim iFontHeight As Integer = Font.Height
            iMaxLargeMarker = _rect.Height / (iFontHeight + _iMarkerDistance)
            Return iMaxLargeMarker
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the bar rectangles from the current size before drawing, since every position
    ''' calculation reads them. It then paints a light gray to white diagonal background, relocates
    ''' the color pickers and draws the scale.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            _rectF = New RectangleF(Me.Width - 48, _iTopMargin, _iWidth, Me.Height - 28)
            _rect = New Rectangle(Me.Width - 48, _iTopMargin, _iWidth, Me.Height - 28)
            Dim Rf As RectangleF
            Rf = New RectangleF(0, 0, Me.Width, Me.Height)
            Dim br As LinearGradientBrush = New LinearGradientBrush(Rf, Color.LightGray, Color.White, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Rf)
            br.Dispose()
            LocateColorSelectors()
            DrawSlider(e.Graphics)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A color picked in the max selector becomes the bottom gradient color; the control repaints
    ''' and passes the change on as ColorChanged, and the min selector handler below does the same
    ''' for the top color.
    ''' </summary>
    Private Sub _colorSelectorMax_ColorChanged(ByVal sender As Object, ByVal e As ColorSelectorEventArgs) Handles _colorSelectorMax.ColorChanged
        Try
            _colorMax = e.ColorSelected
            Refresh()
            RaiseEvent ColorChanged(Me, New System.EventArgs)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Property ColorSelectionEnabled() As Boolean
        Get
            ColorSelectionEnabled = _colorSelectorMax.Enabled
        End Get
        Set(ByVal Value As Boolean)
            _colorSelectorMax.Visible = Value
            _colorSelectorMin.Visible = Value
        End Set
    End Property
    Private Sub _colorSelectorMin_ColorChanged(ByVal sender As Object, ByVal e As ColorSelectorEventArgs) Handles _colorSelectorMin.ColorChanged
        Try
            _colorMin = e.ColorSelected
            Refresh()
            RaiseEvent ColorChanged(Me, New System.EventArgs)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A pixel is valid when it maps to a value inside the scale range, that is, when it lies
    ''' within the bar's vertical span.
    ''' </summary>
    Private Function IsSliderPosValid(ByVal pos As Integer) As Boolean
        Try
            Dim bIsValid As Boolean = False
            Dim val As Decimal = GetValue(pos)
            If val >= GetMinValue() And val <= GetMaxValue() Then
                bIsValid = True
            End If
            Return bIsValid
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Runs while a slider is dragged: converts the dragged slider's new y to a value and
    ''' re-derives the other slider's value from its current center pixel, which snaps that value to
    ''' its pixel. Both fields are written directly, so no clamping or ordering happens, and
    ''' ValueChanged waits for PositionAfterChanged.
    ''' </summary>
    Private Sub _slider_PositionChanged(ByVal sender As Object, ByRef e As SliderEventArgs) Handles _sliderMax.PositionChanged, _sliderMin.PositionChanged
        Dim bOK As Boolean = True
        Dim dMax As Decimal
        Dim dMin As Decimal
        Try
            If e.SliderType = Slider.SliderType.Min Then
                dMin = GetValue(e.Y)
                dMax = GetValue(_sliderMax.Top + _sliderMax.Height / 2)
            End If

            If e.SliderType = Slider.SliderType.Max Then
                dMax = GetValue(e.Y)
                dMin = GetValue(_sliderMin.Top + _sliderMin.Height / 2)
            End If
            _dSliderMaxValue = dMax
            _dSliderMinValue = dMin
            SetTextBoxLocation()
            Dim format As String = GetMarkerFormat()
            _txtMaxValue.Text = GetSliderMaxValueInternal().ToString(format)
            _txtMinValue.Text = GetSliderMinValueInternal().ToString(format)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raises ValueChanged once when a slider drag ends, after PositionChanged has updated the
    ''' values.
    ''' </summary>
    Private Sub _slider_PositionAfterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sliderMax.PositionAfterChanged, _sliderMin.PositionAfterChanged
        RaiseEvent ValueChanged(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Dragging on the background changes the scale range by a step equal to the marker distance;
    ''' with the right button, the step is multiplied by half the pixels moved since the last event.
    ''' Left drag pans: down raises both bounds, up lowers them. Right drag zooms: down narrows the
    ''' range from both ends, up widens it. Example: spacing 10000, range 0..100000 and a right drag
    ''' down by 4 pixels give a step of 20000 and range 20000..80000.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim dblMarkerDistance As Double = CDbl(GetMarkerDistance)
            If e.Button = MouseButtons.Right Then
                dblMarkerDistance *= System.Math.Abs(e.Y - _iYPos)
                dblMarkerDistance /= 2
            End If

            ' While an end is locked, left drags use the step frozen at lock time, and the locked
            ' end ignores its setter, so only the other end moves.
            If e.Button = System.Windows.Forms.MouseButtons.Left And (_bLockedMin Or _bLockedMax) Then
                dblMarkerDistance = _dblScaleIncrease
            End If

            ParseDouble(GetMaxValue(), Globalization.NumberStyles.Float)
            If _iYPos < e.Y Then

                If e.Button = MouseButtons.Right Then
                    ' Each setter checks its value against the other bound as it stands at that
                    ' moment, so a step that would leave the max not above the min is dropped for
                    ' that bound only.
                    SetMaxValue(ParseDouble(GetMaxValue(), Globalization.NumberStyles.Float) - ParseDouble(dblMarkerDistance, Globalization.NumberStyles.Float))
                    SetMinValue(ParseDouble(GetMinValue(), Globalization.NumberStyles.Float) + ParseDouble(dblMarkerDistance, Globalization.NumberStyles.Float))
                ElseIf e.Button = MouseButtons.Left Then

                    SetMaxValue(ParseDouble(GetMaxValue(), Globalization.NumberStyles.Float) + ParseDouble(dblMarkerDistance, Globalization.NumberStyles.Float))
                    SetMinValue(ParseDouble(GetMinValue(), Globalization.NumberStyles.Float) + ParseDouble(dblMarkerDistance, Globalization.NumberStyles.Float))
                End If
            ElseIf _iYPos > e.Y Then
                If e.Button = MouseButtons.Right Then
                    SetMaxValue(ParseDouble(GetMaxValue(), Globalization.NumberStyles.Float) + ParseDouble(dblMarkerDistance, Globalization.NumberStyles.Float))
                    SetMinValue(ParseDouble(GetMinValue(), Globalization.NumberStyles.Float) - ParseDouble(dblMarkerDistance, Globalization.NumberStyles.Float))
                ElseIf e.Button = MouseButtons.Left Then
                    SetMaxValue(ParseDouble(GetMaxValue(), Globalization.NumberStyles.Float) - ParseDouble(dblMarkerDistance, Globalization.NumberStyles.Float))
                    SetMinValue(ParseDouble(GetMinValue(), Globalization.NumberStyles.Float) - ParseDouble(dblMarkerDistance, Globalization.NumberStyles.Float))
                End If
            End If
            ' After any left or right drag move, the sliders are clamped into the changed range
            ' and repositioned, the scale is repainted, and ColorChanged is raised because values
            ' now map to different colors.
            If e.Button = System.Windows.Forms.MouseButtons.Left Or e.Button = MouseButtons.Right Then
                SetSliderMinValue(_dSliderMinValue)
                SetSliderMaxValue(_dSliderMaxValue)
                Refresh()
                RaiseEvent ColorChanged(Me, New System.EventArgs)
            End If
            ' Stored on every move, including moves with no button held, so the first step of a
            ' drag counts only the distance since the last mouse move.
            _iYPos = e.Y
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The sliders and their text boxes are placed again for the new size; their values stay, so
    ''' no ValueChanged is raised.
    ''' </summary>
    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        Try
            ' Size changes raised during InitializeComponent come before Init, so the flag skips
            ' layout until the children exist.
            If _bCtrlsAdded Then
                CreateScaleRectangle()
                SetSliderLocation()
                SetTextBoxLocation()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Resets both end colors to Transparent, which DrawSlider shows as plain LightSteelBlue; each
    ''' color setter raises its own ColorChanged.
    ''' </summary>
    <CustomMenuItemAttribute("Reset Colors", 0)> _
    Public Sub ResetSlider()
        Try
            MinColor = Color.Transparent
            MaxColor = Color.Transparent
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Taking focus on a click makes a text box being edited lose focus, so its Leave handler
    ''' commits the typed value.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        Try
            Focus()
        Catch ex As Exception
            HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Runs before a slider moves: a position that maps outside the scale range cancels the move
    ''' through the ByRef event args, and the slider is pinned to the nearest end of the range
    ''' instead. Example: dragging the max slider above the bar sets it to the min value.
    ''' </summary>
    Private Sub _sliderMax_PositionBeforeChanged(ByVal sender As Object, ByRef e As SliderEventArgs) Handles _sliderMax.PositionBeforeChanged, _sliderMin.PositionBeforeChanged
        Try
            If Not IsSliderPosValid(e.Y) Then
                e.Cancel = True

                If GetValue(e.Y) < GetMinValue() Then
                    If e.SliderType = Slider.SliderType.Max Then
                        SetSliderMaxValue(GetMinValue())
                    ElseIf e.SliderType = Slider.SliderType.Min Then
                        SetSliderMinValue(GetMinValue())
                    End If
                ElseIf GetValue(e.Y) > GetMaxValue() Then
                    If e.SliderType = Slider.SliderType.Min Then
                        SetSliderMinValue(GetMaxValue())
                    ElseIf e.SliderType = Slider.SliderType.Max Then
                        SetSliderMaxValue(GetMaxValue())
                    End If
                End If
            Else
                e.Cancel = False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
End Class
End Namespace
