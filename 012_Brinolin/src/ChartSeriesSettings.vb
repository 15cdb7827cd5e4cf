' Turns string names for a chart series' type, axis types, colour and gradient into typed Dundas
' charting values, parsing them once in the constructor and exposing them through read-only
' properties.
Imports Dundas.Charting.WinControl

Public Class ChartSeriesSettings

#Region " Private Members "
    Private _chartType As SeriesChartType
    Private _xaxis As AxisType
    Private _yAxis As AxisType
    Private _seriesColor As Color
    Private _gradient As GradientType
    Private _iPointWidth As Integer
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Each enum string must match a member name of its enum type; Enum.Parse is called without
    ''' ignoreCase, so "line" fails where "Line" parses to SeriesChartType.Line. pointWidth is
    ''' stored without any range check.
    ''' </summary>
    Public Sub New(ByVal chartType As String, ByVal xaxis As String, ByVal yaxis As String, ByVal seriesColor As String, ByVal gradient As String, ByVal pointWidth As Integer)
        Try
            _chartType = CType([Enum].Parse(GetType(SeriesChartType), chartType), SeriesChartType)
            _xaxis = CType([Enum].Parse(GetType(AxisType), xaxis), AxisType)
            _yAxis = CType([Enum].Parse(GetType(AxisType), yaxis), AxisType)
            ' Color.FromName does not throw for an unknown name, so a misspelt colour is not
            ' caught here.
            _seriesColor = Color.FromName(seriesColor)
            _gradient = CType([Enum].Parse(GetType(GradientType), gradient), GradientType)
            _iPointWidth = pointWidth
        Catch ex As Exception
            ' A null, empty or unmatched enum name is rethrown as a plain Exception, so callers
            ' find the original ArgumentException only in InnerException.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
#End Region

#Region " Public Properties "
    Public ReadOnly Property chartType() As SeriesChartType
        Get
            Return _chartType
        End Get
    End Property

    Public ReadOnly Property XAxis() As AxisType
        Get
            Return _xaxis
        End Get
    End Property

    Public ReadOnly Property YAxis() As AxisType
        Get
            Return _yAxis
        End Get
    End Property

    Public ReadOnly Property SeriesColor() As Color
        Get
            Return _seriesColor
        End Get
    End Property

    Public ReadOnly Property Gradient() As GradientType
        Get
            Return _gradient
        End Get
    End Property

    Public ReadOnly Property PointWidth() As Integer
        Get
            Return _iPointWidth
        End Get
    End Property
#End Region

End Class
