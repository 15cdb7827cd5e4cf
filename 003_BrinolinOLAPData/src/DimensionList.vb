' Keeps the collection of DimensionContainer objects for a layout and maintains each group's Index
' numbering as dimensions are added, inserted, removed, moved between groups or turned into
' slicers. Index is a per-type position, independent of where a container sits in the underlying
' ArrayList, which is appended to; GetDimensions sorts a group by Index when positional order is
' needed. Mutators raise a Before event with empty EventArgs and then an event carrying the
' affected container. Binary serialization stores containers in list order and rebuilds the list
' without raising events.
Imports System
Imports System.Collections
Imports System.Runtime.Serialization

<Serializable()> Public Class DimensionList
    Inherits ArrayList
    Implements ISerializable

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New()
        Try
            Dim en As SerializationInfoEnumerator = info.GetEnumerator
            While en.MoveNext
                ' Values are appended in the order the enumerator yields them, ignoring their
                ' names, and MyBase.Add is used so no Added events fire while the list is rebuilt.
                MyBase.Add(en.Value)
            End While
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each container is stored as one value, named by its place in the list.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Try
            Dim dimContainer As DimensionContainer
            Dim iCount As Integer = 0
            ' Walks list order, not Index order; any element that is not a DimensionContainer
            ' makes the loop's cast throw.
            For Each dimContainer In Me
                info.AddValue(iCount.ToString, dimContainer)
                iCount += 1
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Returns the group's count minus one: three Row containers give 2 and an empty group gives
    ''' -1, so Add places a new member at iMax + 1.
    ''' </summary>
    Private Function GetMaxIndex(ByVal type As DimensionContainer.DimensionType) As Integer
        Try
            Dim iMax As Integer = -1
            Dim dimContainer As DimensionContainer
            For Each dimContainer In Me
                If dimContainer.GetDimensionType = type Then
                    iMax = iMax + 1
                End If
            Next
            Return iMax
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Closes a gap in one group. With Row indices 0, 1, 2, 3, removing index 1 calls this with 2,
    ''' so 2 becomes 1 and 3 becomes 2; other groups are untouched.
    ''' </summary>
    Private Sub IndicesDecrement(ByVal type As DimensionContainer.DimensionType, ByVal indexFrom As Integer)
        Try
            Dim container As DimensionContainer
            For Each container In Me
                If container.GetDimensionType = type And container.Index >= indexFrom Then
                    container.Index -= 1
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a gap in one group so a container can take indexFrom: with Row indices 0, 1, 2,
    ''' inserting at 1 turns 1 and 2 into 2 and 3.
    ''' </summary>
    Private Sub IndicesIncrease(ByVal type As DimensionContainer.DimensionType, ByVal indexFrom As Integer)
        Try
            Dim container As DimensionContainer
            For Each container In Me
                If container.GetDimensionType = type And container.Index >= indexFrom Then
                    container.Index += 1
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Used by Move on a container already taken out of the list, so the shift does not touch it;
    ''' the clamp uses the whole list's Count, and appending through the Add overload raises
    ''' DimensionBeforeAdded and DimensionAdded.
    ''' </summary>
    Private Function Insert(ByVal dimContainer As DimensionContainer, ByVal index As Integer) As DimensionContainer
        Try
            IndicesIncrease(dimContainer.GetDimensionType, index)
            If index > Me.Count Then index = Me.Count
            dimContainer.Index = index
            Add(dimContainer)

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Shifts later group members up before appending the new container. The clamp compares with
    ''' the whole list's Count before the add: in a list of 4 containers, index 9 becomes 3.
    ''' </summary>
    Public Function Insert(ByVal dimension As String, ByVal hierarchy As String, ByVal type As DimensionContainer.DimensionType, ByVal index As Integer) As DimensionContainer
        Try
            Dim dimContainer As New DimensionContainer(dimension, hierarchy, type)
            RaiseEvent DimensionBeforeAdded(Me, New EventArgs)
            IndicesIncrease(type, index)
            If index >= Me.Count Then index = Me.Count - 1
            dimContainer.Index = index
            Me.Add(dimContainer)
            RaiseEvent DimensionAdded(Me, New DimensionListEventArgs(dimContainer))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Overloads Sub Remove(ByVal dimension As String, ByVal hierarchy As String, ByVal convertToSlicer As Boolean)
        Try
            ' Matches dimension and hierarchy in any group, first hit in list order; an unknown
            ' pair returns silently with no events.
            Dim dimContainer As DimensionContainer = Me.GetDimension(dimension, hierarchy)
            If dimContainer Is Nothing Then Exit Sub
            RaiseEvent DimensionBeforeRemoved(Me, New EventArgs)
            ' Index and type are captured before the type may change, because the gap must be
            ' closed in the group the container is leaving.
            Dim index As Integer = dimContainer.Index
            Dim dimType As DimensionContainer.DimensionType = dimContainer.GetDimensionType
            ' Any dimension other than Measures stays in the list as a slicer, keeping its old
            ' Index value; Measures, or a False flag, is removed from the list.
            If convertToSlicer And Not dimension = "Measures" Then
                dimContainer.SetDimensionType(DimensionContainer.DimensionType.Slicer)
            Else
                MyBase.Remove(dimContainer)
            End If
            IndicesDecrement(dimType, index + 1)
            RaiseEvent DimensionRemoved(Me, New DimensionListEventArgs(dimContainer))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the string overload, this removes the container without renumbering its group.
    ''' </summary>
    Public Overloads Sub Remove(ByVal dimension As DimensionContainer)
        RaiseEvent DimensionBeforeRemoved(Me, New EventArgs)
        MyBase.Remove(dimension)
        RaiseEvent DimensionRemoved(Me, New DimensionListEventArgs(dimension))
    End Sub

    Public Overloads Sub Add(ByVal dimension As DimensionContainer)
        RaiseEvent DimensionBeforeAdded(Me, New EventArgs)
        MyBase.Add(dimension)
        RaiseEvent DimensionAdded(Me, New DimensionListEventArgs(dimension))
    End Sub

    ''' <summary>
    ''' Reuses a slicer with the same dimension and hierarchy: its type is switched and it gets iMax
    ''' + 1, computed before the switch so it is not counted. Otherwise a new container is made only
    ''' if the pair is not already in that group; if it is, nothing changes, no events fire and
    ''' Nothing is returned. Example: with Row indices 0 and 1, a new Row dimension gets Index 2.
    ''' </summary>
    Public Overloads Function Add(ByVal dimension As String, ByVal hierarchy As String, ByVal type As DimensionContainer.DimensionType) As DimensionContainer
        Try
            Dim iMax As Integer = Me.GetMaxIndex(type)
            Dim dimContainer As DimensionContainer = Me.GetDimension(dimension, hierarchy, DimensionContainer.DimensionType.Slicer)
            If Not dimContainer Is Nothing Then
                RaiseEvent DimensionBeforeAdded(Me, New EventArgs)
                dimContainer.SetDimensionType(type)
                dimContainer.Index = iMax + 1
                RaiseEvent DimensionAdded(Me, New DimensionListEventArgs(dimContainer))
            ElseIf Not Me.ExistsDimension(dimension, hierarchy, type) Then
                RaiseEvent DimensionBeforeAdded(Me, New EventArgs)
                dimContainer = New DimensionContainer(dimension, hierarchy, type)
                dimContainer.Index = iMax + 1
                MyBase.Add(dimContainer)
                RaiseEvent DimensionAdded(Me, New DimensionListEventArgs(dimContainer))
            End If
            Return dimContainer
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Function GetDimensions(ByVal dimType As DimensionContainer.DimensionType) As ArrayList
        Dim dimension As DimensionContainer
        Try
            Dim list As New ArrayList
            For Each dimension In Me
                If dimension.DimType = dimType Then
                    list.Add(dimension)
                End If
            Next
            ' The filtered group is still in insertion order, so it is sorted through CompareTo to
            ' come back by ascending Index.
            list.Sort()
            Return list
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Function GetDimension(ByVal index As Integer, ByVal dimType As DimensionContainer.DimensionType) As DimensionContainer
        Dim dimension As DimensionContainer
        Try
            ' The flag is needed because after a full For Each without a match the loop variable
            ' still holds the last element visited, not Nothing.
            Dim bFind As Boolean = False
            For Each dimension In Me
                If dimension.GetDimensionType = dimType AndAlso dimension.Index = index Then
                    bFind = True
                    Exit For
                End If
            Next
            If bFind Then Return dimension Else Return Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Function ExistsDimension(ByVal dimension As String, ByVal hierarchy As String, ByVal type As DimensionContainer.DimensionType) As Boolean
        Try
            Dim dimContainer As DimensionContainer = Me.GetDimension(dimension, hierarchy, type)
            If dimContainer Is Nothing Then Return False Else Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Function ExistsDimension(ByVal dimension As String, ByVal hierarchy As String) As Boolean
        Try
            Dim dimContainer As DimensionContainer = Me.GetDimension(dimension, hierarchy)
            If dimContainer Is Nothing Then Return False Else Return True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Function GetDimension(ByVal dimension As String, ByVal hierarchy As String) As DimensionContainer
        Dim dimContainer As DimensionContainer
        Try
            Dim bFind As Boolean = False
            For Each dimContainer In Me
                If dimContainer.Dimension = dimension And dimContainer.Hierarchy = hierarchy Then
                    bFind = True
                    Exit For
                End If
            Next
            If bFind Then Return dimContainer Else Return Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Removes only a container in the Slicer group; the remaining slicers keep their Index values.
    ''' </summary>
    Public Function RemoveSlicer(ByVal dimension As String, ByVal hierarchy As String)
        Try
            Dim dimContainer As DimensionContainer = Me.GetDimension(dimension, hierarchy, DimensionContainer.DimensionType.Slicer)
            If Not dimContainer Is Nothing Then
                RaiseEvent DimensionBeforeRemoved(Me, New EventArgs)
                MyBase.Remove(dimContainer)
                RaiseEvent DimensionRemoved(Me, New DimensionListEventArgs(dimContainer))
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' A container must exist at indexFrom in typeFrom, or the Nothing result fails on the next
    ''' line after DimensionBeforeMoved has fired. Steps: remove, closing the gap in typeFrom;
    ''' retag; then Insert, opening a gap in typeTo. Events fire as BeforeMoved, BeforeRemoved,
    ''' Removed, BeforeAdded, Added, Moved.
    ''' </summary>
    Public Function Move(ByVal indexFrom As Integer, ByVal indexTo As Integer, ByVal typeFrom As DimensionContainer.DimensionType, ByVal typeTo As DimensionContainer.DimensionType)
        Try
            RaiseEvent DimensionBeforeMoved(Me, New EventArgs)
            Dim dimContainer As DimensionContainer = Me.GetDimension(indexFrom, typeFrom)
            Remove(dimContainer.Dimension, dimContainer.Hierarchy, False)
            dimContainer.SetDimensionType(typeTo)
            Dim iMax As Integer = Me.GetMaxIndex(typeTo)
            Insert(dimContainer, indexTo)
            RaiseEvent DimensionMoved(Me, New DimensionListEventArgs(dimContainer))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Function CountDimensions(ByVal dimType As DimensionContainer.DimensionType) As Integer
        Dim dimension As DimensionContainer
        Try
            Dim iCount As Integer = 0
            For Each dimension In Me
                If dimension.DimType = dimType Then
                    iCount += 1
                End If
            Next
            Return iCount
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Exact lookup used by Add, ExistsDimension and RemoveSlicer; dimension, hierarchy and type
    ''' must all match.
    ''' </summary>
    Public Function GetDimension(ByVal dimension As String, ByVal hierarchy As String, ByVal dimType As DimensionContainer.DimensionType) As DimensionContainer
        Dim dimContainer As DimensionContainer
        Try
            Dim bFind As Boolean = False
            For Each dimContainer In Me
                If dimContainer.Dimension = dimension And dimContainer.Hierarchy = hierarchy And dimContainer.GetDimensionType = dimType Then
                    bFind = True
                    Exit For
                End If
            Next
            If bFind Then Return dimContainer Else Return Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' The Before events raised in this class carry an empty EventArgs ahead of the change; the
    ''' matching after events pass the affected container in DimensionListEventArgs.
    ''' </summary>
    Public Event DimensionBeforeAdded(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DimensionBeforeInserted(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DimensionBeforeRemoved(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DimensionMoved(ByVal sender As Object, ByVal e As DimensionListEventArgs)
    Public Event DimensionBeforeMoved(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DimensionAdded(ByVal sender As Object, ByVal e As DimensionListEventArgs)
    Public Event DimensionRemoved(ByVal sender As Object, ByVal e As DimensionListEventArgs)
    Public Event DimensionInserted(ByVal sender As Object, ByVal e As DimensionListEventArgs)

End Class
