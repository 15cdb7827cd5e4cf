' Shows the reports of one export as editable rows in a C1FlexGrid, with a fixed header row and a
' layout for either Excel or PowerPoint. SetDisplayModel has to run first: it resets the grid
' through Initialize and sets the column count, so the later SetData calls have columns to write
' into. Column 0 holds the export check box, 1 and 2 the report name and type, 3 the sheet or
' slide, and 4 and 5 the Excel row and column. The edit handlers keep columns 3 and up to whole
' numbers of at least 1 and raise IsDirty on each accepted edit.
Imports C1.Win.C1FlexGrid
Imports Brinolin.OLAP.Office2.OfficeExportHelper
Imports Brinolin.GUI.Controls
Imports System.Globalization

Public Class OfficeExportGrid
    Inherits C1FlexGrid
    Private _officeApp As OfficeApp

    ''' <summary>
    ''' Set only by an accepted numeric edit in ValidateEdit; ticking the check box leaves it
    ''' unchanged, and nothing in this class clears it except the IsDirty setter.
    ''' </summary>
    Private _bIsDirty As Boolean = False

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub Initialize()
        Try
            ' Commits any open editor before the rows go, since setting Rows.Count to 1 keeps only
            ' the header row and drops every data row.
            Me.FinishEditing(True)
            Me.Rows.Count = 1
            Me.Rows.Fixed = 1
            Me.Cols.Fixed = 0
            Me.AllowSorting = AllowSortingEnum.None
            Me.AllowDragging = AllowDraggingEnum.None
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Sub SetData(ByVal export As Boolean, ByVal reportName As String, ByVal reportType As String, ByVal slide As Integer)
        Try
            ' Each call appends one row and fills it through the new last index; the slide goes
            ' into column 3, matching the four-column PowerPoint layout.
            Rows.Add()
            MyBase.SetData(Rows.Count - 1, 0, export)
            MyBase.SetData(Rows.Count - 1, 1, reportName)
            MyBase.SetData(Rows.Count - 1, 2, reportType)
            MyBase.SetData(Rows.Count - 1, 3, slide)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Excel form of SetData: sheet, row and column fill columns 3 to 5, so it relies on the
    ''' six-column layout set by SetDisplayModel.
    ''' </summary>
    Public Sub SetData(ByVal export As Boolean, ByVal reportName As String, ByVal reportType As String, ByVal sheet As Integer, ByVal row As Integer, ByVal col As Integer)
        Try
            Rows.Add()
            MyBase.SetData(Rows.Count - 1, 0, export)
            MyBase.SetData(Rows.Count - 1, 1, reportName)
            MyBase.SetData(Rows.Count - 1, 2, reportType)
            MyBase.SetData(Rows.Count - 1, 3, sheet)
            MyBase.SetData(Rows.Count - 1, 4, row)
            MyBase.SetData(Rows.Count - 1, 5, col)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Property IsDirty() As Boolean
        Get
            Return _bIsDirty
        End Get
        Set(ByVal Value As Boolean)
            _bIsDirty = Value
        End Set
    End Property
    Public Sub UncheckAll()
        Try
            Dim i As Integer
            ' Starts at 1 to skip the fixed header row, as every row loop in this class does.
            For i = 1 To Rows.Count - 1
                MyBase.SetData(i, 0, False)
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Sub SetSlide(ByVal report As String, ByVal slide As Integer)
        Try
            Dim i As Integer
            Dim sReport As String
            For i = 1 To Rows.Count - 1
                sReport = CStr(GetData(i, 1))
                If report.Equals(sReport) Then
                    MyBase.SetData(i, 3, slide)
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Sub SetSheet(ByVal report As String, ByVal sheet As Integer)
        Try
            Dim i As Integer
            Dim sReport As String
            For i = 1 To Rows.Count - 1
                sReport = CStr(GetData(i, 1))
                If report.Equals(sReport) Then
                    ' Sheet and slide share column 3, so SetSheet and SetSlide write the same
                    ' cell; both update every row whose name matches, not just the first.
                    MyBase.SetData(i, 3, sheet)
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Sub SetCheckedStatus(ByVal report As String)
        Try
            Dim i As Integer
            Dim sReport As String
            For i = 1 To Rows.Count - 1
                sReport = CStr(GetData(i, 1))
                If report.Equals(sReport) Then
                    MyBase.SetData(i, 0, True)
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Function IsReportchecked() As Boolean
        Try
            Dim bChecked As Boolean = False
            Dim i As Integer
            For i = 1 To Rows.Count - 1
                ' Returns True as soon as one data row is ticked; with no data rows the loop never
                ' runs and the result is False.
                If CBool(GetData(i, 0)) Then
                    bChecked = True
                    Exit For
                End If
            Next
            Return bChecked
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function
    Public Sub SetExportData(ByVal xlExport As ExcelExport)
        Try
            Dim i As Integer
            Dim sReport As String
            For i = 1 To Rows.Count - 1
                sReport = CStr(GetData(i, 1))
                ' Only the first row with a matching report name is updated, because Exit Sub ends
                ' the search; the check box is ticked together with the stored position.
                If xlExport.Report.Equals(sReport) Then
                    MyBase.SetData(i, 0, True)
                    MyBase.SetData(i, 3, xlExport.Sheet)
                    MyBase.SetData(i, 4, xlExport.Row)
                    MyBase.SetData(i, 5, xlExport.Col)
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Sub SetExportData(ByVal ppexport As PowerpointExport)
        Try
            Dim i As Integer
            Dim sReport As String
            For i = 1 To Rows.Count - 1
                sReport = CStr(GetData(i, 1))
                If ppexport.Report.Equals(sReport) Then
                    MyBase.SetData(i, 0, True)
                    MyBase.SetData(i, 3, ppexport.Slide)
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the layout before rebuilding so GetDisplayModel can report it; any other value keeps
    ''' only the header row and leaves the previous column count.
    ''' </summary>
    Public Sub SetDisplayModel(ByVal app As OfficeApp)
        Try
            _officeApp = app
            Initialize()
            If app = OfficeApp.Excel Then
                Cols.Count = 6
                MyBase.SetData(0, 0, "Export")
                ' Typing column 0 as Boolean makes the grid show and edit it as a check box.
                Cols(0).DataType = GetType(Boolean)
                MyBase.SetData(0, 1, "Report Name")
                MyBase.SetData(0, 2, "Report Type")
                MyBase.SetData(0, 3, "Sheet")
                MyBase.SetData(0, 4, "Row")
                MyBase.SetData(0, 5, "Column")
            ElseIf app = OfficeApp.Powerpoint Then
                Cols.Count = 4
                MyBase.SetData(0, 0, "Export")
                Cols(0).DataType = GetType(Boolean)
                MyBase.SetData(0, 1, "Report Name")
                MyBase.SetData(0, 2, "Report Type")
                MyBase.SetData(0, 3, "Slide")
            End If
            AutoSizeCols()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Function GetDisplayModel() As OfficeApp
        Return _officeApp
    End Function


    Private Sub OfficeExportGrid_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles MyBase.ValidateEdit
        Try
            Dim dNumericValue As Double
            ' Only the sheet, slide, row and column cells are checked here; column 0 is the check
            ' box, and columns 1 and 2 never reach this point.
            If e.Col >= 3 Then
                Dim ntsNumberStyles As NumberStyles = NumberStyles.Integer
                If Not ClientHelper.IsNumberValid(ntsNumberStyles, Editor.Text, dNumericValue) Then
                    e.Cancel = True
                    MessageBox.Show("You have not entered a numeric value that is higher than or equal to 1 and contain no decimals.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' A value can pass the integer check and still be refused: entering 0 parses
                    ' as 0, which is below 1, so the edit is cancelled and the message is shown.
                    If dNumericValue < 1 Then
                        e.Cancel = True
                        MessageBox.Show("You have not entered a numeric value that is higher than or equal to 1 and contain no decimals.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        e.Cancel = False
                        _bIsDirty = True
                    End If
                End If
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    Private Sub OfficeExportGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles MyBase.BeforeEdit
        ' Keeps the report name and type read-only; only the check box and the number columns can
        ' be edited.
        If e.Col = 1 Or e.Col = 2 Then
            e.Cancel = True
        End If
    End Sub
    Private Sub OfficeExportGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Try
            Dim hti As HitTestInfo = HitTest(e.X, e.Y)
            ' A single click on a data cell in column 3 or later opens the editor at once; clicks
            ' on the header row or outside the columns do nothing.
            If hti.Column >= 3 And hti.Column < Cols.Count And hti.Row > 0 And hti.Row < Rows.Count Then
                StartEditing(hti.Row, hti.Column)
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
End Class
