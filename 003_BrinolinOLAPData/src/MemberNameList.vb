' Keeps a list of MemberName entries, each pairing a member name with a unique name, and refuses
' to add an entry whose member name or unique name is already present. Lookups and removal match
' by unique name, and GetMemberName falls back to the caller's name when no entry matches. Add and
' Remove raise a before event and an after event around each change. Serialization writes and
' restores public property values by reflection, and every method rethrows failures as an
' Exception wrapping the original.
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization


<Serializable()> _
Public Class MemberNameList
    Inherits System.Collections.ArrayList
    Implements ISerializable

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Restores state by calling the public setter of each property named in the stored data;
    ''' entries whose property has no setter, such as Count, are passed over.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim enumerator As SerializationInfoEnumerator
        Dim mi As System.Reflection.MethodInfo

        Try
            enumerator = info.GetEnumerator()
            While enumerator.MoveNext()
                Dim [property] As System.Reflection.PropertyInfo = Me.GetType().GetProperty(enumerator.Name, System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                mi = [property].GetSetMethod
                If Not mi Is Nothing Then mi.Invoke(Me, New Object() {enumerator.Value})
            End While
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try

    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Dim props As System.Reflection.PropertyInfo()
        Dim prop As System.Reflection.PropertyInfo

        Try
            props = Me.GetType.GetProperties(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
            For Each prop In props
                ' Item is skipped because it is the indexer; its getter needs an index, so
                ' invoking it with no arguments would fail.
                If Not prop.Name = "Item" Then info.AddValue(prop.Name, prop.GetGetMethod().Invoke(Me, Nothing))
            Next
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Sub

#Region "Events"

    Public Event MemberNameBeforeAdded(ByVal sender As Object, ByVal e As EventArgs)
    Public Event MemberNameAdded(ByVal sender As Object, ByVal e As EventArgs)
    Public Event MemberNameBeforeRemoved(ByVal sender As Object, ByVal e As EventArgs)
    Public Event MemberNameRemoved(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "MemberName Methods"

    ''' <summary>
    ''' Adds nothing and raises no event when either name is taken; for example, with (Sales, [S])
    ''' stored, Add(Sales, [T]) is ignored because the member name matches.
    ''' </summary>
    Public Overloads Sub Add(ByVal memberName As String, ByVal uniqueName As String)
        Try
            If Not Exists(memberName, uniqueName) Then
                RaiseEvent MemberNameBeforeAdded(Me, New EventArgs)
                MyBase.Add(New MemberName(memberName, uniqueName))
                RaiseEvent MemberNameAdded(Me, New EventArgs)
            End If
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Sub

    ''' <summary>
    ''' Matches only on uniqueName; the memberName argument is just the value returned when no entry
    ''' has that unique name.
    ''' </summary>
    Public Function GetMemberName(ByVal memberName As String, ByVal uniqueName As String) As String
        Try
            Dim member As MemberName
            Dim bFound As Boolean = False

            For Each member In Me
                If member.UniqueName.Equals(uniqueName) Then
                    bFound = True
                    Exit For
                End If
            Next

            If bFound Then
                ' member still holds the matching entry because Exit For leaves the loop variable
                ' set.
                Return member.memberName
            Else
                Return memberName
            End If
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

    Public Overloads Sub Remove(ByVal uniqueName As String)
        Dim bFound As Boolean = False

        Try
            For Each member As MemberName In Me
                If member.UniqueName.Equals(uniqueName) Then
                    RaiseEvent MemberNameBeforeRemoved(Me, New EventArgs)
                    ' Resolves to the base Remove(Object) because member is not a String; the Exit
                    ' For right after is needed because changing the list invalidates the For Each
                    ' enumerator.
                    Remove(member)
                    RaiseEvent MemberNameRemoved(Me, New EventArgs)
                    Exit For
                End If
            Next
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Sub

    Public Overloads Function Exists(ByVal memberName As String, ByVal uniqueName As String) As Boolean
        Try
            Dim bFound As Boolean = False

            For Each member As MemberName In Me
                ' Or evaluates both comparisons, and a match on either name counts as present,
                ' which is what keeps both names unique in Add.
                If member.memberName.Equals(memberName) Or member.UniqueName.Equals(uniqueName) Then
                    bFound = True
                    Exit For
                End If
            Next

            Return bFound
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

    Public Overloads Function Exists(ByVal uniqueName As String) As Boolean
        Try
            Dim bFound As Boolean = False

            For Each member As MemberName In Me
                If member.UniqueName.Equals(uniqueName) Then
                    bFound = True
                    Exit For
                End If
            Next

            Return bFound
        Catch ex As Exception
            Throw (New Exception(ex.Message, ex))
        End Try
    End Function

#End Region
End Class
