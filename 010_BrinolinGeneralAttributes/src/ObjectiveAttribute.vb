''' <summary>Provides precoding Objective Information</summary>
<AttributeUsage(AttributeTargets.All)> _
Public Class ObjectiveAttribute
    Inherits Attribute
    Private m_sObjective As String
    ''' <summary>
    ''' Takes a single string and stores it unchecked. The AttributeUsage above leaves AllowMultiple
    ''' at its default, so only one Objective attribute is permitted per target.
    ''' </summary>
    Public Sub New(ByVal Objective As String)
        Try
            m_sObjective = Objective
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Overridable, so a derived attribute can supply its own text in place of the stored one.
    ''' </summary>
    Overridable ReadOnly Property Objective() As String
        Get
            Try
                Return m_sObjective
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
    End Property
End Class
