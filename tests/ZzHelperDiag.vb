' TEMP diagnostics of a helper (to be deleted).
Public Class ZzHelperDiag
    Shared depth As Integer
    Public Sub Steps()
        Client.ConnectDemoCube()
        Client.Run(Sub()
                       For Each f As Form In New ArrayList(Application.OpenForms)
                           Hook(f)
                       Next
                       For Each f As Form In New Form() {Client.Main._frmProject, Client.Main._frmProject.usrfrmReportContainer, Client.Main._frmProject.usrfrmDimensionManager, Client.Main._frmProject.usrfrmLayoutManager, Client.Main._frmProject.usrfrmDatabaseExplorer, Client.Main._frmProject.usrfrmSearchPanel, Client.Main._frmProject.usrfrmIntelliChart}
                           Hook(f)
                       Next
                   End Sub)
        Client.Answer(Of Brinolin.frmNewReport)(Sub(f) f.cmdOK.PerformClick())
        Client.Click("Report", "New Spreadsheet")
        Console.WriteLine("report " & Client.Run(Function() Client.Main._frmProject.reportContainer.SelectedReport IsNot Nothing))
    End Sub
    Shared Sub Hook(f As Form)
        Console.WriteLine("form " & f.Name & " " & f.GetType().Name & " " & f.Bounds.ToString() & " vis=" & f.Visible & " tl=" & f.TopLevel & " ws=" & f.WindowState.ToString())
        AddHandler f.VisibleChanged, Sub(s, e)
                                         depth += 1
                                         If depth < 5 Then Console.WriteLine("VisibleChanged " & f.Name & " " & f.Bounds.ToString() & " vis=" & f.Visible & " ws=" & f.WindowState.ToString() & vbLf & Environment.StackTrace)
                                         depth -= 1
                                     End Sub
    End Sub
End Class
