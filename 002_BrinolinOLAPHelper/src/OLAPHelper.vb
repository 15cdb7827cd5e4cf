''' <summary>
''' Returns the IsOLAPConsumer flag of the OLAPDataConsumerAttribute declared directly on the
''' object's own type, ignoring inherited attributes, so a subclass of a marked class gives False,
''' as does an unmarked class. Any failure, such as a Nothing instance, is rethrown as a general
''' Exception wrapping the original.
''' </summary>
Public Class OLAPHelper

    Public Shared Function IsOLAPDataConsumer(ByVal instance As Object) As Boolean
        Try

            'Verify that the class has the OLAP data consumer attribute set to true
            Dim t As System.Type = instance.GetType
            Dim isOLAPDataConsumerAttributes() As OLAPDataConsumerAttribute
            isOLAPDataConsumerAttributes = CType(t.GetCustomAttributes(GetType(OLAPDataConsumerAttribute), False), OLAPDataConsumerAttribute())
            If isOLAPDataConsumerAttributes.GetLength(0) <> 0 Then
                Dim isOLAPDataConsumerAttribute As OLAPDataConsumerAttribute = isOLAPDataConsumerAttributes(0)
                Return isOLAPDataConsumerAttribute.IsOLAPConsumer
            Else
                Return False
            End If

        Catch ex As System.Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Function

End Class
