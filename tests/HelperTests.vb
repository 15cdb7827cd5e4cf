Imports Brinolin.OLAP.Statistics
Imports Brinolin.GUI.Controls
Imports Brinolin.General.Attributes
Imports Brinolin.Xml.Helper
Imports System.Globalization

' Rules of the small helper parts that the jobs rest on.
Public Class HelperTests

    ' The perspective chart's correlation line: Pearson r and the least-squares line a + b*x.
    <Fact>
    Public Sub CorrelationGivesPearsonAndRegressionLine()
        Dim info = Statistics.GetCorrelationInfo(New Double() {1, 2, 3, 4}, New Double() {3, 5, 7, 9.5})
        Assert.Equal(0.99838, info.CorrCoefficient, 5)
        Assert.Equal(2.15, info.b, 6)
        Assert.Equal(0.75, info.a, 6)
    End Sub

    ' Numbers typed in the current culture keep that meaning; en-US is the fallback.
    <Fact>
    Public Sub ParseDoubleTriesCurrentCultureThenEnglish()
        Dim saved = Application.CurrentCulture
        Try
            Application.CurrentCulture = New CultureInfo("sv-SE")
            Assert.Equal(1.5, ClientHelper.ParseDouble("1,5", NumberStyles.Float))
            Assert.Equal(2.25, ClientHelper.ParseDouble("2.25", NumberStyles.Float))
            Dim value As Double
            Assert.False(ClientHelper.IsNumberValid(NumberStyles.Float, "abc", value))
            Assert.True(ClientHelper.IsNumberValid(NumberStyles.Float, "3.5", value))
            Assert.Equal(3.5, value)
        Finally
            Application.CurrentCulture = saved
        End Try
    End Sub

    Private Class Settings
        <StringValidator("Name", 2, 5)> Public Name As String
        <NumberValidator("Decimals", 0, 10)> Public Decimals As Object
    End Class

    ' The validators report each rule that fails, and nothing for a valid object.
    <Fact>
    Public Sub ValidatorReportsInvalidValuesOnly()
        Dim ok As New Settings With {.Name = "abc", .Decimals = 10}
        Dim errors As New ArrayList
        Dim first As String = Nothing
        Validator.Validate(ok, errors, first)
        Assert.Empty(errors)

        Dim bad As New Settings With {.Name = "a", .Decimals = "x"}
        Validator.Validate(bad, errors, first)
        Assert.Equal(2, errors.Count)
        Assert.StartsWith("Name is too short!", first)
    End Sub

    ' The request document: a method with its parameters under the Methods root; a tuple document has its Tuples root.
    <Fact>
    Public Sub XmlHelperBuildsRequestDocument()
        Dim doc As New XmlDocument
        doc.LoadXml(Helper.DefaultDom(Helper.DomType.DataServer))
        Dim method = Helper.AppendMethodNode(doc.SelectSingleNode("XML/Methods"), "GetCubes")
        Dim params = Helper.AppendParamsNode(method, "Cube list", "t1")
        Helper.AppendParameterNode(params, "Server", "a<b")
        Assert.Equal("Cube list", Helper.GetDescription(params))
        Assert.Equal("a<b", doc.SelectSingleNode("XML/Methods/Method[@UniqueName='GetCubes']/Params/Parameter[@name='Server']").InnerText)
        Dim tuples As New XmlDocument
        tuples.LoadXml(Helper.DefaultDom(Helper.DomType.Tuple))
        Assert.NotNull(tuples.SelectSingleNode("XML/Tuples"))
    End Sub

End Class
