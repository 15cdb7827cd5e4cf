''' <summary>
''' Records whether a member is to be persisted and, as a PersistAs value from the OLAP constants,
''' in what form. Both values are fixed at construction and read back through read-only properties.
''' Persistable has no declared type, so callers receive the Boolean as Object. Every member rewraps
''' failures as a base Exception that keeps the original as InnerException.
''' </summary>
Public Class PersistableAttribute
    Inherits Attribute
    Private m_bPersistable As Boolean
    Private m_enmPersistAs As Brinolin.OLAP.Constants.Constant.PersistAs
    Public Sub New(ByVal Persistable As Boolean, ByVal enmPersistAs As Brinolin.OLAP.Constants.Constant.PersistAs)
        Try
            Me.m_bPersistable = Persistable
            Me.m_enmPersistAs = enmPersistAs
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub
    Public ReadOnly Property PersistPropertyAs() As Brinolin.OLAP.Constants.Constant.PersistAs
        Get
            Try
                Return Me.m_enmPersistAs
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
    End Property
    ReadOnly Property Persistable()
        Get
            Try
                Return Me.m_bPersistable
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
    End Property
End Class
