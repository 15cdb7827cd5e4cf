''' <summary>
''' Carries an inclusive range and a description that Validator.Validate reads. A marked member is
''' reported when its value is above MaxValue, below MinValue, or fails IsNumeric. The bounds are
''' stored unchecked, so MinValue may exceed MaxValue.
''' </summary>
Public Class NumberValidatorAttribute
    Inherits Attribute
    Private _iMaxValue As Long
    Private _MinValue As Long
    Private _sDescription As String
    Public Sub New(ByVal description As String, ByVal minValue As Long, ByVal maxValue As Long)
        _MinValue = minValue
        _iMaxValue = maxValue
        _sDescription = description
    End Sub
    Public ReadOnly Property MinValue() As Long
        Get
            Return _MinValue
        End Get
    End Property
    Public ReadOnly Property MaxValue() As Long
        Get
            Return _iMaxValue
        End Get
    End Property
    Public ReadOnly Property Description() As String
        Get
            Return _sDescription
        End Get
    End Property
End Class
