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

    Private Shared Sub AnswerInput(ByVal text As String)
        Client.Answer(Of frmInputbox)(Sub(f)
                                          f.txtName.Text = text
                                          f.cmdOK.PerformClick()
                                      End Sub)
    End Sub

    Private Shared Sub AnswerPick(ByVal item As String)
        Client.Answer(Of frmItemCollection)(Sub(f)
                                                f.cmbItems.SelectedItem = item
                                                f.cmdOK.PerformClick()
                                            End Sub)
    End Sub

    ' Calculation > New/Edit/Delete Function (Category): each change of the function library reaches its
    ' store in isolated storage (seeded from Settings/UDF.xml with the predefined functions).
    <Fact>
    Public Sub FunctionLibraryAddsEditsAndDeletesFunctionsAndCategoriesInItsStore()
        Client.Run(Sub() Client.Main._frmProject.MyFunctionsTree.Row = 0)
        Assert.NotNull(StoredUDF().SelectSingleNode("XML/Category[@Name='Predefined functions']/UDF[@Name='Add']"))
        AnswerInput("Margins")
        Client.Click("Calculation", "New Function Category...")
        Assert.NotNull(StoredUDF().SelectSingleNode("XML/Category[@Name='Margins']"))

        Client.Answer(Of frmFormulaEditor)(Sub(f)
                                               f.txtFormulaName.Text = "Margin"
                                               f.cmbFormulaCategory.SelectedItem = "Margins"
                                               Dim ed As MDXEditor = f.GetType().GetField("_mdxEditor", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                                               ed.MDX = "Sales-Cost"
                                               f.cmdOK.PerformClick()
                                           End Sub)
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
        AnswerInput("Ratios")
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
