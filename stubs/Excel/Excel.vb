' Stand-in for Excel automation (Microsoft.Office.Interop.Excel), written from how this code calls it.
' There is no COM here: CreateObject("Excel.Application") finds _Application by its ProgId. Workbooks keep the
' values and number formats written into their cells. The file form is plain text: a line with a sheet's name,
' then one line a cell: sheet <TAB> row <TAB> column <TAB> value <TAB> number format (tab, line break, backslash escaped).
' Open reads that form; Save/SaveAs write it, and so does showing the application (Visible = True) for every
' workbook that has a file, since the stand-in has no window in which the user could save it.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("Excel.Application")>
Public Class _Application
    Private _visible As Boolean
    Public ReadOnly Property Workbooks As New Workbooks
    Public Property DisplayAlerts As Boolean = True

    ' Ends the application: its workbooks are closed without saving.
    Public Sub Quit()
        Workbooks.Items.Clear()
    End Sub

    Public Property Visible As Boolean
        Get
            Return _visible
        End Get
        Set(value As Boolean)
            _visible = value
            If value Then
                For Each book As _Workbook In Workbooks.Items
                    If book.FullName IsNot Nothing Then book.Save()
                Next
            End If
        End Set
    End Property
End Class

Public Class Workbooks
    Friend ReadOnly Items As New List(Of _Workbook)

    ' A new workbook has three sheets and no file until SaveAs.
    Public Function Add(Optional Template As Object = Nothing) As _Workbook
        Dim book As New _Workbook
        book.Sheets.Add(Count:=3)
        Items.Add(book)
        Return book
    End Function

    Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As _Workbook
        Dim book As New _Workbook
        book.FullName = Path.GetFullPath(Filename)
        For Each line As String In File.ReadAllLines(Filename)
            If line.Length = 0 Then Continue For
            Dim f() As String = line.Split(ControlChars.Tab)
            If f.Length = 1 Then book.Sheets.Named(Unescape(f(0))) : Continue For
            If f.Length <> 5 Then Throw New InvalidDataException(Filename & " is not a workbook in the stand-in's text form.")
            Dim cell As Range = book.Sheets.Named(Unescape(f(0))).Cells(CInt(f(1)), CInt(f(2)))
            Dim number As Double
            cell.Value = If(Double.TryParse(f(3), NumberStyles.Float, CultureInfo.InvariantCulture, number), CObj(number), Unescape(f(3)))
            cell.NumberFormat = Unescape(f(4))
        Next
        If book.Sheets.Count = 0 Then book.Sheets.Add()
        Items.Add(book)
        Return book
    End Function

    Private Shared Function Unescape(s As String) As String
        Return System.Text.RegularExpressions.Regex.Unescape(s)
    End Function
End Class

Public Class _Workbook
    Public ReadOnly Property Sheets As New Sheets
    Public Property FullName As String

    Public Sub Save()
        SaveAs(FullName)
    End Sub

    Public Sub SaveAs(Filename As String)
        FullName = Path.GetFullPath(Filename)
        Dim text As New System.Text.StringBuilder
        For Each sheet As Worksheet In Sheets.Items
            text.Append(Escape(sheet.Name)).Append(ControlChars.Lf)
            For Each cell As KeyValuePair(Of Point, Range) In sheet.Cells.Stored
                text.Append(Escape(sheet.Name)).Append(ControlChars.Tab).Append(cell.Key.Y).Append(ControlChars.Tab).Append(cell.Key.X) _
                    .Append(ControlChars.Tab).Append(Escape(Convert.ToString(cell.Value.Value, CultureInfo.InvariantCulture))) _
                    .Append(ControlChars.Tab).Append(Escape(cell.Value.NumberFormat)).Append(ControlChars.Lf)
            Next
        Next
        File.WriteAllText(FullName, text.ToString())
    End Sub

    Private Shared Function Escape(s As String) As String
        Return If(s, "").Replace("\", "\\").Replace(ControlChars.Tab, "\t").Replace(ControlChars.Lf, "\n").Replace(ControlChars.Cr, "\r")
    End Function
End Class

Public Class Sheets
    Friend ReadOnly Items As New List(Of Worksheet)

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    ' Index is 1-based, or a sheet name.
    Default Public ReadOnly Property Item(index As Object) As Object
        Get
            If TypeOf index Is String Then Return Items.Find(Function(s) s.Name = CStr(index))
            Return Items(CInt(index) - 1)
        End Get
    End Property

    ' New sheets go after the last one.
    Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing, Optional Count As Object = Nothing, Optional Type As Object = Nothing) As Object
        Dim sheet As Worksheet = Nothing
        For i As Integer = 1 To If(Count Is Nothing, 1, CInt(Count))
            sheet = New Worksheet With {.Name = "Sheet" & (Items.Count + 1)}
            Items.Add(sheet)
        Next
        Return sheet
    End Function

    Friend Function Named(name As String) As Worksheet
        Dim sheet As Worksheet = Items.Find(Function(s) s.Name = name)
        If sheet Is Nothing Then
            sheet = New Worksheet With {.Name = name}
            Items.Add(sheet)
        End If
        Return sheet
    End Function
End Class

Public Class Worksheet
    Public Property Name As String
    Public ReadOnly Property Cells As New Range(Me, Nothing)
    ' Widths set by AutoFit, in characters, by column.
    Friend ReadOnly ColumnWidths As New Dictionary(Of Integer, Double)

    Public Sub [Select]()
    End Sub
End Class

' A single cell, a whole column (EntireColumn) or all cells of a sheet (Cells).
Public Class Range
    Private ReadOnly _sheet As Worksheet
    Private ReadOnly _cell As Point?    ' X = column, Y = row
    Private ReadOnly _column As Integer
    Friend ReadOnly Stored As SortedDictionary(Of Point, Range)

    Friend Sub New(sheet As Worksheet, cell As Point?, Optional column As Integer = 0)
        _sheet = sheet
        _cell = cell
        _column = column
        If cell Is Nothing AndAlso column = 0 Then Stored = New SortedDictionary(Of Point, Range)(Comparer(Of Point).Create(Function(a, b) If(a.Y <> b.Y, a.Y.CompareTo(b.Y), a.X.CompareTo(b.X))))
    End Sub

    Public Property Value As Object
    Public Property NumberFormat As String = "General"

    Default Public ReadOnly Property Item(row As Object, Optional column As Object = Nothing) As Range
        Get
            Dim key As New Point(CInt(column), CInt(row))
            Dim cell As Range = Nothing
            If Not _sheet.Cells.Stored.TryGetValue(key, cell) Then
                cell = New Range(_sheet, key)
                _sheet.Cells.Stored.Add(key, cell)
            End If
            Return cell
        End Get
    End Property

    Public ReadOnly Property EntireColumn As Range
        Get
            Return New Range(_sheet, Nothing, If(_cell.HasValue, _cell.Value.X, -1))
        End Get
    End Property

    Public Function [Select]() As Object
        Return True
    End Function

    ' Sets each column covered to the width of its longest text (-1 = all columns).
    Public Function AutoFit() As Object
        For Each cell As KeyValuePair(Of Point, Range) In _sheet.Cells.Stored
            If _column = -1 OrElse _column = cell.Key.X Then
                Dim width As Double = Convert.ToString(cell.Value.Value, CultureInfo.CurrentCulture).Length
                Dim old As Double
                If Not _sheet.ColumnWidths.TryGetValue(cell.Key.X, old) OrElse old < width Then _sheet.ColumnWidths(cell.Key.X) = width
            End If
        Next
        Return True
    End Function
End Class
