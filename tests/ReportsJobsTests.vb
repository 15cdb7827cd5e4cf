Imports System.Reflection
Imports Brinolin.GUI.OLAPControls

' Quick statistics on a grid selection, and work with several reports, as a user runs them from the
' main menu on spreadsheets of the demo cube.
Public Class ReportsJobsTests

    Private Shared Function Selected() As Report
        Return Client.Main._frmProject.reportContainer.SelectedReport
    End Function

    ' Selects the Unit Sales of the three product families (Drink, Food, Non-Consumable).
    Private Shared Sub SelectFamilies(ByVal g As OLAPGrid)
        Client.Run(Sub() g.Select(g.Rows.Fixed, g.Cols.Fixed + 1, g.Rows.Fixed, g.Cols.Fixed + 3))
    End Sub

    Private Shared Function WindowMenu() As String()
        Dim window As MenuItem = Client.MenuItem("Window")
        Return Client.Run(Function() (From m As MenuItem In window.MenuItems Select m.Text).ToArray())
    End Function

    ' A click with this button on the side header cell showing this caption. The context menu a right click opens is closed again once it shows, as a click elsewhere does.
    Private Shared Sub ClickSide(ByVal g As OLAPGrid, ByVal caption As String, ByVal button As MouseButtons)
        Dim row As Integer = g.Rows.Fixed + Array.IndexOf(Client.SideHeaders(g), caption)
        Client.Run(Sub()
                       Dim tries As Integer = 0
                       Dim close As MethodInvoker = Nothing
                       close = Sub()
                                   Dim menu As Menu = CType(GetType(OLAPGrid).GetField("_ctxMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(g), Menu)
                                   If menu IsNot Nothing AndAlso GetType(Menu).GetField("Wnd", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(menu) IsNot Nothing Then
                                       GetType(ContextMenu).GetMethod("Hide", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(menu, Nothing)
                                   ElseIf tries < 100 Then
                                       tries += 1
                                       g.BeginInvoke(close)
                                   End If
                               End Sub
                       If button = MouseButtons.Right Then g.BeginInvoke(close)
                       Client.ClickCell(g, row, 0, button)
                   End Sub)
    End Sub

    ' Tools > IntelliMath over the Unit Sales of the three product families shows their sum,
    ' count and average as the cube gives them (1073 + 1637 + 649), and follows a new selection.
    <Fact>
    Public Sub IntelliMathShowsStatisticsOfTheSelection()
        Dim g As OLAPGrid = Client.NewSpreadsheet("Product", "Measures")
        SelectFamilies(g)
        Client.Click("Tools", "IntelliMath")
        Dim stat As Func(Of Integer, Double) = Function(row) Client.Run(Function() Double.Parse(CStr(Client.Main._frmProject._frmIntelliMath.flxIntelliMath.GetData(row, 1)).Replace(" ", "")))
        Assert.Equal(3359, stat(6), 4)
        Assert.Equal(3, stat(1), 4)
        Assert.Equal(3359 / 3, stat(0), 4)
        Client.Run(Sub() g.Select(g.Rows.Fixed, g.Cols.Fixed + 1))
        Assert.Equal(1073, stat(6), 4)
        Client.Click("Tools", "IntelliMath")
        Assert.Null(Client.Run(Function() Client.Main._frmProject._frmIntelliMath))
        Client.AssertNoErrors()
    End Sub

    ' Report > Add Selection To New Report > Spreadsheet makes a second report holding the selected
    ' members, listed in the Window menu; Window > <first report> switches back, Report > Add Selection
    ' To Report > <second report> replaces its members, and Report > Delete Report (answered Yes) removes it.
    <Fact>
    Public Sub AddSelectionToNewReportThenDeleteIt()
        Dim g As OLAPGrid = Client.NewSpreadsheet("Product", "Measures")
        Dim source As Report = Client.Run(Function() Selected())
        SelectFamilies(g)
        Client.Click("Report", "Add Selection To New Report", "Spreadsheet")
        Client.AssertNoErrors()
        Dim copy As Report = Client.Run(Function() Selected())
        Assert.NotSame(source, copy)
        Dim cg As OLAPGrid = Client.Run(Function() CType(copy.OlapDataContainer.Content, OLAPGrid))
        Assert.Equal(New String() {"Drink", "Food", "Non-Consumable"}, Client.TopHeaders(cg))
        Assert.Equal("1,637.00", Client.Run(Function() cg.GetCellText(cg.Rows.Fixed, cg.Cols.Fixed + 1)))
        Dim title As String = Client.Run(Function() copy.Text)
        Assert.Contains(title, WindowMenu())
        Client.Click("Window", Client.Run(Function() source.Text))
        Assert.Same(source, Client.Run(Function() Selected()))
        Client.Run(Sub() g.Select(g.Rows.Fixed, g.Cols.Fixed + 3))
        Client.Click("Report", "Add Selection To Report", title)
        Assert.Same(copy, Client.Run(Function() Selected()))
        Assert.Equal("Non-Consumable", Client.Run(Function() CStr(cg.GetData(1, cg.Cols.Fixed)).Trim()))
        Assert.Equal(cg.Cols.Fixed + 1, Client.Run(Function() cg.Cols.Count))
        Client.AnswerMessageBox(DialogResult.Yes)
        Client.Click("Report", "Delete Report")
        Assert.DoesNotContain(copy, Client.Run(Function() Client.Main._frmProject.reportContainer.GetReports()).Cast(Of Report)())
        Assert.DoesNotContain(title, WindowMenu())
        Client.AssertNoErrors()
        ' The project keeps a deleted report for reuse, and the next new report comes back with its old
        ' query, so the tests after this one start from a new project.
        If Client.Run(Function() Client.Main._frmProject.IsDirty) Then Client.AnswerMessageBox(DialogResult.No)
        Client.Click("File", "New Project")
        Client.TakeMessages()
    End Sub

    ' A right click on a side header member adds it to the selected members before the context menu
    ' opens, and one on a member already selected keeps it; Navigation > Eliminate then removes both.
    <Fact>
    Public Sub RightClickOnHeaderMembersAddsThemToTheSelection()
        Dim g As OLAPGrid = Client.NewSpreadsheet("Measures", "Product")
        ClickSide(g, "Drink", MouseButtons.Left)
        ClickSide(g, "Food", MouseButtons.Right)
        ClickSide(g, "Drink", MouseButtons.Right)
        Client.Click("Navigation", "Eliminate")
        Client.AssertNoErrors()
        Assert.Equal(New String() {"All Products", "Non-Consumable"}, Client.SideHeaders(g))
    End Sub

    ' Edit > Undo and Edit > Redo on a report with nothing to undo or redo leave its linked-report
    ' updates on.
    <Fact>
    Public Sub UndoAndRedoWithNothingToUndoKeepLinkedReportUpdatesOn()
        Dim g As OLAPGrid = Client.NewSpreadsheet("Product", "Measures")
        Assert.False(Client.Run(Function() Selected().CanUndo OrElse Selected().CanRedo))
        Client.Click("Edit", "Undo")
        Assert.True(Client.Run(Function() g.UpdateLinkedReports), "Undo switched linked-report updates off")
        Client.Click("Edit", "Redo")
        Assert.True(Client.Run(Function() g.UpdateLinkedReports), "Redo switched linked-report updates off")
        Client.AssertNoErrors()
    End Sub

End Class
