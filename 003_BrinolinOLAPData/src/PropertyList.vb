' Keeps an ordered list of _Property items that raises events when it changes, and supports binary
' serialization of the list object itself. Add and Remove take effect only when IndexOf shows that
' the item is absent or present. Each of them wraps the base change in a before-event carrying
' plain EventArgs and an after-event carrying PropertyEventArgs, while Clear raises the same pair
' unconditionally. Serialization works through reflection: GetObjectData stores public instance
' properties by name, and the protected constructor writes them back through their setters. The
' lookup functions scan items in order and stop at the first match.
Imports System.Runtime.Serialization
<Serializable()> _
Public Class PropertyList
    Inherits System.Collections.ArrayList
    Implements ISerializable


#Region "PropertList Object EventHandlers"

    ''' <summary>
    ''' Before-handlers get empty EventArgs because no item details are passed until the change has
    ''' been made, while after-handlers get PropertyEventArgs.
    ''' </summary>
    Public Delegate Sub PropertyBeforeRemovedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub PropertyBeforeAddedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub PropertyRemovedEventHandler(ByVal sender As Object, ByVal e As PropertyEventArgs)
    Public Delegate Sub PropertyAddedEventHandler(ByVal sender As Object, ByVal e As PropertyEventArgs)

#End Region

#Region "PropertyList Event Declarations"
    Public Event PropertyBeforeRemoved As PropertyBeforeRemovedEventHandler
    Public Event PropertyBeforeAdded As PropertyBeforeAddedEventHandler
    Public Event PropertyAdded As PropertyAddedEventHandler
    Public Event PropertyRemoved As PropertyRemovedEventHandler

#End Region

    '******************************************************************************
    '*
    '* Default Constructor.
    '*
    '******************************************************************************
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Deserialization constructor that rebuilds state from the entries written by GetObjectData.
    ''' It matches each entry name case-sensitively to a public instance property of the runtime
    ''' type and calls that property's setter.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim PropertyEnums As SerializationInfoEnumerator
        Dim currentMethod As System.Reflection.MethodInfo
        Dim currentProperty As System.Reflection.PropertyInfo

        Try
            PropertyEnums = info.GetEnumerator

            While PropertyEnums.MoveNext
                currentProperty = Me.GetType.GetProperty(PropertyEnums.Name, (System.Reflection.BindingFlags.Instance _
                        Or System.Reflection.BindingFlags.Public))
                ' Read-only properties such as Count have no public setter, so GetSetMethod
                ' returns Nothing and their stored value is dropped.
                currentMethod = currentProperty.GetSetMethod
                If Not (currentMethod Is Nothing) Then
                    currentMethod.Invoke(Me, New Object() {PropertyEnums.Value})
                End If
            End While

        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception with the same message and the original
            ' kept as InnerException, and every member below follows this pattern.
            Throw New System.Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes one entry per public instance property of the runtime type, named after the property
    ''' and holding its current value, for the protected constructor to read back.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Dim count As Integer = 0
        Dim properties() As System.Reflection.PropertyInfo
        Dim currentProperty As System.Reflection.PropertyInfo

        Try
            properties = Me.GetType.GetProperties(System.Reflection.BindingFlags.Instance _
                        Or System.Reflection.BindingFlags.Public)

            For Each currentProperty In properties
                ' Item is the indexer and needs an index argument, so invoking its getter with no
                ' arguments would fail; it is the only property left out.
                If Not currentProperty.Name = "Item" Then
                    info.AddValue(currentProperty.Name, currentProperty.GetGetMethod.Invoke(Me, Nothing))
                End If
            Next

        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try

    End Sub


    '******************************************************************************
    '*
    '* Overload default Add member. Adds a property object to the end of the
    '* collection if it is not already there.
    '*
    '******************************************************************************
    Public Overloads Sub Add(ByVal value As _Property)
        Try
            ' IndexOf compares with Equals, which _Property does not override, so duplicates are
            ' detected by reference: two separate instances with equal fields are both added.
            If IndexOf(value) < 0 Then
                RaiseEvent PropertyBeforeAdded(Me, New System.EventArgs)
                MyBase.Add(value)
                ' Raised after the base add, so handlers already see the new Count.
                RaiseEvent PropertyAdded(Me, New PropertyEventArgs("Measures", String.Empty))
            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Sub

    '******************************************************************************
    '*
    '* Overload default Remove member. Removes a property object from the
    '* collection if it is there.
    '*
    '******************************************************************************
    Public Overloads Sub Remove(ByVal value As _Property)
        Try
            ' Nothing is raised when the item is not in the list, so listeners hear only about
            ' actual removals.
            If IndexOf(value) >= 0 Then
                RaiseEvent PropertyBeforeRemoved(Me, New System.EventArgs)
                MyBase.Remove(value)
                RaiseEvent PropertyRemoved(Me, New PropertyEventArgs("Measures", String.Empty))
            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Sub

    '******************************************************************************
    '*
    '* Overload default Clear member. Clears everything from the collection.
    '*
    '******************************************************************************
    Public Overrides Sub Clear()
        Try
            ' Unlike Remove, both events fire even when the list is already empty.
            RaiseEvent PropertyBeforeRemoved(Me, New System.EventArgs)
            MyBase.Clear()
            RaiseEvent PropertyRemoved(Me, New PropertyEventArgs("Measures", String.Empty))
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Sub

    '******************************************************************************
    '*
    '* Determines the count of properties against a given dimension.
    '*
    '******************************************************************************
    Public Function CountProperties(ByVal dimension As String) As Integer
        Dim count As Integer = 0
        Try
            For Each _prop As _Property In Me
                If dimension = "Measures" Then
                    count += 1
                End If
            Next
            Return count
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Function
    Public Function ExistsByUniqueName(ByVal uniqueName As String) As Boolean
        Dim ret_val As Boolean = False
        Try
            ' Each element is cast to _Property as it is enumerated, and an element of any other
            ' type makes the loop throw, which is then rewrapped below.
            For Each _prop As _Property In Me
                ' Rebuilds each item's unique name in the [Measures].[name] form; for example, an
                ' item whose _property is "Sales" gives "[Measures].[Sales]".
                Dim otherName As String = "[Measures].[" & _prop._property & "]"
                ' String.Equals is ordinal and case-sensitive, so "[measures].[sales]" would not
                ' match the example above.
                If otherName.Equals(uniqueName) Then
                    ret_val = True
                    Exit For
                End If
            Next
            Return ret_val
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Matches the raw _property value rather than the bracketed unique name, returning True at the
    ''' first matching item and False for an empty list.
    ''' </summary>
    Public Function ExistsByPropertyName(ByVal _property As String) As Boolean
        Dim ret_val As Boolean = False
        Try
            For Each _prop As _Property In Me
                If _prop._property = _property Then
                    ret_val = True
                    Exit For
                End If
            Next
            Return ret_val
        Catch ex As Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Function

End Class
