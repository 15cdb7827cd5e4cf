' Keeps the named sets of a query as an ArrayList of NamedSet objects, keyed in practice by Name:
' Add ignores a set whose name is already present, and Find, Remove and EditNamedSet all locate
' sets by name. Other queries filter by dimension and hierarchy to count sets or to build braced
' lists of their MDX or bracketed names. Add, Remove, EditNamedSet and the parameterless Clear
' raise events, while the filtered Clear overloads and deserialization change the list silently.
' Failures are rethrown as an Exception wrapping the original.
Option Explicit On
Option Strict On

Imports System.Text
Imports System.Runtime.Serialization

<Serializable()> _
Public Class NamedSetList
    Inherits System.Collections.ArrayList
    Implements ISerializable

    ''' <summary>
    ''' Adds each stored set back to the list, in the order GetObjectData wrote them. Errors
    ''' come out as an Exception wrapping the original.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim enumerator As SerializationInfoEnumerator

        Try
            enumerator = info.GetEnumerator()
            While enumerator.MoveNext()
                ' Uses MyBase.Add directly, so restored sets bypass the duplicate-name check in
                ' Add and raise no events.
                MyBase.Add(enumerator.Value)
            End While
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try

    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Dim i As Integer

        Try
            ' Each set is stored as one value, named by its place in the list.
            For i = 0 To Me.Count - 1
                ' Each NamedSet is then written through its own GetObjectData.
                info.AddValue(i.ToString, Me.Item(i))
            Next
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Sub

#Region "Events"

    Public Event NamedSetEdited(ByVal sender As Object, ByVal e As EventArgs)
    Public Event NamedSetBeforeAdded(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' The added and removed events carry the set's dimension and hierarchy in NamedSetEventArgs;
    ''' the other events pass plain EventArgs.
    ''' </summary>
    Public Event NamedSetAdded(ByVal sender As Object, ByVal e As NamedSetEventArgs)
    Public Event NamedSetBeforeRemoved(ByVal sender As Object, ByVal e As EventArgs)
    Public Event NamedSetRemoved(ByVal sender As Object, ByVal e As NamedSetEventArgs)
    Public Event NamedSetCleared(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "NamedSet Methods"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Returns namedSet unchanged when it is free; otherwise it appends the smallest free number
    ''' starting at 0. For example, with Top and Top0 taken, Top1 is returned.
    ''' </summary>
    Public Function GetUniqueNamedSetName(ByVal namedSet As String) As String
        Try
            Dim i As Integer

            If Not ExistsByName(namedSet) Then
                Return namedSet
            Else
                For i = 0 To Int32.MaxValue
                    If Not ExistsByName(namedSet & i.ToString) Then
                        Return namedSet & i.ToString
                    End If
                Next
            End If
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

    ''' <summary>
    ''' Compares names only, so a different set with the same name counts as present.
    ''' </summary>
    Public Shadows Function Exists(ByVal value As NamedSet) As Boolean
        Try
            Dim bFound As Boolean = False
            Dim ns As NamedSet

            For Each ns In Me
                If ns.Name = value.Name Then
                    bFound = True
                    Exit For
                End If
            Next

            Return bFound
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

    Public Function ExistsByMDX(ByVal mdx As String) As Boolean
        Try
            Dim bFound As Boolean = False
            Dim ns As NamedSet

            For Each ns In Me
                If ns.MDX = mdx Then
                    bFound = True
                    Exit For
                End If
            Next

            Return bFound
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

    ''' <summary>
    ''' Joins the MDX of every set on the given dimension and hierarchy, in list order, into a
    ''' braced list: sets with MDX [A] and [B] give {[A],[B]}.
    ''' </summary>
    Public Function GetSet(ByVal dimension As String, ByVal hierarchy As String) As Object
        Try
            Dim sb As New StringBuilder
            Dim ns As NamedSet

            sb.Append("{")
            For Each ns In Me
                If ns.Dimension = dimension And ns.Hierarchy = hierarchy Then
                    sb.Append(ns.MDX)
                    sb.Append(",")
                End If
            Next

            ' With at least one match, the last character is the trailing comma, which this drops
            ' before the closing brace.
            sb = sb.Remove(sb.Length - 1, 1)
            sb.Append("}")

            Return sb.ToString
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

    ''' <summary>
    ''' Counts with the same dimension and hierarchy filter as GetSet and GetNames.
    ''' </summary>
    Public Function CountNamedSets(ByVal dimension As String, ByVal hierarchy As String) As Integer
        Try
            Dim iCount As Integer = 0
            Dim ns As NamedSet

            For Each ns In Me
                If ns.Dimension = dimension And ns.Hierarchy = hierarchy Then
                    iCount = iCount + 1
                End If
            Next

            Return iCount
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

    ''' <summary>
    ''' Has the same shape as GetSet but lists names wrapped in brackets: sets named Top and Low
    ''' give {[Top],[Low]}.
    ''' </summary>
    Public Function GetNames(ByVal dimension As String, ByVal hierarchy As String) As Object
        Try
            Dim sb As New StringBuilder
            Dim ns As NamedSet

            sb.Append("{")
            For Each ns In Me
                If ns.Dimension = dimension And ns.Hierarchy = hierarchy Then
                    sb.Append("[" & ns.Name & "]")
                    sb.Append(",")
                End If
            Next

            sb = sb.Remove(sb.Length - 1, 1)
            sb.Append("}")

            Return sb.ToString
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

    ''' <summary>
    ''' Exact match on Name; GetUniqueNamedSetName and Remove rely on it.
    ''' </summary>
    Public Function ExistsByName(ByVal [name] As String) As Boolean
        Try
            Dim bFound As Boolean = False
            Dim ns As NamedSet

            For Each ns In Me
                If ns.Name = [name] Then
                    bFound = True
                    Exit For
                End If
            Next

            Return bFound
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

    ''' <summary>
    ''' Matches only when both the name and the location agree.
    ''' </summary>
    Public Function ExistsByName(ByVal [name] As String, ByVal location As NamedSet.NamedSetLocation) As Boolean
        Try
            Dim bFound As Boolean = False
            Dim ns As NamedSet

            For Each ns In Me
                If ns.Name = [name] And ns.Location = location Then
                    bFound = True
                    Exit For
                End If
            Next

            Return bFound
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

    ''' <summary>
    ''' Empties the list in one step and raises only NamedSetCleared, not a removal event per set.
    ''' </summary>
    Public Shadows Sub Clear()
        Try
            MyBase.Clear()
            RaiseEvent NamedSetCleared(Me, New EventArgs)
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Sub

    Public Shadows Sub Clear(ByVal dimension As String, ByVal hierarchy As String)
        Try
            Dim i As Integer
            Dim ns As NamedSet

            ' Walks backwards so that RemoveAt only shifts items already visited; no events are
            ' raised for these removals.
            For i = Me.Count - 1 To 0 Step -1
                ' DirectCast throws if an item is not a NamedSet, and the error is rethrown
                ' wrapped.
                ns = DirectCast(Me.Item(i), NamedSet)
                If ns.Dimension = dimension And ns.Hierarchy = hierarchy Then
                    RemoveAt(i)
                End If
            Next
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Sub

    ''' <summary>
    ''' Removes every set at the given location, again walking backwards and raising no events.
    ''' </summary>
    Public Shadows Sub Clear(ByVal location As NamedSet.NamedSetLocation)
        Try
            Dim i As Integer
            Dim ns As NamedSet

            For i = Me.Count - 1 To 0 Step -1
                ns = DirectCast(Me.Item(i), NamedSet)
                If ns.Location = location Then
                    RemoveAt(i)
                End If
            Next
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Sub

    Public Overloads Sub Remove(ByVal name As String)
        Try
            Dim ns As NamedSet

            ' Only the first set with that name is removed.
            If ExistsByName(name) Then
                ns = Find(name)
                If Not ns Is Nothing Then
                    RaiseEvent NamedSetBeforeRemoved(Me, New EventArgs)
                    MyBase.Remove(ns)
                    ' ns is still referenced after removal, so its dimension and hierarchy can go
                    ' into the event.
                    RaiseEvent NamedSetRemoved(Me, New NamedSetEventArgs(ns.Dimension, ns.Hierarchy))
                End If
            End If
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first set whose name equals name, or Nothing; ns keeps the match because Exit
    ''' For leaves the loop variable set.
    ''' </summary>
    Public Overloads Function Find(ByVal name As String) As NamedSet
        Try
            Dim ns As NamedSet
            Dim ftFound As Boolean = False

            For Each ns In Me
                If ns.Name = name Then
                    ftFound = True
                    Exit For
                End If
            Next

            If ftFound Then
                Return ns
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

    ''' <summary>
    ''' Looks up by value.Name and returns the instance held in the list, which may not be value
    ''' itself.
    ''' </summary>
    Public Overloads Function Find(ByVal value As NamedSet) As NamedSet
        Try
            Dim ns As NamedSet
            Dim ftFound As Boolean = False

            For Each ns In Me
                If ns.Name = value.Name Then
                    ftFound = True
                    Exit For
                End If
            Next

            If ftFound Then
                Return ns
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

    ''' <summary>
    ''' Does nothing when newName is already used by another set; the set being edited may keep
    ''' its name and change only the MDX. Nothing changes when oldName is not found.
    ''' </summary>
    Public Sub EditNamedSet(ByVal oldName As String, ByVal newName As String, ByVal mdx As String)
        Try
            If Not ExistsByName(newName) Or newName = oldName Then
                Dim ns As NamedSet = Find(oldName)

                If Not ns Is Nothing Then
                    ' The set is changed in place, so its dimension, hierarchy and location stay
                    ' as they were, and any holder of the same object sees the new name.
                    ns.Name = newName
                    ns.MDX = mdx

                    ' Raised only when a set was found and changed; the handler gets no detail
                    ' about which set changed.
                    RaiseEvent NamedSetEdited(Me, New EventArgs)
                End If
            End If
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Sub

    ''' <summary>
    ''' Adds value only when no set has its name; a duplicate is dropped without raising any event.
    ''' </summary>
    Public Overloads Sub Add(ByVal value As NamedSet)
        Dim ns As NamedSet = Find(value.Name)
        If ns Is Nothing Then
            RaiseEvent NamedSetBeforeAdded(Me, New EventArgs)
            MyBase.Add(value)
            RaiseEvent NamedSetAdded(Me, New NamedSetEventArgs(value.Dimension, value.Hierarchy))
        End If
    End Sub

#End Region

End Class
