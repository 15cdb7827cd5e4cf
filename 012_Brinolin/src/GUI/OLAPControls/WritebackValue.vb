' Holds one of two shapes of data: a grid cell's row, column and Double value, or a chart Series
' paired with an OLAPDataPoint. Each constructor fills only its own fields and leaves the rest at
' their defaults, so callers should read the properties that match how the instance was built.
' Every field can still be changed later through its property.
Imports Dundas.Charting.WinControl
Namespace GUI.OLAPControls
Public Class WritebackValue

#Region " Private Member Variables "
    Private _dblValue As Double
    Private _iRow As Integer
    Private _iCol As Integer
    Private _dp As OLAPDataPoint
    Private _Series As Dundas.Charting.WinControl.Series
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Grid-cell form: sets only row, column and value, so Series and OLAPDatapoint stay Nothing.
    ''' </summary>
    Public Sub New(ByVal row As Integer, ByVal col As Integer, ByVal value As Double)
        MyBase.New()

        _dblValue = value
        _iCol = col
        _iRow = row
    End Sub

    ''' <summary>
    ''' Chart form: sets only the series and data point, so Row, Col and Value stay 0 unless set
    ''' afterwards.
    ''' </summary>
    Public Sub New(ByVal s As Series, ByVal dp As OLAPDataPoint)
        MyBase.New()

        Me._Series = s
        Me._dp = dp
    End Sub

#End Region

#Region " Public Properties "

    Public Property Row() As Integer
        Get
            Return _iRow
        End Get
        Set(ByVal Value As Integer)
            _iRow = Value
        End Set
    End Property

    Public Property Col() As Integer
        Get
            Return Me._iCol
        End Get
        Set(ByVal Value As Integer)
            _iCol = Value
        End Set
    End Property

    Public Property Value() As Double
        Get
            Return _dblValue
        End Get
        Set(ByVal Value As Double)
            _dblValue = Value
        End Set
    End Property

    Public Property OLAPDatapoint() As OLAPDataPoint
        Get
            Return Me._dp
        End Get
        Set(ByVal Value As OLAPDataPoint)
            Me._dp = Value
        End Set
    End Property

    Public Property Series() As Dundas.Charting.WinControl.Series
        Get
            Return Me._Series
        End Get
        Set(ByVal Value As Dundas.Charting.WinControl.Series)
            Me._Series = Value
        End Set
    End Property

#End Region

End Class
End Namespace
