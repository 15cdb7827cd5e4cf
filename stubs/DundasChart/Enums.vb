' Stand-in for the Dundas Chart for WinForms library (Dundas.Charting.WinControl), written from how this
' program calls it. Enumerations: the values the program names; where it lists an enum's names in menus
' and combo boxes (SeriesChartType, GradientType, BorderSkinStyle, LegendDocking, AxisType), the values
' this stand-in draws.
Namespace Dundas.Charting.WinControl

    Public Enum SeriesChartType
        Point
        Line
        Spline
        StepLine
        Bar
        StackedBar
        StackedBar100
        Column
        StackedColumn
        StackedColumn100
        Area
        SplineArea
        StackedArea
        StackedArea100
        Pie
        Doughnut
        Polar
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

    Public Enum BorderSkinStyle
        None
        Emboss
        Raised
        Sunken
    End Enum

    Public Enum LegendDocking
        Top
        Right
        Bottom
        Left
    End Enum

    Public Enum AxisType
        Primary
        Secondary
    End Enum

    Public Enum AxisEnabled
        Auto
        [True]
        [False]
    End Enum

    Public Enum AxisName
        X
        Y
        X2
        Y2
    End Enum

    Public Enum ArrowsType
        None
        Lines
    End Enum

    ''' <summary>Hatch styles; each name is also a System.Drawing.Drawing2D.HatchStyle name.</summary>
    Public Enum ChartHatchStyle
        None
        Percent25
        Percent30
    End Enum

    Public Enum ChartDashStyle
        NotSet
        Solid
    End Enum

    Public Enum ChartElementType
        [Nothing]
        PlottingArea
        DataPoint
        Legend
        LegendItem
        Title
    End Enum

    Public Enum ChartImageFormat
        Jpeg
        Png
        Gif
        Bmp
        Emf
    End Enum

    Public Enum LightStyle
        None
        Realistic
    End Enum

    Public Enum SerializationContent
        All
    End Enum

End Namespace
