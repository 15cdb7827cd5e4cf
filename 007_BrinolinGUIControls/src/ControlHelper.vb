' Static helpers that ask the user for a value through small modal dialogs, and that build a
' context menu from attributes found on an object's public members. Each dialog helper creates its
' form, shows it modally, reads the result from one of its controls, and disposes the form in
' Finally after the return value has been read. GetContextMenu collects the
' CustomMenuItemAttribute on public instance methods and properties, sorts them, and turns each
' into a CustomMenuItem bound to the same object and member name.
Imports System.Windows
Imports System.Windows.Forms

Public Class ControlHelper
    Public Shared Function GetInputboxValue(ByVal title As String, ByVal description As String, ByVal message As String) As String
        Dim form As frmInputbox
        Try
            form = New frmInputbox(title, description, message)
            form.ShowDialog()
            ' The dialog result is not checked, so the box's text is returned however the dialog
            ' was closed.
            Return form.txtName.Text
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        Finally
            ' form is still Nothing if the constructor threw, hence the check before Dispose.
            If form IsNot Nothing Then form.Dispose()
        End Try

    End Function
    Public Shared Function GetInputboxValue(ByVal title As String, ByVal description As String, ByVal message As String, ByVal initValue As String) As String
        Dim form As frmInputbox
        Try
            form = New frmInputbox(title, description, message, initValue)
            form.ShowDialog()
            Return form.txtName.Text
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        Finally
            If form IsNot Nothing Then form.Dispose()
        End Try
    End Function

    Public Shared Function GetItem(ByVal title As String, ByVal longDescription As String, ByVal shortDescription As String, ByVal items As ArrayList) As Object
        Dim form As frmItemCollection
        Try
            form = New frmItemCollection(title, longDescription, shortDescription, items)
            form.ShowDialog()
            ' SelectedItem is Nothing when no entry was chosen.
            Return form.cmbItems.SelectedItem

        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        Finally
            If form IsNot Nothing Then form.Dispose()
        End Try
    End Function

    Public Shared Function GetContextMenu(ByVal instance As Object) As System.Windows.Forms.ContextMenu
        Try

            Dim al As New ArrayList
            Dim instanceType As Type = instance.GetType
            Dim method As Object
            Dim menu As New ContextMenu
            Dim customMenuItemAttibutes() As CustomMenuItemAttribute
            Dim customMenuItemAttibute As CustomMenuItemAttribute
            For Each method In instanceType.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                customMenuItemAttibutes = method.GetCustomAttributes(GetType(CustomMenuItemAttribute), False)
                ' A nonzero length counts as True, and only the first attribute on a member is
                ' used.
                If customMenuItemAttibutes.Length Then
                    customMenuItemAttibute = customMenuItemAttibutes.GetValue(0)
                    ' The member's name is stored on the attribute so the menu item built from it
                    ' can be tied to that member.
                    customMenuItemAttibute.MethodInfo = CType(method, System.Reflection.MethodInfo).Name
                    al.Add(customMenuItemAttibute)
                End If
            Next
            Dim property_ As System.Reflection.PropertyInfo
            For Each property_ In instanceType.GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                customMenuItemAttibutes = property_.GetCustomAttributes(GetType(CustomMenuItemAttribute), False)
                If customMenuItemAttibutes.Length Then
                    customMenuItemAttibute = customMenuItemAttibutes.GetValue(0)
                    customMenuItemAttibute.MethodInfo = CType(property_, System.Reflection.PropertyInfo).Name
                    al.Add(customMenuItemAttibute)
                End If
            Next
            Dim item As CustomMenuItem
            Dim sortedAttibute As CustomMenuItemAttribute
            Dim menuItemText As String
            Dim methodInfoName As String
            ' Sort uses the attribute's own comparison, so the menu order comes from the
            ' attributes rather than from the order reflection returned methods and properties in.
            al.Sort()
            For Each sortedAttibute In al
                menuItemText = sortedAttibute.Text
                methodInfoName = sortedAttibute.MethodInfo()
                ' Spaces and periods are stripped from the stored name, so "Save.As" becomes
                ' "SaveAs", before it is handed to CustomMenuItem.
                methodInfoName = methodInfoName.Replace(" ", "")
                methodInfoName = methodInfoName.Replace(".", "")
                item = New CustomMenuItem(menuItemText, True, instance, methodInfoName)
                menu.MenuItems.Add(item)
                If sortedAttibute.SeparatorAfter Then
                    ' A "-" item is added directly after each entry whose attribute sets
                    ' SeparatorAfter.
                    item = New CustomMenuItem("-", True)
                    menu.MenuItems.Add(item)
                End If
            Next
            Return menu
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function


End Class
