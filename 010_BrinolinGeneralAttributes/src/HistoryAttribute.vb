''' <summary>Provides precoding History Information</summary>
<AttributeUsage(AttributeTargets.All, allowmultiple:=True)> _
Public Class HistoryAttribute
    Inherits Attribute
    ''' <summary>
    ''' These are three independent strings that the constructor sets together. None of them is
    ''' checked, so Nothing or empty values are stored as given.
    ''' </summary>
    Private m_sDeveloper As String
    Private m_sHistory As String
    Private m_sComment As String
    ''' <summary>
    ''' Arguments go in the order developer, history, comment. The AttributeUsage above allows
    ''' several History attributes on one target, and each keeps its own three values.
    ''' </summary>
    Public Sub New(ByVal Developer As String, ByVal History As String, ByVal Comment As String)
        Try
            m_sDeveloper = Developer
            m_sHistory = History
            m_sComment = Comment
        Catch ex As Exception
            ' Any failure is rethrown as a base Exception with the same message and the original
            ' as InnerException. Every member of this class follows that pattern.
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the Objective attribute, all three values here have setters, so they can still be
    ''' changed after construction.
    ''' </summary>
    Public Property Developer() As String
        Get
            Try
                Return m_sDeveloper
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                m_sDeveloper = Value
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Set
    End Property
    Public Property History() As String
        Get
            Try
                Return m_sHistory
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                m_sHistory = Value
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Set
    End Property
    Public Property Comment() As String
        Get
            Try
                Return m_sComment
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                m_sComment = Value
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Set
    End Property
End Class
