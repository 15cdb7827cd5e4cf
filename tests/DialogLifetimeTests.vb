' Dialogs the program is done with, as a user opens and closes them from the main menu.
Public Class DialogLifetimeTests

    ' Mono makes a modal dialog the owner of the message boxes and dialogs shown over it. Left
    ' undisposed, the dialog reaches the finalizer with them, and an owned form's finalizer lays the dialog
    ' out with fonts already released, ending the program. The first three dialogs show a message box; each
    ' is disposed once its command returns, and collecting leaves the client running.
    <Fact>
    Public Sub ClosedDialogsAreDisposedAndCollectedWithoutEndingTheProgram()
        Client.NewSpreadsheet("Product", "Measures")
        Client.TakeMessages()
        Dim shown As New List(Of Form)
        Dim closeAfter As Func(Of Form, Action, MethodInvoker) = Function(f, act) Sub()
                                                                                    shown.Add(f)
                                                                                    act()
                                                                                    f.Close()
                                                                                End Sub
        Client.Answer(Of Brinolin.frmExportDimensionToTextfile)(Sub(f) f.BeginInvoke(closeAfter(f, AddressOf f.cmdOK.PerformClick)))
        Client.Click("Tools", "Export Dimension Members To Textfile")
        Client.Answer(Of Brinolin.OLAP.Client.frmOptions)(Sub(f) f.BeginInvoke(closeAfter(f, Sub()
                                                                                               f.chkDivideBy.Checked = True
                                                                                               f.txtDivideBy.Text = "x"
                                                                                               f.cmdOK.PerformClick()
                                                                                           End Sub)))
        Client.Click("Tools", "Options")
        Client.Answer(Of Brinolin.frmReportNote)(Sub(f) f.BeginInvoke(closeAfter(f, Sub() f.txtNotes.Text = "note")))
        Client.AnswerMessageBox(DialogResult.No)
        Client.Click("Report", "Report Notes")
        Client.Answer(Of Brinolin.frmReportPreview)(Sub(f) f.BeginInvoke(closeAfter(f, Sub() Return)))
        Client.Click("File", "Print Preview")
        Assert.Equal(4, shown.Count)
        Assert.Equal(3, Client.TakeMessages().Count)
        Assert.All(shown, Sub(f) Assert.True(Client.Run(Function() f.IsDisposed), f.GetType().Name & " was left undisposed"))
        shown.Clear()
        For i As Integer = 1 To 2
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Next
        Client.Run(Sub() Application.DoEvents())
        Client.AssertNoErrors()
    End Sub

    ' Tools > Options OK with autosave off, as shipped, keeps the stored autosave interval of 10 minutes for when
    ' autosave is turned on again.
    <Fact>
    Public Sub OptionsOkWithAutosaveOffKeepsTheAutosaveInterval()
        Assert.False(Client.Run(Function() Brinolin.OLAP.Client.AppSettings.Autosave))
        Client.Answer(Of Brinolin.OLAP.Client.frmOptions)(Sub(f) f.cmdOK.PerformClick())
        Client.Click("Tools", "Options")
        Client.AssertNoErrors()
        Assert.Equal(10, Client.Run(Function() Brinolin.OLAP.Client.AppSettings.AutosaveMin))
    End Sub

End Class
