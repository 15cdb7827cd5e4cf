' Stand-in for the Dundas Gauge for WinForms library (Dundas.Gauges.WinControl), written from how this
' program calls it: the gauge object model. Add(name) on the gauge collections creates a gauge that already
' has one scale, one pointer on that scale and one range. Locations and sizes are percent (0-100) of the
' parent: the container, or for a label whose Parent names a gauge, that gauge.
Imports System.Collections.ObjectModel

Namespace Dundas.Gauges.WinControl

    ''' <summary>Collection of named gauge elements; Add(name) creates one, Item(name) finds one.</summary>
    Public Class NamedCollection(Of T As Class)
        Inherits Collection(Of T)
        Friend Container As GaugeContainer

        Friend Sub New(container As GaugeContainer)
            Me.Container = container
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                For Each x As T In Me
                    If CStr(GetType(T).GetProperty("Name").GetValue(x, Nothing)) = name Then Return x
                Next
                Throw New ArgumentException("The collection holds no element named '" & name & "'.")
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

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            Dim g As GaugeBase = TryCast(item, GaugeBase)
            If g IsNot Nothing Then g.Container = Container
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class CircularGaugeCollection
        Inherits NamedCollection(Of CircularGauge)
        Friend Sub New(container As GaugeContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class LinearGaugeCollection
        Inherits NamedCollection(Of LinearGauge)
        Friend Sub New(container As GaugeContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class GaugeLabelCollection
        Inherits NamedCollection(Of GaugeLabel)
        Friend Sub New(container As GaugeContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class NumericIndicatorCollection
        Inherits NamedCollection(Of NumericIndicator)
        Friend Sub New(container As GaugeContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class CircularScaleCollection
        Inherits NamedCollection(Of CircularScale)
        Friend Sub New()
            MyBase.New(Nothing)
        End Sub
    End Class

    Public Class LinearScaleCollection
        Inherits NamedCollection(Of LinearScale)
        Friend Sub New()
            MyBase.New(Nothing)
        End Sub
    End Class

    Public Class CircularPointerCollection
        Inherits NamedCollection(Of CircularPointer)
        Friend Sub New()
            MyBase.New(Nothing)
        End Sub
    End Class

    Public Class LinearPointerCollection
        Inherits NamedCollection(Of LinearPointer)
        Friend Sub New()
            MyBase.New(Nothing)
        End Sub
    End Class

    Public Class RangeCollection
        Inherits NamedCollection(Of Range)
        Friend Sub New()
            MyBase.New(Nothing)
        End Sub
    End Class

    Public Class GaugeLocation
        Public Property X As Single
        Public Property Y As Single
    End Class

    Public Class GaugeSize
        Public Property Width As Single = 100
        Public Property Height As Single = 100
    End Class

    Public MustInherit Class GaugeBase
        Friend Container As GaugeContainer
        Private _location As New GaugeLocation
        Private _size As New GaugeSize

        Public Property Name As String = ""
        Public ReadOnly Property BackFrame As New BackFrame
        ''' <summary>Used as a plain flag by the program; drawing does not depend on it.</summary>
        Public Property Selected As Boolean
        ''' <summary>Higher values are drawn later, on top.</summary>
        Public Property ZOrder As Integer

        ''' <summary>Assigning a new location places the gauge by hand, which turns the container's AutoLayout off.</summary>
        Public Property Location As GaugeLocation
            Get
                Return _location
            End Get
            Set(value As GaugeLocation)
                _location = value
                If Container IsNot Nothing Then Container.AutoLayout = False
            End Set
        End Property

        ''' <summary>Assigning a new size places the gauge by hand, which turns the container's AutoLayout off.</summary>
        Public Property Size As GaugeSize
            Get
                Return _size
            End Get
            Set(value As GaugeSize)
                _size = value
                If Container IsNot Nothing Then Container.AutoLayout = False
            End Set
        End Property
    End Class

    Public Class CircularGauge
        Inherits GaugeBase

        Public Sub New()
            Scales.Add("Default")
            Pointers.Add("Default").ScaleName = "Default"
            Ranges.Add("Default")
        End Sub

        Public ReadOnly Property Scales As New CircularScaleCollection
        Public ReadOnly Property Pointers As New CircularPointerCollection
        Public ReadOnly Property Ranges As New RangeCollection
    End Class

    Public Class LinearGauge
        Inherits GaugeBase

        Public Sub New()
            BackFrame.Shape = BackFrameShape.RoundedRectangular
            Scales.Add("Default")
            Pointers.Add("Default").ScaleName = "Default"
            Ranges.Add("Default")
        End Sub

        Public Property Orientation As GaugeOrientation
        Public ReadOnly Property Scales As New LinearScaleCollection
        Public ReadOnly Property Pointers As New LinearPointerCollection
        Public ReadOnly Property Ranges As New RangeCollection
    End Class

    Public Class BackFrame
        Public Property Style As BackFrameStyle = BackFrameStyle.Edged
        Public Property Shape As BackFrameShape = BackFrameShape.Circular
        Public Property BackColor As Color = Color.WhiteSmoke
        Public Property BackGradientEndColor As Color = Color.Silver
        Public Property BackGradientType As GradientType = GradientType.DiagonalLeft
        Public Property FrameColor As Color = Color.DimGray
        Public Property FrameGradientEndColor As Color = Color.Gainsboro
        Public Property FrameGradientType As GradientType = GradientType.DiagonalLeft
        Public Property GlassEffect As GlassEffect
    End Class

    ''' <summary>
    ''' Minimum and Maximum accept any values in any order (nothing is drawn on a scale whose range is empty or
    ''' not finite). Interval: Double.NaN = automatic.
    ''' </summary>
    Public MustInherit Class ScaleBase
        Public Property Name As String = ""
        Public Property Minimum As Double = 0
        Public Property Maximum As Double = 100
        Public Property Interval As Double = Double.NaN
        Public Property IntervalOffset As Double
        Public Property Logarithmic As Boolean
        Public Property Reversed As Boolean
        Public Property FillColor As Color = Color.CornflowerBlue
        Public Property FillGradientEndColor As Color = Color.White
        Public Property FillGradientType As GradientType
        Public Property ShadowOffset As Single = 1
        ''' <summary>Thickness of the scale bar, percent of the gauge size.</summary>
        Public Property Width As Single = 4
        Public ReadOnly Property MajorTickMark As New CustomTickMark With {.FillColor = Color.Black}
        Public ReadOnly Property MinorTickMark As New CustomTickMark With {.FillColor = Color.Gray}
        Public ReadOnly Property MinimumPin As New ScalePin
    End Class

    Public Class CircularScale
        Inherits ScaleBase
        Public ReadOnly Property LabelStyle As New CircularLabelStyle
        ''' <summary>Degrees, 0 = straight down, clockwise.</summary>
        Public Property StartAngle As Single = 30
        Public Property SweepAngle As Single = 300
        ''' <summary>Percent of the gauge size.</summary>
        Public Property Radius As Single = 37
    End Class

    Public Class LinearScale
        Inherits ScaleBase
        Public ReadOnly Property LabelStyle As New LinearLabelStyle
        ''' <summary>Position across the gauge, percent.</summary>
        Public Property Position As Single = 50
        ''' <summary>Distance of the scale ends from the gauge ends, percent of its length.</summary>
        Public Property StartMargin As Single = 8
        Public Property EndMargin As Single = 8
    End Class

    ''' <summary>Scale labels. Interval: Double.NaN = at the scale's major tick marks. FormatString: .NET format.</summary>
    Public Class LinearLabelStyle
        Public Property Font As Font = New Font("Microsoft Sans Serif", 10)
        Public Property FontAngle As Single
        Public Property FormatString As String = ""
        Public Property Interval As Double = Double.NaN
        Public Property IntervalOffset As Double
        Public Property Placement As Placement
        Public Property ShowEndLabels As Boolean = True
    End Class

    Public Class CircularLabelStyle
        Inherits LinearLabelStyle
    End Class

    Public Class CustomTickMark
        Public Property Shape As MarkerStyle = MarkerStyle.Rectangle
        Public Property Placement As Placement = Placement.Cross
        Public Property FillColor As Color
    End Class

    ''' <summary>A stop just before the scale minimum; the pointer of a value below the minimum rests there.</summary>
    Public Class ScalePin
        Public Property Enable As Boolean
    End Class

    ''' <summary>Value: Double.NaN = no pointer drawn. Width: percent of the gauge size.</summary>
    Public MustInherit Class PointerBase
        Public Property Name As String = ""
        Public Property ScaleName As String = ""
        Public Property ToolTip As String = ""
        Public Property Value As Double
        Public Property Width As Single = 5
    End Class

    Public Class CircularPointer
        Inherits PointerBase
        Public Property Type As CircularPointerType
        Public Property NeedleStyle As NeedleStyle
        Public Property NeedleCapVisible As Boolean = True
        Public Property NeedleCapOnTop As Boolean = True
        ''' <summary>Diameter, percent of the gauge size.</summary>
        Public Property NeedleCapWidth As Single = 12
    End Class

    Public Class LinearPointer
        Inherits PointerBase
        Public Property Type As LinearPointerType
    End Class

    ''' <summary>A coloured band along the first scale, from StartValue to EndValue.</summary>
    Public Class Range
        Public Property Name As String = ""
        Public Property StartValue As Double = 70
        Public Property EndValue As Double = 100
        Public Property FillColor As Color = Color.IndianRed
    End Class

    Public Class GaugeLabel
        Public Property Name As String = ""
        Public Property Text As String = ""
        ''' <summary>Name of the gauge the label belongs to; "" = the container.</summary>
        Public Property Parent As String = ""
        Public Property ResizeMode As ResizeMode
        Public Property ToolTip As String = ""
        Public Property ZOrder As Integer
        Public Property Location As New GaugeLocation
        Public Property Size As New GaugeSize With {.Width = 30, .Height = 10}
    End Class

    ''' <summary>Digital read-outs (this program only removes them).</summary>
    Public Class NumericIndicator
        Public Property Name As String = ""
    End Class

    Public Class GaugeGraphics
        Private ReadOnly _g As Graphics

        Friend Sub New(g As Graphics)
            _g = g
        End Sub

        Public Sub FillRectangle(brush As Brush, rect As RectangleF)
            _g.FillRectangle(brush, rect)
        End Sub
    End Class

    Public Class GaugePaintEventArgs
        Inherits EventArgs

        Friend Sub New(g As GaugeGraphics)
            Graphics = g
        End Sub

        Public ReadOnly Property Graphics As GaugeGraphics
    End Class

    ''' <summary>Object: the gauge (or container-level label) under the position; Nothing on the background.</summary>
    Public Class HitTestResult
        Public Property [Object] As Object
    End Class

End Namespace
