' Stand-in for the Dundas Gauge for WinForms library (Dundas.Gauges.WinControl), written from how this
' program calls it. Enumerations: the program lists most of them by name in its options dialog, so each
' holds the values this stand-in draws (the first is the default); GlassEffect.Simple and ResizeMode.None
' are the ones the program names.
Namespace Dundas.Gauges.WinControl

    Public Enum BackFrameStyle
        None
        Simple
        Edged
    End Enum

    Public Enum BackFrameShape
        Circular
        Rectangular
        RoundedRectangular
    End Enum

    Public Enum CircularPointerType
        Needle
        Marker
        Bar
    End Enum

    Public Enum LinearPointerType
        Marker
        Bar
        Thermometer
    End Enum

    Public Enum NeedleStyle
        Triangle
        Rectangle
        Arrow
    End Enum

    Public Enum GaugeOrientation
        Auto
        Horizontal
        Vertical
    End Enum

    ''' <summary>Where tick marks and scale labels sit relative to the scale bar.</summary>
    Public Enum Placement
        Inside
        Cross
        Outside
    End Enum

    ''' <summary>Tick mark shapes.</summary>
    Public Enum MarkerStyle
        None
        Rectangle
        Triangle
        Circle
        Diamond
    End Enum

    Public Enum GradientType
        None
        LeftRight
        TopBottom
        Center
        DiagonalLeft
        DiagonalRight
        HorizontalCenter
        VerticalCenter
    End Enum

    Public Enum GlassEffect
        None
        Simple
    End Enum

    ''' <summary>AutoFit: a label's text is sized to fill its box; None: drawn in the container's font.</summary>
    Public Enum ResizeMode
        AutoFit
        None
    End Enum

    Public Enum GaugeImageFormat
        Jpeg
        Png
        Gif
        Bmp
        Emf
    End Enum

End Namespace
