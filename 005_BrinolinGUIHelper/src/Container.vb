Imports System.Windows.Forms

''' *******************************************************************
''' Class: Container
''' 
''' <summary>
''' Container contains Shared functions in order to manipulate containers
''' </summary>
''' 
''' *******************************************************************
Public Class Container

    ''' **************************************************************************
    ''' <summary>
    ''' GetItems retrieves all items of type 'ctrlType' from container 'container' 
    ''' and puts them in a collection
    ''' </summary>
    ''' 
    ''' <param name="container">Container containing the items</param>
    ''' <param name="ctrlType">Type of items to retrieve</param>
    ''' <returns>A Collection containing the items of given Type</returns>
    ''' 
    ''' ***************************************************************************
    Public Shared Function GetItems(ByVal container As Object, ByVal ctrlType As Type) As ArrayList
        Try
            Dim ctrlClt As New ArrayList
            Dim obj As Object
            ' Only direct children are scanned and the type must match exactly, so subclasses of
            ' ctrlType and controls inside nested containers are not returned.
            For Each obj In container.controls
                If obj.GetType Is ctrlType Then
                    ctrlClt.Add(obj)
                End If
            Next
            GetItems = ctrlClt
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception with the same message and the original
            ' kept as InnerException.
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' **************************************************************************
    ''' <summary>
    ''' GetFirstCtrl returns the first item of type 'ctrlType' from container 'container' 
    ''' </summary>
    ''' 
    ''' <param name="container">Container containing the item</param>
    ''' <param name="ctrlType">Type of item to retrieve</param>
    ''' 
    ''' ***************************************************************************
    Public Shared Function GetFirstCtrl(ByVal container As Object, ByVal ctrlType As Type) As Object
        Dim ctrl As Control
        Try
            Dim found As Boolean = False
            ' ctrl is declared outside the loop so it still holds the match after Exit For; every
            ' child must be a Control.
            For Each ctrl In container.controls
                If ctrl.GetType Is ctrlType Then
                    found = True
                    Exit For
                End If
            Next
            ' found is needed because a loop that runs to the end leaves ctrl on the last item,
            ' not Nothing; an empty container also gives Nothing.
            If found Then
                GetFirstCtrl = ctrl
            Else
                GetFirstCtrl = Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' **************************************************************************
    ''' <summary>
    ''' GetCtrlFromProperty returns the first item of type 'ctrlType' from container 'container'
    ''' which has the property 'prop' with value = 'propValueShouldBe' 
    ''' </summary>
    ''' 
    ''' <param name="container">Container containing the item</param>
    ''' <param name="ctrlType">Type of item to retrieve</param>
    ''' <param name="prop">Name of the property of the item</param>
    ''' <param name="propValueShouldBe">Value that the property should have</param>
    ''' 
    ''' ***************************************************************************
    Public Shared Function GetCtrlFromProperty(ByVal container As Object, ByVal ctrlType As Type, _
            ByVal prop As String, ByVal propValueShouldBe As Object) As Object
        Dim ctrl As Control
        Try
            Dim found As Boolean = False
            For Each ctrl In container.controls
                If ctrl.GetType Is ctrlType Then
                    ' GetProperty yields Nothing for a name that is not a public property, so the
                    ' next line then throws and the error is rethrown below.
                    Dim p As Reflection.PropertyInfo = ctrl.GetType.GetProperty(prop)
                    Dim propVal As Object = p.GetValue(ctrl, Nothing)
                    ' The late-bound comparison uses Visual Basic value equality, so a property
                    ' value "5" matches 5; it is not a reference check.
                    If propVal = propValueShouldBe Then
                        found = True
                        Exit For
                    End If
                End If
            Next
            If found Then
                GetCtrlFromProperty = ctrl
            Else
                GetCtrlFromProperty = Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' **************************************************************************
    ''' <summary>
    ''' SetCtrlProperties set the property 'prop' of all items of type 'ctrlType' 
    ''' in container 'container' to value 'propValueShouldBe'
    ''' </summary>
    ''' 
    ''' <param name="container">Container containing the items</param>
    ''' <param name="ctrlType">Type of items to modify</param>
    ''' <param name="prop">Name of the property to set</param>
    ''' <param name="propValueShouldBe">Value that the property should have</param>
    ''' 
    ''' ***************************************************************************
    Public Shared Sub SetCtrlProperties(ByVal container As Object, ByVal ctrlType As Type, _
            ByVal prop As String, ByVal propValueShouldBe As Object)

        Dim ctrl As Control
        Dim p As Reflection.PropertyInfo
        Try
            Dim found As Boolean = False
            For Each ctrl In container.controls
                ' Controls set before a failing one keep the new value; nothing is rolled back.
                If ctrl.GetType Is ctrlType Then
                    p = ctrl.GetType.GetProperty(prop)
                    p.SetValue(ctrl, propValueShouldBe, Nothing)
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

End Class
