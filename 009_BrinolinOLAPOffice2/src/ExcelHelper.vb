Imports Microsoft.Office.Interop
Imports Brinolin.OLAP.Data

''' <summary>
''' Holds no state; its constructor does nothing beyond creating the instance.
''' </summary>
Public Class ExcelHelper

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Writes the report from (row, col) as the spreadsheet lays it out: one caption row per member
    ''' of an axis 1 tuple, one caption column per member of an axis 0 tuple, then the cell values
    ''' with the number settings the grid shows them with. A query with a slicer dimension other than
    ''' Measures has divided them already; otherwise divide-by is done here, as the grid does.
    ''' </summary>
    Public Shared Sub CopytoExcel(ByVal od As OLAPData, ByVal cs As ADOMD.Cellset, ByVal sheet As Excel.Worksheet, ByVal row As Integer, ByVal col As Integer)
        Try
            Dim iHeadRows As Integer = cs.Axes(1).Positions(0).Members.Count
            Dim iHeadCols As Integer = cs.Axes(0).Positions(0).Members.Count
            Dim sFormat As String = "General"
            Dim bDivide As Boolean = od.DivideByEnabled And od.DivideByNumber <> 0 And Not od.UseServerFormatting And (od.UserMDX Or od.PercentageCalc = OLAPData.PercentageCalculation.None)
            Dim m As ADOMD.Member
            Dim v As Object
            Dim i, j, k As Integer
            For Each oDim As DimensionContainer In od.DimensionList.GetDimensions(DimensionContainer.DimensionType.Slicer)
                If oDim.Dimension <> "Measures" And Not od.UserMDX Then bDivide = False
            Next
            Select Case True
                Case od.UseServerFormatting
                Case od.PercentageCalc <> OLAPData.PercentageCalculation.None
                    sFormat = "0.00%"
                Case od.CustomFormattingEnabled
                    sFormat = od.CustomFormat
                Case od.NoOfDecimals <> -1
                    sFormat = "0" & If(od.NoOfDecimals > 0, ".", "") & New String("0"c, od.NoOfDecimals)
                Case bDivide
                    sFormat = "#,##0.00"
            End Select
            For j = 0 To cs.Axes(1).Positions.Count - 1
                For k = 0 To iHeadRows - 1
                    m = cs.Axes(1).Positions(j).Members(k)
                    sheet.Cells(row + k, col + iHeadCols + j).Value = od.MemberNameList.GetMemberName(m.Caption, m.UniqueName)
                Next
            Next
            For i = 0 To cs.Axes(0).Positions.Count - 1
                For k = 0 To iHeadCols - 1
                    m = cs.Axes(0).Positions(i).Members(k)
                    sheet.Cells(row + iHeadRows + i, col + k).Value = od.MemberNameList.GetMemberName(m.Caption, m.UniqueName)
                Next
                For j = 0 To cs.Axes(1).Positions.Count - 1
                    v = cs(i, j).Value
                    If bDivide AndAlso IsNumeric(v) AndAlso Not TypeOf v Is String Then v = CDbl(v) / od.DivideByNumber
                    sheet.Cells(row + iHeadRows + i, col + iHeadCols + j).Value = v
                    sheet.Cells(row + iHeadRows + i, col + iHeadCols + j).NumberFormat = sFormat
                Next
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

End Class
