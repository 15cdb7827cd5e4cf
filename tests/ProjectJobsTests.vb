Imports System.IO
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.OLAPControls

' Project files, OLAP servers in the explorer, sheets, the workspace panes and help, each driven
' through the main menu as a user does.
Public Class ProjectJobsTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "cla-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    ' Under Mono a FileDialog shows an internal form (CommonDialog+DialogForm) that Client.Answer
    ' cannot name, so a timer on the UI thread types the file name into it and presses Open/Save.
    ' File > Save Project As..., the file dialog answered with this file.
    Private Shared Sub SaveProjectAs(ByVal file As String)
        AnswerFileDialog(file)
        Client.Click("File", "Save Project As")
    End Sub

    Private Shared Sub AnswerFileDialog(ByVal file As String)
        Client.Run(Sub()
                       Dim t As New Timer With {.Interval = 50}
                       AddHandler t.Tick, Sub()
                                              For Each f As Form In New ArrayList(Application.OpenForms)
                                                  If Not f.Visible OrElse f.GetType().Name <> "DialogForm" Then Continue For
                                                  t.Stop()
                                                  Dim owner As Object = f.GetType().GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                                                  Dim field = Function(name As String) GetType(FileDialog).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(owner)
                                                  CType(field("fileNameComboBox"), ComboBox).Text = file
                                                  CType(field("openSaveButton"), Button).PerformClick()
                                                  Exit For
                                              Next
                                          End Sub
                       t.Start()
                   End Sub)
    End Sub

    ' A fresh project holding one spreadsheet on the sample cube with Product down the side,
    ' placed there as a drop from the explorer does (LayoutManager.AddDimension), and its data retrieved.
    ' Answers No to the save prompt that closing the project brings (a changed one with reports).
    Private Shared Sub AnswerSavePromptNo()
        If Client.Run(Function() Client.Main.IsProjectOpen() AndAlso Client.Main._frmProject.IsDirty AndAlso Client.Main._frmProject.reportContainer.GetReports().Count > 0) Then Client.AnswerMessageBox(DialogResult.No)
    End Sub

    Friend Shared Sub NewProject()
        AnswerSavePromptNo()
        Client.Click("File", "New Project")
        Client.TakeMessages()
    End Sub

    Private Shared Function NewProjectWithReport() As OLAPGrid
        NewProject()
        Return Client.NewSpreadsheet("Product", "Measures")
    End Function

    Private Shared Function GridTexts(ByVal grid As OLAPGrid) As List(Of String)
        Return Client.Run(Function()
                              Dim texts As New List(Of String)
                              For r As Integer = 0 To grid.Rows.Count - 1
                                  For c As Integer = 0 To grid.Cols.Count - 1
                                      texts.Add(grid.GetCellText(r, c))
                                  Next
                              Next
                              Return texts
                          End Function)
    End Function

    ' File > Save Project As... writes the .cla and lists it under Recent Projects; File >
    ' Close Project and File > Open Project... bring the report back with the same rows and figures.
    <Fact>
    Public Sub SavedProjectOpensWithItsReport()
        Dim grid As OLAPGrid = NewProjectWithReport()
        Dim before As List(Of String) = GridTexts(grid)
        Assert.Contains(before, Function(t) t.Length > 0)
        Dim file As String = Path.Combine(_dir, "saved.cla")
        SaveProjectAs(file)
        Assert.True(IO.File.Exists(file))
        Assert.Contains(file, Client.Run(Function() Client.Main._mnuRecentProjects.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToList()))
        Client.Click("File", "Close Project")
        Assert.False(Client.Run(Function() Client.Main.IsProjectOpen()))
        AnswerFileDialog(file)
        Client.Click("File", "Open Project")
        Dim reports As ArrayList = Client.Run(Function() Client.Main._frmProject.reportContainer.GetReports())
        Assert.Equal(1, reports.Count)
        Dim opened As OLAPGrid = Client.Run(Function() CType(Client.Main._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, OLAPGrid))
        Assert.Equal(before, GridTexts(opened))
        Assert.False(Client.Run(Function() Client.Main._frmProject.IsDirty))
        Client.AssertNoErrors()
    End Sub

    ' After File > Save Project the project counts as unchanged, so closing it asks nothing;
    ' the autosave timer then writes the file again.
    <Fact>
    Public Sub SavedProjectIsUnchangedAndAutosaved()
        NewProjectWithReport()
        Assert.True(Client.Run(Function() Client.Main._frmProject.IsDirty))
        Dim file As String = Path.Combine(_dir, "save.cla")
        AnswerFileDialog(file)
        Client.Click("File", "Save Project")
        Assert.False(Client.Run(Function() Client.Main._frmProject.IsDirty))
        IO.File.Delete(file)
        Client.Run(Sub()
                       Client.Main._frmProject.tmrAutoSave.Interval = 100
                       Client.Main._frmProject.tmrAutoSave.Enabled = True
                   End Sub)
        Threading.Thread.Sleep(500)
        Client.Run(Sub() Client.Main._frmProject.tmrAutoSave.Enabled = False)
        Assert.True(IO.File.Exists(file), "autosave did not write the project")
        Client.Click("File", "Close Project")
        Assert.Empty(Client.TakeMessages())
        Assert.False(Client.Run(Function() Client.Main.IsProjectOpen()))
        Client.Click("File", "New Project")
        Client.AssertNoErrors()
    End Sub

    ' File > Recent Projects opens the saved project without asking to save the unchanged current one;
    ' once changed, it asks to be saved when its own window is closed, as a new project does.
    <Fact>
    Public Sub RecentProjectClosesThroughItsWindow()
        NewProjectWithReport()
        Dim file As String = Path.Combine(_dir, "recent.cla")
        SaveProjectAs(file)
        Dim saved As Brinolin.OLAP.Client.frmProject = Client.Run(Function() Client.Main._frmProject)
        Client.Click("File", "Recent Projects", file)
        Assert.Empty(Client.TakeMessages())
        Assert.NotSame(saved, Client.Run(Function() Client.Main._frmProject))
        Assert.Equal(1, Client.Run(Function() Client.Main._frmProject.reportContainer.GetReports().Count))
        Client.Click("Report", "Retrieve Data")
        Client.AnswerMessageBox(DialogResult.No)
        Client.Run(Sub() Client.Main._frmProject.Close())
        Assert.Contains("Do you want to save the current project?", Client.TakeMessages())
        Assert.False(Client.Run(Function() Client.Main.IsProjectOpen()))
        Client.Click("File", "New Project")
        Client.AssertNoErrors()
    End Sub

    ' A project given as the program's one argument opens unchanged. Main.main makes the main window,
    ' opens the project into it and only then shows it (Application.Run); the first window is put back after.
    ' A second main window loads the isolated store's cache again, so the cache is emptied first.
    <Fact>
    Public Sub ProjectGivenAsArgumentOpensUnchanged()
        NewProjectWithReport()
        Dim file As String = Path.Combine(_dir, "argument.cla")
        SaveProjectAs(file)
        Dim first As Brinolin.OLAP.Client.frmMain = Client.Main
        Dim started As Brinolin.OLAP.Client.frmMain = Client.Run(Function()
                                                                     CType(GetType(IsolatedStorageHelper).GetField("_cacheList", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), SortedList).Clear()
                                                                     Brinolin.OLAP.Client.Main._frmMain = New Brinolin.OLAP.Client.frmMain()
                                                                     Brinolin.OLAP.Client.Project.Open(file)
                                                                     Brinolin.OLAP.Client.Main._frmMain.Show()
                                                                     Return Brinolin.OLAP.Client.Main._frmMain
                                                                 End Function)
        Try
            Assert.Equal(1, Client.Run(Function() started._frmProject.reportContainer.GetReports().Count))
            Assert.False(Client.Run(Function() started._frmProject.IsDirty))
        Finally
            Client.Run(Sub()
                           Brinolin.OLAP.Client.Main._frmMain = first
                           started.Dispose()
                       End Sub)
        End Try
        Client.AssertNoErrors()
    End Sub

    Private Shared Function RecentProjects() As List(Of String)
        Return Client.Run(Function() Client.Main._mnuRecentProjects.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToList())
    End Function

    ' File > Save Project As... under a name already in File > Recent Projects keeps the other recent
    ' projects, and a file name with an apostrophe is listed as well.
    <Fact>
    Public Sub SaveAsAgainKeepsOtherRecentProjects()
        NewProjectWithReport()
        Client.Run(Sub()
                       For Each p As String In Brinolin.OLAP.Client.AppSettings.GetProjectList
                           Brinolin.OLAP.Client.AppSettings.RemoveProject(p)
                       Next
                   End Sub)
        Dim a As String = Path.Combine(_dir, "a.cla"), b As String = Path.Combine(_dir, "b.cla"), c As String = Path.Combine(_dir, "bob's.cla")
        For Each file As String In {a, b, b, c}
            If IO.File.Exists(file) Then Client.AnswerMessageBox(DialogResult.Yes)
            SaveProjectAs(file)
        Next
        Assert.Equal({a, b, c}, RecentProjects())
        Client.AssertNoErrors()
    End Sub

    ' A saved report linked to a report the file no longer holds: File > Open Project opens it and
    ' File > Save Project saves it again.
    <Fact>
    Public Sub ProjectLinkingToMissingReportOpensAndSavesAgain()
        NewProjectWithReport()
        Dim file As String = Path.Combine(_dir, "linked.cla")
        SaveProjectAs(file)
        Dim doc As New System.Xml.XmlDocument
        doc.Load(file)
        Dim link As System.Xml.XmlElement = doc.CreateElement("LinkedReport")
        link.SetAttribute("Report", "Gone")
        doc.SelectSingleNode("//Report/LinkedReports").AppendChild(link)
        doc.Save(file)
        Client.Click("File", "Close Project")
        AnswerFileDialog(file)
        Client.Click("File", "Open Project")
        Assert.Equal(1, Client.Run(Function() Client.Main._frmProject.reportContainer.GetReports().Count))
        Client.Click("File", "Save Project")
        Client.AssertNoErrors()
    End Sub

    ' When saving from the save prompt fails (its folder is gone), File > New Project shows the error
    ' and keeps the changed project open.
    <Fact>
    Public Sub FailedSaveAtPromptKeepsProject()
        NewProjectWithReport()
        Dim folder As String = Path.Combine(_dir, "gone")
        Directory.CreateDirectory(folder)
        SaveProjectAs(Path.Combine(folder, "kept.cla"))
        Directory.Delete(folder, True)
        Client.Click("Report", "Retrieve Data")
        Dim project As Brinolin.OLAP.Client.frmProject = Client.Run(Function() Client.Main._frmProject)
        Client.AnswerMessageBox(DialogResult.Yes)
        Client.Click("File", "New Project")
        Assert.Contains("Do you want to save the current project?", Client.TakeMessages())
        Assert.Contains("kept.cla", Assert.ThrowsAny(Of Exception)(Sub() Client.AssertNoErrors()).Message)
        Assert.Same(project, Client.Run(Function() Client.Main._frmProject))
        Assert.Equal(1, Client.Run(Function() Client.Main._frmProject.reportContainer.GetReports().Count))
    End Sub

    ' File > Exit on a changed project asks to save; Cancel keeps the program and the project open.
    <Fact>
    Public Sub ExitCancelledAtSavePromptKeepsProject()
        NewProjectWithReport()
        Client.AnswerMessageBox(DialogResult.Cancel)
        Client.Click("File", "Exit")
        Assert.Contains("Do you want to save the current project?", Client.TakeMessages())
        Assert.True(Client.Run(Function() Client.Main.IsProjectOpen()))
        Client.AssertNoErrors()
    End Sub

    Private Shared Function ServerNode(ByVal name As String) As OLAPNode
        Return Client.Run(Function() Client.Main._frmProject.olapBrowser.GetServers().Cast(Of OLAPNode).FirstOrDefault(Function(n) n.Text = name))
    End Function

    Private Shared Sub ConnectServer(ByVal server As String)
        Client.Answer(Of frmAddServer)(Sub(f)
                                           f.optServer.Checked = True
                                           f.txtServer.Text = server
                                           ' Clicked after this answer returns, so the failure's message box gets answered too.
                                           f.BeginInvoke(New MethodInvoker(AddressOf f.cmdOK.PerformClick))
                                       End Sub)
        Client.Click("File", "Connect To Olap Server")
    End Sub

    ' File > Connect To Olap Server... lists the sample server's databases and their cubes;
    ' an unknown server ends in the failed-connection node with a message, File > Refresh Olap Servers
    ' keeps both, and File > Disconnect Olap Server... removes the one picked.
    <Fact>
    Public Sub ExplorerListsServerDatabasesAndCubes()
        ConnectServer("localhost")
        Dim server As OLAPNode = ServerNode("localhost")
        Assert.Equal(OLAPNode.OLAPNodeType.Server, server.NodeType)
        Dim tree As List(Of String) = Client.Run(Function() server.Nodes.Cast(Of TreeNode).SelectMany(Function(d) d.Nodes.Cast(Of TreeNode).Select(Function(c) d.Text & "/" & c.Text)).ToList())
        Assert.Contains("FoodMart 2000/Sales", tree)
        Client.AnswerMessageBox(DialogResult.OK)
        ConnectServer("no-such-server")
        Assert.Contains(Client.TakeMessages(), Function(m) m.StartsWith("Could not connect to 'no-such-server'"))
        Assert.Equal(OLAPNode.OLAPNodeType.FailedConnection, ServerNode("no-such-server").NodeType)
        Client.Click("File", "Refresh Olap Servers")
        Assert.Equal(OLAPNode.OLAPNodeType.Server, ServerNode("localhost").NodeType)
        Assert.Equal(OLAPNode.OLAPNodeType.FailedConnection, ServerNode("no-such-server").NodeType)
        Client.Answer(Of frmItemCollection)(Sub(f)
                                                f.cmbItems.SelectedItem = "no-such-server"
                                                f.cmdOK.PerformClick()
                                            End Sub)
        Client.Click("File", "Disconnect Olap Server")
        Assert.Null(ServerNode("no-such-server"))
        Assert.NotNull(ServerNode("localhost"))
        Client.AssertNoErrors()
    End Sub

    Private Shared Function SheetNames() As List(Of String)
        Return Client.Run(Function() Client.Main._frmProject.tabSheets.Tabpages.Cast(Of Tabpage).Select(Function(t) t.Text).ToList())
    End Function

    ' Tools > Add Sheet..., Rename Sheet..., Move Sheet... and Delete Sheet on the selected sheet.
    <Fact>
    Public Sub SheetsAreAddedRenamedMovedAndDeleted()
        NewProject()
        Client.AnswerInput("Plan")
        Client.Click("Tools", "Add Sheet")
        Assert.Equal({"Sheet 1", "Sheet 2", "Sheet 3", "Plan"}, SheetNames())
        Client.Run(Sub() Client.Main._frmProject.tabSheets.SelectTabpage(0))
        Client.AnswerInput("First")
        Client.Click("Tools", "Rename Sheet")
        Client.Answer(Of frmItemCollection)(Sub(f)
                                                f.cmbItems.SelectedItem = "(End)"
                                                f.cmdOK.PerformClick()
                                            End Sub)
        Client.Click("Tools", "Move Sheet")
        Assert.Equal({"Sheet 2", "Sheet 3", "Plan", "First"}, SheetNames())
        Client.Run(Sub() Client.Main._frmProject.tabSheets.SelectTabpage(2))
        Client.AnswerMessageBox(DialogResult.Yes)
        Client.Click("Tools", "Delete Sheet")
        Assert.Equal({"Sheet 2", "Sheet 3", "First"}, SheetNames())
        Client.AssertNoErrors()
    End Sub

    ' View > Explorer, Layout Manager, Dimension Manager, Toolbar and Status Bar hide their panes and a second
    ' click shows them again (the layout and dimension managers serve the selected report, so there is one).
    <Fact>
    Public Sub ViewItemsHideAndShowPanes()
        NewProjectWithReport()
        Dim panes As New Dictionary(Of String, Func(Of Control)) From {
            {"Explorer", Function() Client.Main._frmProject.pnlBrowser},
            {"Layout Manager", Function() Client.Main._frmProject.pnlReport},
            {"Dimension Manager", Function() Client.Main._frmProject.pnlDimensions},
            {"Toolbar", Function() Client.Main._tbMain},
            {"Status Bar", Function() Client.Main.stBar}}
        For Each pane In panes
            Dim shown As Boolean = Client.Run(Function() pane.Value.Invoke().Visible)
            Client.Click("View", pane.Key)
            Assert.True(shown <> Client.Run(Function() pane.Value.Invoke().Visible), pane.Key)
            Client.Click("View", pane.Key)
            Assert.Equal(shown, Client.Run(Function() pane.Value.Invoke().Visible))
        Next
        Client.AssertNoErrors()
    End Sub

    ' The database explorer's release button floats it as a window of its own and View shows it as hidden;
    ' a drag that ends in its dock area (Anchored, which runs AnchorUserform) puts it back into its panel.
    <Fact>
    Public Sub ToolWindowIsReleasedAndDockedAgain()
        NewProject()
        Dim explorer As Brinolin.OLAP.Client.UserForm = Client.Run(Function() Client.Main._frmProject.usrfrmDatabaseExplorer)
        Client.Run(Sub() explorer.Release())
        Assert.True(Client.Run(Function() explorer.GetReleased() AndAlso explorer.TopLevel AndAlso explorer.Visible))
        Assert.False(Client.Run(Function() Client.Main.DatabaseExplorer))
        Client.Run(Sub() Client.Main._frmProject.AnchorUserform(explorer))
        Assert.False(Client.Run(Function() explorer.GetReleased() OrElse explorer.TopLevel))
        Assert.Same(Client.Run(Function() Client.Main._frmProject.pnlTop), Client.Run(Function() explorer.Parent))
        Assert.True(Client.Run(Function() Client.Main.DatabaseExplorer))
        Client.AssertNoErrors()
    End Sub

    ' Help > Help > English says the help file is missing; Help > About shows the about box.
    <Fact>
    Public Sub HelpReportsMissingFileAndAboutOpens()
        Client.Click("Help", "Help", "English")
        Assert.Contains(Client.TakeMessages(), Function(m) m.Contains("ClaudiaWinHelpEng.chm' cannot be found"))
        Dim shown As Boolean
        Client.Answer(Of Brinolin.OLAP.Client.frmAbout)(Sub(f)
                                       shown = True
                                       f.Close()
                                   End Sub)
        Client.Click("Help", "About Claudia Win 2005")
        Assert.True(shown)
        Client.AssertNoErrors()
    End Sub

End Class
