''' <summary>
''' Pads runs of single quotes in a string to an even length by inserting one more quote, using
''' IsEven on a running count of quotes.
''' </summary>
Public Class General

#Region "String methods"

    Public Shared Function AdjustSingleQuot(ByVal text As String) As String
        Try

            Dim chars() As Char
            Dim character As Char
            Dim i As Integer
            Dim counter As Integer = 0
            chars = text.ToCharArray
            ' Walking backwards lets Insert add characters without shifting indexes still to be
            ' read from chars; for "it's" the quote gives counter 1, then 't' at index 1 inserts
            ' at index 2, giving "it''s".
            For i = chars.Length - 1 To 0 Step -1
                character = CType(chars.GetValue(i), Char)
                If CStr(character) = "'" Then
                    counter += 1
                ElseIf Not IsEven(counter) Then
                    text = text.Insert(i + 1, "'")
                    counter = 0
                End If
            Next
            ' A run of quotes at the very start has no preceding character to trigger the insert,
            ' so it is handled here.
            If Not IsEven(counter) Then
                text = text.Insert(0, "'")
            End If
            Return text
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Private Shared Function IsEven(ByVal Number As Integer) As Boolean
        Try
            If (Number Mod 2 = 0) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally

        End Try
    End Function

#End Region


End Class
