' Keeps member searches and lays them out as rows of a flat list. A SearchResult holds search text
' and mode, runs the search through MDXBuilder.SearchForMembers, keeps the returned cellset, and
' records whether it has been searched and expanded. SearchResultList numbers rows so that each
' result takes one header row, followed by one row per position on axis 0 of its cellset when it
' is both searched and expanded. GetRows, GetRow, GetSearchResult and GetValue each walk the list
' using this rule, so a change to it must be made in all four.
Option Explicit On 
Imports Constant = Brinolin.OLAP.Constants.Constant
Imports Brinolin.OLAP.Data


Public Class SearchResult
        Private _sSearchText As String
        Private _enmSearchMode As Constant.SearchMode
        Private _cs As ADOMD.Cellset
        Private _bSearch As Boolean
        Private _bExpanded As Boolean

        ''' <summary>
        ''' A new result starts unsearched and collapsed, so it takes only its header row until
        ''' Search succeeds and Expanded is set.
        ''' </summary>
        Public Sub New(ByVal searchText As String, ByVal searchMode As Constant.SearchMode)
            MDXBuilder.ClearDisallowedCharacters(searchText)
            _sSearchText = searchText
            _enmSearchMode = searchMode
            _bSearch = False
            _bExpanded = False
        End Sub

    Public Sub Search(ByVal od As OLAPData, ByVal dimension As String, ByVal hierarchy As String)
        Try
            ' Runs only for non-empty text; with empty text Searched stays False and Cellset is
            ' left unchanged. Failures are rethrown as ApplicationException.
            If _sSearchText.Length Then
                _cs = MDXBuilder.SearchForMembers(od, dimension, hierarchy, _sSearchText, _enmSearchMode)
                _bSearch = True
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

    Public Property SearchText() As String
            Get
                Return _sSearchText
            End Get
            Set(ByVal Value As String)
                ' Changing the text or type after a search neither reruns the search nor clears
                ' the cellset, and Searched stays True.
                _sSearchText = Value
            End Set
        End Property

        Public Property SearchType() As Constant.SearchMode
            Get
                Return _enmSearchMode
            End Get
            Set(ByVal Value As Constant.SearchMode)
                _enmSearchMode = Value
            End Set
        End Property

        Public ReadOnly Property Cellset() As ADOMD.Cellset
            Get
                Return _cs
            End Get
        End Property

    Public ReadOnly Property Searched() As Boolean
        Get
            Return _bSearch
        End Get
    End Property

    Public Property Expanded() As Boolean
            Get
                Return _bExpanded
            End Get
            Set(ByVal Value As Boolean)
                _bExpanded = Value
            End Set
        End Property
End Class

Public Class SearchResultList
        Inherits ArrayList

        ''' <summary>
        ''' Total row count: one row per result plus the positions of each searched and expanded one.
        ''' For the example above this is 1 + 3 + 1 = 5.
        ''' </summary>
        Public Function GetRows() As Long
            Try
                Dim lCount As Integer = 0
                For Each sr As SearchResult In Me
                lCount = lCount + 1

                    If (sr.Searched And sr.Expanded) Then
                    lCount = lCount + sr.Cellset.Axes(0).Positions.Count
                End If

                Next
                GetRows = lCount
            Catch ex As Exception
                Throw New ApplicationException(ex.Message, ex)
            End Try
        End Function


        ''' <summary>
        ''' Returns the zero-based header row of s, which is the number of rows taken by the results
        ''' before it. With A expanded over 3 positions followed by B, GetRow(B) = 1 + 3 = 4. If s
        ''' is not in the list, the result equals GetRows.
        ''' </summary>
        Public Function GetRow(ByVal s As SearchResult) As Long
            Try
                Dim lCount As Integer = 0
                For Each sr As SearchResult In Me
                If Not sr Is s Then
                        lCount = lCount + 1
                        If (sr.Searched And sr.Expanded) Then
                            lCount = lCount + sr.Cellset.Axes(0).Positions.Count
                        End If
                    Else
                        Exit For
                    End If

                Next
                GetRow = lCount
            Catch ex As Exception
                Throw New ApplicationException(ex.Message, ex)
            End Try
        End Function



    ''' <summary>
    ''' Returns the result whose header row equals row; rows inside an expanded result and rows past
    ''' the end return Nothing. With A expanded over 3 positions followed by B, row 0 gives A, row 4
    ''' gives B, and rows 1 to 3 give Nothing. Row is untyped, so the comparison converts it.
    ''' </summary>
    Public Function GetSearchResult(ByVal row) As SearchResult
        Try
            Dim lCount As Integer = (-1)
            For Each sr As SearchResult In Me
                lCount = lCount + 1
                If lCount = row Then
                    GetSearchResult = sr
                    Exit Function
                End If
                If (sr.Searched And sr.Expanded) Then
                    lCount = lCount + sr.Cellset.Axes(0).Positions.Count
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Function


        ''' <summary>
        ''' A header row returns the literal text "Search Result"; a row inside an expanded result
        ''' returns the first member of the matching cellset position, and rows past the end return
        ''' Nothing.
        ''' </summary>
        Public Function GetValue(ByVal row As Integer) As Object
            Try
                Dim lCount As Integer = (-1)
                Dim lRows As Integer
                For Each sr As SearchResult In Me
                lCount = lCount + 1
                    If lCount = row Then
                        GetValue = "Search Result"
                        Exit Function
                    End If

                If (sr.Expanded And sr.Searched) Then
                    lRows = sr.Cellset.Axes(0).Positions.Count

                Else
                    lRows = 0
                End If


                ' Row falls inside this result's block. With A's header at 0 and 3 positions, row
                ' 2 gives 2 >= 0 + 3 and reads Positions(2 - 1), the second position.
                If (lCount + lRows) >= row Then
                    GetValue = sr.Cellset.Axes(0).Positions(row - (lCount + 1)).Members(0)
                    Exit Function
                End If
                If (sr.Expanded And sr.Searched) Then
                    lCount = lCount + sr.Cellset.Axes(0).Positions.Count
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

End Class
