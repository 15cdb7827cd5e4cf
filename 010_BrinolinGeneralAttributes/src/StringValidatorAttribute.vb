''' <summary>
''' Supplies a description and length bounds that Validator.Validate checks against a marked
''' member's text. Both bounds are inclusive. The first constructor sets both bounds. The second
''' sets MaxLength and a Format string and leaves MinLength at 0, so under it any text up to the
''' maximum length passes the minimum check.
''' </summary>
Public Class StringValidatorAttribute
    Inherits Attribute
    Private _iMinLength As Integer
    Private _iMaxLength As Integer
    Private _sFormat As String
    <StringValidator("", 2, 5)> Private _sDescription As String
    Public Sub New(ByVal description As String, ByVal minLength As Integer, ByVal maxLength As Integer)
        _iMinLength = minLength
        _iMaxLength = maxLength
        _sDescription = description
    End Sub
    Public Sub New(ByVal description As String, ByVal maxLength As Integer, ByVal format As String)
        _iMaxLength = maxLength
        _sFormat = format
        _sDescription = description
    End Sub
    Public ReadOnly Property Description() As String
        Get
            Return _sDescription
        End Get
    End Property
    Public ReadOnly Property MinLength() As Integer
        Get
            Return _iMinLength
        End Get
    End Property
    Public ReadOnly Property MaxLength() As Integer
        Get
            Return _iMaxLength
        End Get
    End Property
    Public ReadOnly Property Format() As String
        Get
            Return _sFormat
        End Get
    End Property
End Class
