Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Xml
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.OLAPControls

' Analysis jobs on a report: the personal function library, calculations, filter and sort, colouring,
' member properties and names, drill-through, writeback, hand-written MDX and the quick statistics.
Public Class AnalysisJobsTests

    ' The UDF document as isolated storage holds it now (the program's own store, not its cache).
    Private Shared Function StoredUDF() As XmlDocument
        Dim iso As IsolatedStorageFile = CType(GetType(IsolatedStorageHelper).GetMethod("GetIsoStore", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing), IsolatedStorageFile)
        Dim doc As New XmlDocument
        Using r As New StreamReader(New IsolatedStorageFileStream("ClaudiaWin/UDF.xml", FileMode.Open, iso))
            doc.LoadXml(r.ReadToEnd())
        End Using
        Return doc
    End Function

    Private Shared Sub AnswerPick(ByVal item As String)
        Client.Answer(Of frmItemCollection)(Sub(f)
                                                f.cmbItems.SelectedItem = item
                                                f.cmdOK.PerformClick()
                                            End Sub)
    End Sub

    Private Shared Function Cells(ByVal grid As OLAPGrid) As String
        Return Client.Run(Function()
                              Dim sb As New Text.StringBuilder
                              For r As Integer = 0 To grid.Rows.Count - 1
                                  For c As Integer = 0 To grid.Cols.Count - 1
                                      sb.Append(grid.GetCellText(r, c)).Append("|")
                                  Next
                                  sb.AppendLine()
                              Next
                              Return sb.ToString()
                          End Function)
    End Function

    ' The data row of a measure (grid row 2 + index) across All Products, Drink, Food, Non-Consumable.
    Private Shared Function RowText(ByVal grid As OLAPGrid, ByVal row As Integer) As String
        Return Client.Run(Function() String.Join("|", Enumerable.Range(1, 4).Select(Function(c) grid.GetCellText(row, c)).ToArray()))
    End Function

    ' Tools > MDX Editor...: an applied hand-written query replaces the report's own and is shown.
    <Fact>
    Public Sub HandWrittenMdxIsRunAndShown()
        Dim grid As OLAPGrid = Client.NewSpreadsheet("Product", "Measures")
        Client.Answer(Of frmMDX)(Sub(f)
                                     f.MDXEditor.MDX = "SELECT {[Measures].[Unit Sales]} on axis(0), {[Product].[All Products].Children} on axis(1) FROM [Sales] WHERE ([Time].[1998])"
                                     ' Applied after the answer returns, so that the check's message box gets answered too.
                                     f.BeginInvoke(New MethodInvoker(AddressOf f.cmdApply.PerformClick))
                                 End Sub)
        Client.AnswerMessageBox(DialogResult.OK)
        Client.Click("Tools", "MDX Editor...")
        Assert.True(Client.Run(Function() grid.OLAPData.UserMDX))
        Assert.Contains("909.00|1,612.00|614.00", Cells(grid))
        Client.AssertNoErrors()
    End Sub

    ' Report > Drill To Detail...: the selected cell's fact rows are listed (Drink in 1997 has 69 sales).
    <Fact>
    Public Sub DrillToDetailListsTheCellsFactRows()
        Dim grid As OLAPGrid = Client.NewSpreadsheet("Product", "Measures")
        Client.Run(Sub() grid.Select(2, 2))
        Dim rows As Integer = -1
        Client.Answer(Of Brinolin.frmDrillThrough)(Sub(f)
                                                       rows = f.flex.Rows.Count - 1
                                                       f.Close()
                                                   End Sub)
        Client.Click("Report", "Drill To Detail...")
        Assert.Equal(69, rows)
        Client.AssertNoErrors()
    End Sub

    ' Report > Begin Writeback, a typed value, Commit Writeback: the cube holds the new value, and the
    ' total follows. The old value is written back afterwards, as the cube is shared by the run.
    <Fact>
    Public Sub WritebackCommitsTypedValueToTheCube()
        Dim grid As OLAPGrid = Client.NewSpreadsheet("Product", "Measures")
        Dim write = Sub(v As String)
                        Client.Click("Report", "Begin Writeback")
                        Client.Run(Sub()
                                       grid.StartEditing(2, 2)
                                       grid.Editor.Text = v
                                       grid.FinishEditing()
                                   End Sub)
                        Client.Click("Report", "Commit Writeback")
                    End Sub
        write("2000")
        Assert.Equal("4,286.00|2,000.00|1,637.00|649.00", RowText(grid, 2))
        write("1073")
        Assert.Equal("3,359.00|1,073.00|1,637.00|649.00", RowText(grid, 2))
        Client.AssertNoErrors()
    End Sub

    ' Ctrl+C in the grid puts the selected cells on the clipboard; Ctrl+V there, with write-back off,
    ' offers to enable write-back.
    <Fact>
    Public Sub CtrlCAndCtrlVInTheGridCopyAndPaste()
        Dim grid As OLAPGrid = Client.NewSpreadsheet("Product", "Measures")
        ' The keys as the keyboard gives them to the focused grid: Ctrl, the letter with Ctrl held, Ctrl released.
        Dim press = Sub(key As Keys)
                        Client.Run(Sub()
                                       Dim send = Sub(name As String, code As Keys) GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New KeyEventArgs(code)})
                                       send("OnKeyDown", Keys.ControlKey Or Keys.Control)
                                       send("OnKeyDown", key Or Keys.Control)
                                       send("OnKeyUp", Keys.ControlKey)
                                   End Sub)
                    End Sub
        Client.Run(Sub()
                       Clipboard.SetText("-")
                       grid.Select(2, 2, 2, 3)
                   End Sub)
        press(Keys.C)
        Assert.Equal("1073" & vbTab & "1637", Client.Run(Function() Clipboard.GetText()))
        Client.TakeMessages()
        Client.AnswerMessageBox(DialogResult.No)
        press(Keys.V)
        Assert.Contains(Client.TakeMessages(), Function(m) m.Contains("enable write-back"))
        Client.AssertNoErrors()
    End Sub

    ' Calculation > New/Edit/Delete Function (Category): each change of the function library reaches its
    ' store in isolated storage (seeded from Settings/UDF.xml with the predefined functions).
    <Fact>
    Public Sub FunctionLibraryAddsEditsAndDeletesFunctionsAndCategoriesInItsStore()
        Client.Run(Sub() Client.Main._frmProject.MyFunctionsTree.Row = 0)
        Assert.NotNull(StoredUDF().SelectSingleNode("XML/Category[@Name='Predefined functions']/UDF[@Name='Add']"))
        Client.AnswerInput("Margins")
        Client.Click("Calculation", "New Function Category...")
        Assert.NotNull(StoredUDF().SelectSingleNode("XML/Category[@Name='Margins']"))

        Client.Answer(Of frmFormulaEditor)(Sub(f) Client.FillFunction(f, "Margin", "Margins", "Sales-Cost"))
        Client.Click("Calculation", "New Function...")
        Assert.Equal("Sales-Cost", StoredUDF().SelectSingleNode("XML/Category[@Name='Margins']/UDF[@Name='Margin']/@Formula").Value)

        Client.Run(Sub() Client.Main._frmProject.MyFunctionsTree.Row = 0)
        AnswerPick("Margin")
        Client.Answer(Of frmFormulaEditor)(Sub(f)
                                               f.txtFormulaName.Text = "Net Margin"
                                               f.cmdOK.PerformClick()
                                           End Sub)
        Client.Click("Calculation", "Edit Function...")
        Assert.Null(StoredUDF().SelectSingleNode("XML/Category/UDF[@Name='Margin']"))
        Assert.Equal("Sales-Cost", StoredUDF().SelectSingleNode("XML/Category[@Name='Margins']/UDF[@Name='Net Margin']/@Formula").Value)

        Client.Run(Sub() Client.Main._frmProject.MyFunctionsTree.Row = 0)
        AnswerPick("Margins")
        Client.AnswerInput("Ratios")
        Client.Click("Calculation", "Edit Function Category...")
        Assert.NotNull(StoredUDF().SelectSingleNode("XML/Category[@Name='Ratios']/UDF[@Name='Net Margin']"))

        Client.Run(Sub() Client.Main._frmProject.MyFunctionsTree.Row = 0)
        AnswerPick("Net Margin")
        Client.Click("Calculation", "Delete Function...")
        Assert.Null(StoredUDF().SelectSingleNode("XML/Category/UDF[@Name='Net Margin']"))

        Client.Run(Sub() Client.Main._frmProject.MyFunctionsTree.Row = 0)
        AnswerPick("Ratios")
        Client.Click("Calculation", "Delete Function Category...")
        Assert.Null(StoredUDF().SelectSingleNode("XML/Category[@Name='Ratios']"))
        Assert.NotNull(StoredUDF().SelectSingleNode("XML/Category[@Name='Predefined functions']/UDF[@Name='Add']"))
        Client.AssertNoErrors()
    End Sub

End Class
