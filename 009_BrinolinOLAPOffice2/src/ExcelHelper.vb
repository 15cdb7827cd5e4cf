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
    ''' of an axis 1 tuple, one caption column per member of an axis 0 tuple, then the cell values.
    ''' Divide-by is already in the values the server returns; decimals or a custom format of the
    ''' report become the cells' number format, as they are the FORMAT_STRING of the query.
    ''' </summary>
    Public Shared Sub CopytoExcel(ByVal od As OLAPData, ByVal cs As ADOMD.Cellset, ByVal sheet As Excel.Worksheet, ByVal row As Integer, ByVal col As Integer)
        Try
            Dim iHeadRows As Integer = cs.Axes(1).Positions(0).Members.Count
            Dim iHeadCols As Integer = cs.Axes(0).Positions(0).Members.Count
            Dim sFormat As String = "General"
            Dim m As ADOMD.Member
            Dim i, j, k As Integer
            If od.CustomFormattingEnabled Then
                sFormat = od.CustomFormat
            ElseIf od.NoOfDecimals <> -1 Then
                sFormat = "0" & If(od.NoOfDecimals > 0, ".", "") & New String("0"c, od.NoOfDecimals)
            End If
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
                    sheet.Cells(row + iHeadRows + i, col + iHeadCols + j).Value = cs(i, j).Value
                    sheet.Cells(row + iHeadRows + i, col + iHeadCols + j).NumberFormat = sFormat
                Next
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

End Class
