' Stand-in for the Dundas Chart for WinForms library (Dundas.Charting.WinControl), written from how this
' program calls it: the chart's object model (areas, axes, series, data points, legends, titles). All
' positions are relative, in percent (0-100) of the chart, or of the chart area for InnerPlotPosition.
Imports System.Collections.ObjectModel
Imports System.Linq

Namespace Dundas.Charting.WinControl

    ''' <summary>Collection of chart elements that carry a Name; Item(name) finds one, Add(name) creates one.</summary>
    Public Class NamedCollection(Of T As Class)
        Inherits Collection(Of T)

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                For Each x As T In Me
                    If ElementName(x) = name Then Return x
                Next
                Return NotFound(name)
            End Get
        End Property

        Public Overloads Function Add(name As String) As T
            Dim x As T = CType(Activator.CreateInstance(GetType(T), True), T)
            GetType(T).GetProperty("Name").SetValue(x, name, Nothing)
            Add(x)
            Return x
        End Function

        Public Overloads Function IndexOf(element As Object) As Integer
            Return If(TypeOf element Is T, IndexOf(DirectCast(element, T)), -1)
        End Function

        Friend Overridable Function NotFound(name As String) As T
            Throw New ArgumentException("The collection holds no element named '" & name & "'.")
        End Function

        Private Shared Function ElementName(x As T) As String
            Return CStr(GetType(T).GetProperty("Name").GetValue(x, Nothing))
        End Function
    End Class

    ''' <summary>
    ''' A name no area has refers to the first area (series draw in the first area, and the program
    ''' addresses that one both by its own name and as "Default"); with no area at all, one is added.
    ''' </summary>
    Public Class ChartAreaCollection
        Inherits NamedCollection(Of ChartArea)
        Friend Overrides Function NotFound(name As String) As ChartArea
            Return If(Count = 0, Add(name), Item(0))
        End Function
    End Class

    ''' <summary>A series added to or removed from the chart makes the chart draw itself again.</summary>
    Public Class SeriesCollection
        Inherits NamedCollection(Of Series)
        Friend Chart As Chart

        Protected Overrides Sub InsertItem(index As Integer, item As Series)
            MyBase.InsertItem(index, item)
            Changed(Chart)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As Series)
            MyBase.SetItem(index, item)
            Changed(Chart)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Changed(Chart)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Changed(Chart)
        End Sub

        Private Shared Sub Changed(c As Chart)
            If c IsNot Nothing Then c.Invalidate()
        End Sub
    End Class

    Public Class LegendCollection
        Inherits NamedCollection(Of Legend)
    End Class

    Public Class TitleCollection
        Inherits NamedCollection(Of Title)
    End Class

    ''' <summary>The points of one series; a point added here takes its unset attributes from the series.</summary>
    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)
        Private ReadOnly _series As Series

        Friend Sub New(series As Series)
            _series = series
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As DataPoint)
            item.Owner = _series
            MyBase.InsertItem(index, item)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As DataPoint)
            item.Owner = _series
            MyBase.SetItem(index, item)
        End Sub
    End Class

    ''' <summary>
    ''' Appearance shared by series and data points. A point's attribute that was never set is read from its
    ''' series. Custom attributes are "Name=Value" pairs, read back as "Name=Value, Name2=Value2".
    ''' </summary>
    Public Class DataPointAttributes
        Friend Owner As DataPointAttributes
        Private ReadOnly _attr As New Dictionary(Of String, Object)
        Private ReadOnly _custom As New Dictionary(Of String, String)

        Friend Function IsSet(name As String) As Boolean
            Return _attr.ContainsKey(name) OrElse (name = "CustomAttributes" AndAlso _custom.Count > 0)
        End Function

        Private Function GetAttr(Of TValue)(name As String, def As TValue) As TValue
            Dim v As Object = Nothing
            If _attr.TryGetValue(name, v) Then Return DirectCast(v, TValue)
            Return If(Owner Is Nothing, def, Owner.GetAttr(name, def))
        End Function

        Public Property AxisLabel As String
            Get
                Return GetAttr("AxisLabel", "")
            End Get
            Set(value As String)
                _attr("AxisLabel") = value
            End Set
        End Property

        Public Property Label As String
            Get
                Return GetAttr("Label", "")
            End Get
            Set(value As String)
                _attr("Label") = value
            End Set
        End Property

        Public Property LabelFormat As String
            Get
                Return GetAttr("LabelFormat", "")
            End Get
            Set(value As String)
                _attr("LabelFormat") = value
            End Set
        End Property

        Public Property ShowLabelAsValue As Boolean
            Get
                Return GetAttr("ShowLabelAsValue", False)
            End Get
            Set(value As Boolean)
                _attr("ShowLabelAsValue") = value
            End Set
        End Property

        Public Property Color As Color
            Get
                Return GetAttr("Color", Color.Empty)
            End Get
            Set(value As Color)
                _attr("Color") = value
            End Set
        End Property

        Public Property BackGradientType As GradientType
            Get
                Return GetAttr("BackGradientType", GradientType.None)
            End Get
            Set(value As GradientType)
                _attr("BackGradientType") = value
            End Set
        End Property

        Public Property BackHatchStyle As ChartHatchStyle
            Get
                Return GetAttr("BackHatchStyle", ChartHatchStyle.None)
            End Get
            Set(value As ChartHatchStyle)
                _attr("BackHatchStyle") = value
            End Set
        End Property

        Public Property BorderWidth As Integer
            Get
                Return GetAttr("BorderWidth", 1)
            End Get
            Set(value As Integer)
                _attr("BorderWidth") = value
            End Set
        End Property

        Public Property MarkerSize As Integer
            Get
                Return GetAttr("MarkerSize", 5)
            End Get
            Set(value As Integer)
                _attr("MarkerSize") = value
            End Set
        End Property

        Default Public Property Item(name As String) As String
            Get
                Dim v As String = Nothing
                Return If(_custom.TryGetValue(name, v), v, Nothing)
            End Get
            Set(value As String)
                If value Is Nothing Then _custom.Remove(name) Else _custom(name) = value
            End Set
        End Property

        Public Property CustomAttributes As String
            Get
                Return String.Join(", ", _custom.Select(Function(p) p.Key & "=" & p.Value))
            End Get
            Set(value As String)
                _custom.Clear()
                For Each part As String In If(value, "").Split(","c)
                    Dim kv() As String = part.Split("="c)
                    If kv.Length = 2 Then _custom(kv(0).Trim) = kv(1).Trim
                Next
            End Set
        End Property
    End Class

    Public Class Series
        Inherits DataPointAttributes

        Public Sub New()
            Me.New("")
        End Sub

        Public Sub New(name As String)
            Me.Name = name
            Points = New DataPointCollection(Me)
        End Sub

        Public Property Name As String
        Public ReadOnly Property Points As DataPointCollection
        Public Property Type As SeriesChartType = SeriesChartType.Column
        Public Property XAxisType As AxisType
        Public Property YAxisType As AxisType
    End Class

    Public Class DataPoint
        Inherits DataPointAttributes

        Public Sub New()
        End Sub

        Public Sub New(xValue As Double, yValue As Double)
            Me.XValue = xValue
            YValues = New Double() {yValue}
        End Sub

        Public Property XValue As Double
        Public Property YValues As Double() = New Double() {0}

        Public Function GetValueY(index As Integer) As Double
            Return YValues(index)
        End Function
    End Class

    Public Class ElementPosition
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single
        ''' <summary>True: the chart lays the element out and writes the result into X, Y, Width and Height.</summary>
        Public Property Auto As Boolean = True

        Public Function ToRectangleF() As RectangleF
            Return New RectangleF(X, Y, Width, Height)
        End Function

        Friend Sub SetAuto(r As RectangleF)
            X = r.X : Y = r.Y : Width = r.Width : Height = r.Height
        End Sub
    End Class

    Public Class ChartArea3DStyle
        Public Property Enable3D As Boolean
        Public Property Light As LightStyle = LightStyle.Realistic
        Public Property PointDepth As Integer = 100
        Public Property PointGapDepth As Integer = 100
        Public Property RightAngleAxes As Boolean = True
        Public Property XAngle As Integer = 30
        Public Property YAngle As Integer = 30
    End Class

    Public Class ChartArea3D
        Public ReadOnly Property Area3DStyle As New ChartArea3DStyle
    End Class

    Public Class ChartArea
        Inherits ChartArea3D
        Public Property Name As String = ""
        Public Property BackColor As Color = Color.White
        Public Property BackGradientEndColor As Color = Color.Empty
        Public Property BackGradientType As GradientType
        Public Property EquallySizedAxesFont As Boolean
        Public ReadOnly Property AxisX As New Axis(AxisName.X)
        Public ReadOnly Property AxisY As New Axis(AxisName.Y)
        Public ReadOnly Property AxisX2 As New Axis(AxisName.X2)
        Public ReadOnly Property AxisY2 As New Axis(AxisName.Y2)
        Public ReadOnly Property CursorX As New Cursor
        Public ReadOnly Property CursorY As New Cursor
        Public ReadOnly Property Position As New ElementPosition
        Public ReadOnly Property InnerPlotPosition As New ElementPosition

        Friend Function GetAxis(name As AxisName) As Axis
            Return {AxisX, AxisY, AxisX2, AxisY2}(CInt(name))
        End Function
    End Class

    ''' <summary>Minimum, Maximum: Double.NaN = automatic (the getters keep returning NaN). Interval: 0 = automatic.</summary>
    Public Class AxisScale
        Public Property Enabled As AxisEnabled = AxisEnabled.Auto
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public Property Interval As Double
        Public ReadOnly Property ScrollBar As New AxisScrollBar
    End Class

    Public Class AxisLabels
        Inherits AxisScale
        Public ReadOnly Property LabelStyle As New LabelStyle
    End Class

    Public Class Axis
        Inherits AxisLabels

        Friend ReadOnly Kind As AxisName
        ' Scale (with its tick step) and pixel span of the last paint: value ScaleMin lies at pixel PixFrom, ScaleMax at PixTo.
        Friend ScaleMin As Double = 0, ScaleMax As Double = 1, ScaleStep As Double = 1, PixFrom As Single = 0, PixTo As Single = 1
        Friend Vertical As Boolean

        Public Sub New()
            Me.New(AxisName.X)
        End Sub

        Friend Sub New(kind As AxisName)
            Me.Kind = kind
        End Sub

        Public Property Title As String = ""
        Public Property Arrows As ArrowsType
        Public ReadOnly Property MajorGrid As New Grid With {.Enabled = True}
        Public ReadOnly Property MinorGrid As New Grid

        ''' <summary>Axis value at pixel position p (x for a horizontal axis, y for a vertical one), from the last paint.</summary>
        Public Function PixelPositionToValue(p As Double) As Double
            Return ScaleMin + (p - PixFrom) / (PixTo - PixFrom) * (ScaleMax - ScaleMin)
        End Function

        Friend Function ToPixel(v As Double) As Single
            Return CSng(PixFrom + (v - ScaleMin) / (ScaleMax - ScaleMin) * (PixTo - PixFrom))
        End Function
    End Class

    Public Class LabelStyle
        Public Property Font As Font = New Font("Microsoft Sans Serif", 8)
        Public Property FontAngle As Integer
        ''' <summary>.NET format string for the axis values ("" = general format).</summary>
        Public Property Format As String = ""
        ''' <summary>Distance between labels in axis units; 0 = automatic.</summary>
        Public Property Interval As Double
    End Class

    Public Class Grid
        Public Property Enabled As Boolean
    End Class

    ''' <summary>Scroll bar settings of a zoomed axis (this stand-in does not zoom, so no bar is drawn).</summary>
    Public Class AxisScrollBar
        Public Property BackColor As Color = Color.Empty
        Public Property PositionInside As Boolean
    End Class

    ''' <summary>Cursor and range-selection settings of an area (kept; this stand-in does no cursor zooming).</summary>
    Public Class Cursor
        Public Property AutoScroll As Boolean
        Public Property AxisType As AxisType
        Public Property Interval As Double = 1
        Public Property LineWidth As Integer = 1
        Public Property SelectionColor As Color = Color.LightGray
        Public Property UserEnabled As Boolean
        Public Property UserSelection As Boolean
    End Class

    Public Class Legend
        Public Property Name As String = ""
        Public Property Enabled As Boolean = True
        Public Property Docking As LegendDocking = LegendDocking.Right
        Public Property Alignment As StringAlignment = StringAlignment.Near
        Public Property Font As Font = New Font("Microsoft Sans Serif", 8)
        Public Property BorderColor As Color = Color.Empty
        Public Property BorderStyle As ChartDashStyle = ChartDashStyle.Solid
    End Class

    ''' <summary>An entry of a drawn legend: a series (Name = series name) or, for a pie, one of its points.</summary>
    Public Class LegendItem
        Public Property Name As String = ""
    End Class

    Public Class Title
        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Font As Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        Public Property Visible As Boolean = True
    End Class

    Public Class BorderSkinAttributes
        Public Property SkinStyle As BorderSkinStyle
    End Class

End Namespace
