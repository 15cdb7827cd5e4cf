Imports Brinolin.OLAP.Client

' Tool windows of the project window released from their panel and docked back, as a user drags them
' by their title bar.
Public Class ToolWindowJobsTests

    ' Presses the left button on the control shown at from, moves the cursor to target and lets go there,
    ' the control getting the mouse events as the X server would deliver them.
    Private Shared Sub Drag(ByVal from As Point, ByVal target As Point)
        Dim c As Control = Client.ControlAt(from)
        Client.Run(Sub()
                       Cursor.Position = from
                       Client.RaiseMouse(c, "OnMouseDown", Point.Empty)
                       Cursor.Position = target
                       Client.RaiseMouse(c, "OnMouseMove", Point.Empty)
                       Client.RaiseMouse(c, "OnMouseUp", Point.Empty)
                   End Sub)
    End Sub

    ' The title bar's release button floats the layout manager on screen; dragged by its title
    ' bar it moves, and dropped on its dock area it is back in its panel.
    <Fact>
    Public Sub ReleasedLayoutManagerFloatsAndDocksBack()
        Client.NewSpreadsheet("Product", "Measures")
        Dim project As frmProject = Client.Run(Function() Client.Main._frmProject)
        Dim lm As UserForm = Client.Run(Function() project.usrfrmLayoutManager)
        ' A floating size, as a project file gives it, whatever size earlier tests left the panel at.
        Client.Run(Sub() lm.WidthRelease = 350)
        Client.Run(Sub() lm.HeightRelease = 150)
        Client.Run(Sub() lm.pnlTitleBar.Controls.OfType(Of Button)().First(Function(b) b.Text = "^").PerformClick())
        Dim title As Func(Of Point) = Function() Client.Run(Function() lm.PointToScreen(New Point(lm.Width \ 2, 10)))
        Dim shown As Control = Client.ControlAt(title())
        Assert.True(Client.Run(Function() shown?.FindForm() Is lm), "The released layout manager is not on screen")
        Dim floating As Point = title() + New Size(500, -400)
        Drag(title(), floating)
        Assert.True(Client.Run(Function() lm.GetReleased()))
        Assert.Equal(floating, title())
        Drag(title(), Client.Run(Function() project.PointToScreen(New Point(100, project.Height - 200))))
        Assert.False(Client.Run(Function() lm.GetReleased()))
        Assert.Same(project.pnlReport, Client.Run(Function() lm.Parent))
        shown = Client.ControlAt(title())
        Assert.True(Client.Run(Function() shown?.FindForm() Is lm), "The docked layout manager is not shown in its panel")
        Client.AssertNoErrors()
    End Sub

    ' The database explorer released and docked back stands above the layout manager, which keeps
    ' the place and height it had before the release.
    <Fact>
    Public Sub DockedBackDatabaseExplorerLeavesLayoutManagerInPlace()
        ProjectJobsTests.NewProject()
        Client.NewSpreadsheet("Product", "Measures")
        Dim project As frmProject = Client.Run(Function() Client.Main._frmProject)
        Dim de As UserForm = Client.Run(Function() project.usrfrmDatabaseExplorer)
        Dim before As Rectangle = Client.Run(Function() project.pnlReport.Bounds)
        Client.Run(Sub() de.WidthRelease = 350)
        Client.Run(Sub() de.HeightRelease = 300)
        Client.Run(Sub() de.pnlTitleBar.Controls.OfType(Of Button)().First(Function(b) b.Text = "^").PerformClick())
        Dim title As Func(Of Point) = Function() Client.Run(Function() de.PointToScreen(New Point(de.Width \ 2, 10)))
        Drag(title(), title() + New Size(500, 0))
        Drag(title(), Client.Run(Function() project.PointToScreen(New Point(100, project.pnlSearchPanel.Height + 100))))
        Assert.False(Client.Run(Function() de.GetReleased()))
        Assert.Equal(before, Client.Run(Function() project.pnlReport.Bounds))
        Client.AssertNoErrors()
    End Sub

End Class
