' Computes the Pearson correlation coefficient and a least-squares line y = a + b·x for two paired
' samples, using running sums gathered by the private helpers. The results are returned packed in
' a read-only CorrelationInfo.
Option Explicit On 

Public Class Statistics

    Public Shared Function GetCorrelationInfo(ByVal ax() As Double, ByVal ay() As Double) As CorrelationInfo

        ' N comes from ax alone, so ay must hold at least as many items; ArraySum(ax, ay) also
        ' indexes ay up to the length of ax.
        Dim N As Integer = ax.Length
        Dim Sum_xy As Double = ArraySum(ax, ay)
        Dim Sum_x As Double = ArraySum(ax)
        Dim Sum_y As Double = ArraySum(ay)
        Dim Sum_x2 As Double = ArraySumSquare(ax)
        Dim Sum_y2 As Double = ArraySumSquare(ay)
        ' Example: x = {1,2,3} and y = {2,4,6} give Sum_xy=28, Sum_x=6, Sum_y=12, Sum_x2=14,
        ' Sum_y2=56, so r = 4/√(2·8) = 1, b = 4/2 = 2 and a = 4 − 2·2 = 0.
        Dim corrcoefficient As Object = ((Sum_xy - Sum_x * Sum_y / N) / Math.Sqrt((Sum_x2 - Math.Pow(Sum_x, 2) / N) * (Sum_y2 - Math.Pow(Sum_y, 2) / N)))
        ' If every x is equal or N is 0, a denominator is zero, and Double division yields NaN or
        ' infinity instead of throwing.
        Dim b As Double = (Sum_xy - Sum_x * Sum_y / N) / (Sum_x2 - Math.Pow(Sum_x, 2) / N)
        Dim a As Double = Sum_y / N - b * Sum_x / N

        Return New CorrelationInfo(CDbl(corrcoefficient), a, b)
    End Function

    Private Shared Function ArraySum(ByVal a() As Double) As Double
        Dim s As Double
        Dim i As Integer
        For i = 0 To a.Length - 1
            s += a(i)
        Next
        Return s
    End Function

    Private Shared Function ArraySum(ByVal a1() As Double, _
                                ByVal a2() As Double) As Double
        Dim s As Double
        Dim i As Integer

        For i = 0 To a1.Length - 1
            s += (a1(i) * a2(i))
        Next

        Return s
    End Function

    Private Shared Function ArraySumSquare(ByVal a() As Double) As Double
        Dim s As Double
        Dim i As Integer
        For i = 0 To a.Length - 1
            s += Math.Pow(a(i), 2)
        Next
        Return s
    End Function

End Class

Public Class CorrelationInfo
    Private _dblCorrelationCoefficent As Double
    Private _dbla As Double
    Private _dblb As Double

    Public Sub New(ByVal corrCoefficient As Double, ByVal a As Double, ByVal b As Double)
        _dblCorrelationCoefficent = corrCoefficient
        _dbla = a
        _dblb = b
    End Sub

    Public ReadOnly Property CorrCoefficient() As Double
        Get
            Return _dblCorrelationCoefficent
        End Get
    End Property

    Public ReadOnly Property a() As Double
        Get
            Return _dbla
        End Get
    End Property

    Public ReadOnly Property b() As Double
        Get
            Return _dblb
        End Get
    End Property

End Class
