''' <summary>
''' Holds a serializable collection of export lists that can be looked up by their NamedExport text.
''' AddNamedExport goes through FindNamedExport, so names stay unique when entries arrive that way.
''' Add stores anything without checking. Matching in all three lookups uses String.Equals, so it is
''' exact and case-sensitive.
''' </summary>
<Serializable()> _
Public Class OfficeExportFactory
    Inherits ArrayList
    Public Overloads Function Add(ByVal list As OfficeExportList) As Integer
        MyBase.Add(list)
        ' Returns the Count after adding rather than the new item's index, so the first item added
        ' to an empty collection gives 1, not 0.
        Return Count
    End Function
    Public Function AddNamedExport(ByVal value As OfficeExportList)
        If FindNamedExport(value.NamedExport) Is Nothing Then
            MyBase.Add(value)
        End If
    End Function
    Public Function FindNamedExport(ByVal namedExport As String) As OfficeExportList
        Try
            Dim objExport As OfficeExportList
            Dim bFound As Boolean = False
            For Each objExport In Me
                If objExport.NamedExport.Equals(namedExport) Then
                    bFound = True
                    Exit For
                End If
            Next
            If bFound Then
                Return objExport
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function
    Public Function ExistsNamedExport(ByVal namedExport As String) As Boolean
        Try
            Dim objExport As OfficeExportList
            Dim bFound As Boolean = False
            For Each objExport In Me
                If objExport.NamedExport.Equals(namedExport) Then
                    bFound = True
                    Exit For
                End If
            Next
            If bFound Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function
    Public Sub RemoveNamedExport(ByVal namedExport As String)
        Try
            Dim objExport As OfficeExportList
            For Each objExport In Me
                If objExport.NamedExport.Equals(namedExport) Then
                    ' Leaving the loop straight after Remove is required, because changing the
                    ' ArrayList invalidates the For Each enumerator; only the first matching list
                    ' is removed.
                    Remove(objExport)
                    Exit For
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
End Class
