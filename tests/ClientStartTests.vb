' The start of the client: the main window that Main.vb runs after the trial dialog.
Public Class ClientStartTests

    ' CreateMenu builds the top-level menus, and every leaf item binds to a frmMain method or property.
    <Fact>
    Public Sub MainWindowBuildsItsMenusAndBindsEveryItem()
        Dim captions As List(Of String) = Client.Run(Function()
                                                          Dim list As New List(Of String)
                                                          For Each item As MenuItem In Client.Main.mnuMain.MenuItems
                                                              If item.Visible Then list.Add(item.Text.Replace("&", ""))
                                                          Next
                                                          Return list
                                                      End Function)
        For Each caption As String In New String() {"File", "Edit", "View", "Navigation", "Dimension Manager", "Report", "Tools", "Calculation", "Window", "Help"}
            Assert.Contains(caption, captions)
        Next
        Client.AssertNoErrors()
    End Sub

    ' The toolbar has a button for each leaf item with an image, and every other leaf item is bound to a
    ' frmMain method or property (the Chart Type, Add Selection To (New) Report, Recent Projects and Window submenus are
    ' wired with handlers instead, and their entries depend on the projects saved and the reports open).
    <Fact>
    Public Sub ToolbarButtonsAndMenuBindingsReachFrmMain()
        Dim unbound As New List(Of String)
        Dim withImage As Integer
        Dim buttons As Integer = Client.Run(Function()
                                                 Dim walk As Action(Of Menu.MenuItemCollection) = Nothing
                                                 walk = Sub(items)
                                                            For Each item As Brinolin.GUI.Controls.CustomMenuItem In items
                                                                If item.Text.StartsWith("Add Selection To") OrElse item.Text = "Chart Type" OrElse item.Text = "Recent Projects" OrElse item.Text.Replace("&", "") = "Window" Then
                                                                    Continue For
                                                                ElseIf item.MenuItems.Count > 0 Then
                                                                    walk(item.MenuItems)
                                                                ElseIf item.Text <> "-" AndAlso item.Parent.GetType() IsNot GetType(MainMenu) Then
                                                                    If item.Image IsNot Nothing Then withImage += 1
                                                                    If item.MethodInfo Is Nothing OrElse item.Instance IsNot Client.Main Then unbound.Add(item.Text)
                                                                End If
                                                            Next
                                                        End Sub
                                                 walk(Client.Main.mnuMain.MenuItems)
                                                 Return Client.Main._tbMain.ToolBarItems.Count
                                             End Function)
        Assert.Equal(withImage, buttons)
        Assert.True(buttons > 20)
        unbound.Remove("Recent Projects")
        Assert.Empty(unbound)
    End Sub

    ' The toolbar's buttons stand side by side inside the bar, each as high as the bar less its 2 px margins.
    <Fact>
    Public Sub ToolbarButtonsLieSideBySideInsideTheBar()
        Dim outside As List(Of String) = Client.Run(Function()
                                                        Dim list As New List(Of String)
                                                        Dim bar As Brinolin.GUI.Controls.CustomToolBar = Client.Main._tbMain
                                                        For Each item As Brinolin.GUI.Controls.CustomToolBarItem In bar.ToolBarItems
                                                            If item.Height <> bar.Height - 4 OrElse Not bar.ClientRectangle.Contains(item.Bounds) Then list.Add(item.Text & " " & item.Bounds.ToString())
                                                        Next
                                                        Return list
                                                    End Function)
        Assert.Empty(outside)
    End Sub

End Class
