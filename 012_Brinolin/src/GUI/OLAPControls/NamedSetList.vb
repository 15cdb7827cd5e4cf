' Keeps a list of NamedSet objects and maps them onto a flat row layout. Each set takes one header
' row, and an expanded set with a loaded cellset adds one row per position on axis 0. GetRows
' counts the rows and fetches any missing cellsets through MDXBuilder.GetNamedSet. GetRow,
' GetNamedSet(row) and GetValue skip the member rows of sets whose Cellset is still Nothing, so
' they agree with the layout only after GetRows has loaded the cellsets. Only Add(NamedSet) and
' DeleteNamedSet raise the added and removed events; inherited ArrayList members raise nothing.
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Helper

Namespace GUI.OLAPControls
Public Class NamedSetList
    Inherits ArrayList

#Region "Named Added"
    Public Event NamedSetAdded As NamedSetAddedEventHandler
    Public Delegate Sub NamedSetAddedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "Removed"
    Public Event NamedRemoved As NamedRemovedEventHandler
    Public Delegate Sub NamedRemovedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "Overrides"
    ''' <summary>
    ''' Raises the event after the item is stored, so handlers already see the new set in the list.
    ''' A call typed as Object resolves to ArrayList.Add and raises no event.
    ''' </summary>
    Public Overloads Sub Add(ByVal ns As NamedSet)
        MyBase.Add(ns)
        RaiseEvent NamedSetAdded(Me, New EventArgs)
    End Sub
    Public Overloads Sub Clear()
        Try
            MyBase.Clear()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
#End Region

#Region "Methods"

    Public Function GetRows(ByVal od As OLAPData) As Integer
        Try
            Dim nRows As Integer = 0
            ' Example: set A is expanded with 3 positions and set B is collapsed. The total is 1 +
            ' 3 + 1 = 5 rows.
            For Each ns As NamedSet In Me
                nRows += 1
                ' Fetches the cellset the first time only; later calls reuse the one cached on the
                ' set.
                If ns.Cellset Is Nothing Then
                    Try
                        Dim cs As ADOMD.Cellset = MDXBuilder.GetNamedSet(od, ns.Name, ns.MDX)
                        ns.Cellset = cs
                        If ns.IsExpanded = True Then
                            nRows += cs.Axes.Item(0).Positions.Count
                        End If
                    Catch ex As Exception
                        ns.IsError = True
                    End Try
                Else
                    If ns.IsExpanded = True Then
                        nRows += ns.Cellset.Axes.Item(0).Positions.Count
                    End If
                End If
            Next
            Return nRows
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns at the first set whose name matches; an empty list gives False.
    ''' </summary>
    Public Function ExistsNamedSet(ByVal name As String) As Boolean
        Try
            Dim bExists As Boolean = False
            For Each ns As NamedSet In Me
                If ns.Name = name Then
                    bExists = True
                    Exit For
                End If
            Next
            Return bExists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Both the name and the location must match, so the same name may exist once as Client and
    ''' once as Server.
    ''' </summary>
    Public Function ExistsNamedSet(ByVal namedSet As String, ByVal location As NamedSet.NamedSetLocation) As Boolean
        Try
            Dim bExists As Boolean = False
            For Each ns As NamedSet In Me
                If ns.Name = namedSet And ns.Location = location Then
                    bExists = True
                    Exit For
                End If
            Next
            Return bExists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Function ExistsNamedSetByMDX(ByVal mdx As String) As Boolean
        Try
            Dim bExists As Boolean = False
            For Each ns As NamedSet In Me
                If ns.MDX = mdx Then
                    bExists = True
                    Exit For
                End If
            Next
            Return bExists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Shared check that accepts only letters, digits and whitespace. For example, "Top 10" passes
    ''' and "Top-10" fails. An empty string passes because the loop never runs.
    ''' </summary>
    Public Shared Function IsNamedSetNameValid(ByVal namedSet As String) As Boolean
        Try
            Dim bReturn As Boolean = True
            Dim c As CharEnumerator = namedSet.GetEnumerator
            Do While c.MoveNext
                If Not (Char.IsLetterOrDigit(c.Current) Or Char.IsWhiteSpace(c.Current)) Then
                    bReturn = False
                    Exit Do
                End If
            Loop
            Return bReturn
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Looks for another set with the same MDX, ignoring any set whose name equals
    ''' excludingNamedSet.
    ''' </summary>
    Public Function ExistsNamedSetByMDX(ByVal excludingNamedSet As String, ByVal mdx As String) As Boolean
        Try
            Dim bExists As Boolean = False
            For Each ns As NamedSet In Me
                If ns.MDX = mdx And ns.Name <> excludingNamedSet Then
                    bExists = True
                    Exit For
                End If
            Next
            Return bExists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the zero-based header row of ns. With A expanded (3 positions) before B, B's row is
    ''' 1 + 3 = 4. If ns is not in the list, the result is the total row count.
    ''' </summary>
    Public Function GetRow(ByVal ns As NamedSet) As Long
        Try
            Dim lRow As Integer = 0
            For Each o As NamedSet In Me
                If o Is ns Then
                    Exit For
                Else
                    lRow += 1
                    If Not o.Cellset Is Nothing And o.IsExpanded = True Then
                        lRow += o.Cellset.Axes.Item(0).Positions.Count
                    End If
                End If
            Next
            Return lRow
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Removes only the first match. Exit For is required because an ArrayList enumerator throws on
    ''' the next MoveNext once the list has changed.
    ''' </summary>
    Public Sub DeleteNamedSet(ByVal name As String)
        Try
            For Each ns As NamedSet In Me
                If ns.Name = name Then
                    MyBase.Remove(ns)
                    RaiseEvent NamedRemoved(Me, New EventArgs)
                    Exit For
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The loop variable is declared outside the loop so it still holds the match after Exit For.
    ''' bExists is needed because after a full loop with no match, ns holds the last item.
    ''' </summary>
    Public Function GetNamedSet(ByVal name As String) As NamedSet
        Try
            Dim bExists As Boolean = False
            Dim ns As NamedSet
            For Each ns In Me
                If ns.Name = name Then
                    bExists = True
                    Exit For
                End If
            Next
            If bExists = True Then
                Return ns
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' The exclusion compares references, so another instance with the same name can still be
    ''' returned.
    ''' </summary>
    Public Function GetNamedSet(ByVal name As String, ByVal excludingNamedSet As NamedSet) As NamedSet
        Try
            Dim bExists As Boolean = False
            Dim ns As NamedSet
            For Each ns In Me
                If ns.Name = name And Not ns Is excludingNamedSet Then
                    bExists = True
                    Exit For
                End If
            Next
            If bExists = True Then
                Return ns
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' The reverse of GetRow: it returns a set only for a header row. With A expanded (3 positions)
    ''' then B, row 0 gives A, rows 1 to 3 give Nothing, and row 4 gives B.
    ''' </summary>
    Public Function GetNamedSet(ByVal row As Long) As NamedSet
        Try
            Dim iCurrentRow As Integer = -1
            For Each ns As NamedSet In Me
                iCurrentRow += 1
                If iCurrentRow = row Then
                    Return ns
                End If
                If Not ns.Cellset Is Nothing And ns.IsExpanded = True Then
                    iCurrentRow += ns.Cellset.Axes.Item(0).Positions.Count
                End If
            Next
            Return Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' A header row returns display text. A member row returns the first member of the matching
    ''' position on axis 0. Rows past the end return Nothing.
    ''' </summary>
    Public Function GetValue(ByVal row As Integer) As Object
        Try
            Dim iCpsCount As Integer
            Dim iCurrentRow As Integer = -1
            For Each ns As NamedSet In Me
                iCurrentRow += 1
                If iCurrentRow = row Then
                    Return "Named Set (" & ns.Name & ")"
                End If
                If Not ns.Cellset Is Nothing And ns.IsExpanded = True Then
                    iCpsCount = ns.Cellset.Axes.Item(0).Positions.Count
                Else
                    iCpsCount = 0
                End If
                ' For a non-negative row this branch runs only when row falls within this set's
                ' member rows. Example: header at 0 and row 2 give position index 2 - (0 + 1) = 1.
                If iCurrentRow + iCpsCount >= row Then
                    Return ns.Cellset.Axes.Item(0).Positions.Item(row - (iCurrentRow + 1)).Members.Item(0)
                Else
                    If Not ns.Cellset Is Nothing And ns.IsExpanded = True Then
                        iCurrentRow += ns.Cellset.Axes.Item(0).Positions.Count
                    End If
                End If
            Next
            Return Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

#End Region

End Class
End Namespace
