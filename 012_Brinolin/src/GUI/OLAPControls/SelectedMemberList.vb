' Tracks the members a user has selected. Each member is recorded with its dimension, hierarchy,
' caption, unique name, level depth, row, column and child count. SelectedMemberList is an
' ArrayList treated as keyed by unique name: Add skips a member whose unique name is already
' present, Find and Exists look it up, Remove drops it, and Clear empties the list while
' invalidating an OLAPGrid so it repaints. Every lookup scans from the end and compares unique
' names with ordinary string equality.
Namespace GUI.OLAPControls
    ''' <summary>
    ''' Read-only record of one selected member; every value is fixed by the constructor and exposed
    ''' through a matching property.
    ''' </summary>
    Public Class SelectedMember

    Private _sDimension As String
    Private _sHierarchy As String
    Private _sCaption As String
    Private _sUniqueName As String
    Private _iRow As Integer
    Private _iCol As Integer
    Private _iLevelDepth As Integer
    Private _iChildCount As Integer

    Public Sub New(ByVal dimension As String, ByVal hierarchy As String, _
                    ByVal caption As String, ByVal uniqueName As String, _
                    ByVal levelDepth As Integer, ByVal row As Integer, _
                    ByVal col As Integer, _
                    ByVal childCount As Integer)

        _sCaption = caption
        _sDimension = dimension
        _sHierarchy = hierarchy
        _sUniqueName = uniqueName
        _iLevelDepth = levelDepth
        _iRow = row
        _iCol = col
        _iChildCount = childCount

    End Sub

        Public ReadOnly Property Dimension() As String
            Get
                Return _sDimension
            End Get
        End Property

        Public ReadOnly Property Hierarchy() As String
            Get
                Return _sHierarchy
            End Get
        End Property

        Public ReadOnly Property Caption() As String
            Get
                Return _sCaption
            End Get
        End Property


        Public ReadOnly Property LevelDepth() As Integer
            Get
                Return _iLevelDepth
            End Get
        End Property

        Public ReadOnly Property ChildCount() As Integer
            Get
                Return _iChildCount
            End Get
        End Property


        Public ReadOnly Property Row() As Integer
            Get
                Return _iRow
            End Get
        End Property

        Public ReadOnly Property Col() As Integer
            Get
                Return _iCol
            End Get
        End Property

        Public ReadOnly Property UniqueName() As String
            Get
                Return _sUniqueName
            End Get
        End Property

    End Class
'------------------------------------------------------------------------------------------
' Selected member collection
'------------------------------------------------------------------------------------------

    Public Class SelectedMemberList
        Inherits ArrayList

        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Keeps unique names distinct only through this overload; the inherited ArrayList
        ''' Add(Object), Insert and similar methods still exist and perform no check. A selMember of
        ''' Nothing fails on UniqueName and is rethrown wrapped.
        ''' </summary>
        Public Overloads Sub Add(ByVal selMember As SelectedMember)
            Try
            ' Exists returns an untyped Object, so CBool converts it back to a Boolean.
            If Not CBool(Exists(selMember.UniqueName)) Then
                MyBase.Add(selMember)
            End If
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Removes entries from the last index down to 0 so the remaining indices stay valid, and
        ''' invalidates the grid once per removed entry; an empty list causes no invalidation. The
        ''' inherited parameterless Clear still empties the list without touching the grid.
        ''' </summary>
        Public Overloads Sub Clear(ByVal olapGrid As OLAPGrid)

            Dim s As SelectedMember
            Dim i As Integer
            Try


                For i = Count - 1 To 0 Step -1
                    s = CType(Me(i), SelectedMember)
                    Me.RemoveAt(i)
                    olapGrid.Invalidate()
                Next i
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub


        ''' <summary>
        ''' Returns the matching SelectedMember as an untyped Object, or Nothing when no entry has
        ''' that unique name. Because the scan runs backwards, for names A, B, C, Find("B") checks C
        ''' and then B; if duplicates were ever inserted through the base methods, the one added
        ''' last is returned.
        ''' </summary>
        Public Function Find(ByVal uniqueName As String)
            Dim bFound As Boolean = False
            Dim s As SelectedMember
            Dim i As Integer
            Try


            For i = Count - 1 To 0 Step -1
                s = CType(Me(i), SelectedMember)
                If s.UniqueName = uniqueName Then
                    bFound = True
                    Exit For
                End If
            Next i
            If bFound Then
                Find = s
            Else
                Find = Nothing
            End If
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)

            End Try
        End Function

        ''' <summary>
        ''' Uses the same backward scan as Find but returns only a Boolean, boxed in an untyped
        ''' Object.
        ''' </summary>
        Public Overloads Function Exists(ByVal uniqueName As String)
            Dim bFound As Boolean = False
            Dim s As SelectedMember
            Dim i As Integer
            Try


            For i = Count - 1 To 0 Step -1
                s = CType(Me(i), SelectedMember)
                If s.UniqueName = uniqueName Then
                    bFound = True
                    Exit For
                End If
            Next i
            Exists = bFound
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try

        End Function

        ''' <summary>
        ''' Removes at most one entry, the last one with that unique name, and does nothing when
        ''' there is no match.
        ''' </summary>
        Public Overloads Sub Remove(ByVal uniqueName As String)
            Dim s As SelectedMember
            Dim i As Integer
            Try

            For i = Count - 1 To 0 Step -1
                s = CType(Me(i), SelectedMember)
                If s.UniqueName = uniqueName Then
                    RemoveAt(i)
                    Exit For
                End If
            Next i

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub


    End Class

End Namespace
