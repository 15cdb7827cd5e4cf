' Sends a list of prepared exports to a new or existing Excel workbook or PowerPoint presentation
' through Office automation. Each public ExportToOffice switches the thread culture to en-US,
' stores the target file in the shared _sFile field, and hands the list to the Excel or PowerPoint
' routine. The saved culture is restored in Finally whatever happens. Both routines first grow the
' document so that the highest sheet or slide number in the list exists, then place each entry on
' its numbered sheet or slide. Because the culture and file live in shared fields, the class
' handles one export at a time.
Imports Office
Imports System.Globalization
Imports System.Threading

Public Class OfficeExportHelper
    ''' <summary>
    ''' Holds the caller's culture between SetCulture and ResetCulture; calling SetCulture twice
    ''' before ResetCulture would replace it with en-US.
    ''' </summary>
    Private Shared _cultureInfo As CultureInfo

    Private Shared Sub SetCulture()
        Try
            _cultureInfo = Thread.CurrentThread.CurrentCulture
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Private Shared Sub ResetCulture()
        Try
            Thread.CurrentThread.CurrentCulture = _cultureInfo
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Shared Sub ExportToOffice(ByVal exportList As OfficeExportList)
        Try
            SetCulture()
            ' An empty path tells both routines to create a new workbook or presentation instead
            ' of opening one.
            _sFile = String.Empty
            If exportList.OfficeApp = OfficeApp.Powerpoint Then
                ExportToPowerpoint(exportList)
            ElseIf exportList.OfficeApp = OfficeApp.Excel Then
                ExportToExcel(exportList)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            ResetCulture()
        End Try
    End Sub
    Public Shared Sub ExportToOffice(ByVal file As String, ByVal exportList As OfficeExportList)
        Try
            SetCulture()
            _sFile = file
            If exportList.OfficeApp = OfficeApp.Powerpoint Then
                ExportToPowerpoint(exportList)
            ElseIf exportList.OfficeApp = OfficeApp.Excel Then
                ExportToExcel(exportList)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            ResetCulture()
        End Try
    End Sub

    Private Shared Sub ExportToExcel(ByVal exportList As OfficeExportList)
        Dim objExcel As Excel._Application = Nothing
        Try
            Try
                ' Late-bound creation; if Excel cannot be started, the user is told and the method
                ' returns without throwing, so ExportToOffice completes normally.
                objExcel = CType(CreateObject("Excel.Application"), Excel._Application)
            Catch ex As Exception
                Dim sMessage As String = "Data cannot be exported since Excel is probably not installed."
                MessageBox.Show(sMessage, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim objWorkbook As Excel._Workbook
            If _sFile.Length <> 0 Then
                objWorkbook = objExcel.Workbooks.Open(_sFile)
            Else
                objWorkbook = objExcel.Workbooks.Add()
            End If
            'set maximal number of sheets
            Dim iMaxSheet As Integer = exportList.GetMaxSheet
            ' Adds only the missing sheets: a workbook with 3 sheets and a highest export sheet of
            ' 5 gets Count 2, ending with 5 sheets.
            If iMaxSheet > objWorkbook.Sheets.Count Then
                objWorkbook.Sheets.Add(Count:=iMaxSheet - objWorkbook.Sheets.Count)
            End If
            Dim xlExport As ExcelExport
            For Each xlExport In exportList
                ExcelHelper.CopytoExcel(xlExport.OLAPData, xlExport.Cellset, CType(objWorkbook.Sheets.Item(xlExport.Sheet), Excel.Worksheet), xlExport.Row, xlExport.Col)
                ' Each cellset is closed right after its data has been copied to its sheet at its
                ' own row and column.
                CType(xlExport.Cellset, ADOMD.ICellset).Close()
            Next
            ' After the loop xlExport still refers to the last entry, so the selection and column
            ' AutoFit apply only to that entry's sheet.
            objWorkbook.Sheets(xlExport.Sheet).Select()
            objWorkbook.Sheets(xlExport.Sheet).Cells.Select()
            objWorkbook.Sheets(xlExport.Sheet).Cells.EntireColumn.AutoFit()
            objWorkbook.Sheets(xlExport.Sheet).cells(1, 1).Select()
            objExcel.Visible = True
        Catch ex As Exception
            ' Excel is made visible only as the final step, so a hidden instance means the export
            ' did not finish; it is then quit without save prompts instead of being left running
            ' unseen.
            If objExcel IsNot Nothing AndAlso Not objExcel.Visible Then
                objExcel.DisplayAlerts = False
                objExcel.Quit()
            End If
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub
    Private Shared Sub ExportToPowerpoint(ByVal exportList As OfficeExportList)
        Try
            If exportList.OfficeApp = OfficeApp.Powerpoint Then
                Dim objPowerpoint As PowerPoint._Application
                Try
                    objPowerpoint = New PowerPoint.ApplicationClass
                Catch ex As Exception
                    Dim sMessage As String = "Data cannot be exported since Powerpoint is probably not installed."
                    MessageBox.Show(sMessage, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                ' PowerPoint is shown and activated before any presentation is opened or created.
                objPowerpoint.Visible = MsoTriState.msoCTrue
                objPowerpoint.Activate()
                Dim objPresentation As PowerPoint._Presentation
                If _sFile.Length <> 0 Then
                    ' The flags open the file writable, as an untitled copy, in a window.
                    objPresentation = objPowerpoint.Presentations.Open(_sFile, MsoTriState.msoFalse, MsoTriState.msoTrue, MsoTriState.msoTrue)
                Else
                    objPresentation = objPowerpoint.Presentations.Add(MsoTriState.msoTrue)
                End If
                'set maximal number of slides
                Dim iMaxSlides As Integer = exportList.GetMaxSlide
                If iMaxSlides > objPresentation.Slides.Count Then
                    ' Appends blank slides until the count reaches the highest slide in the list:
                    ' with 1 slide and a maximum of 3, j runs from 1 to 2 and slides are added at
                    ' positions 2 and 3.
                    For j As Integer = objPresentation.Slides.Count To iMaxSlides - 1
                        objPresentation.Slides.Add(objPresentation.Slides.Count + 1, PowerPoint.PpSlideLayout.ppLayoutBlank)
                    Next
                End If
                Dim iSlideCount As Integer = 1
                Dim ppexport As PowerpointExport
                For Each ppexport In exportList
                    Dim pptSlide As PowerPoint._Slide = objPresentation.Slides.Item(ppexport.Slide)
                    ' The picture is embedded rather than linked and inserted at its own size,
                    ' given by the -1 width and height; it is then hidden while it is moved and
                    ' scaled.
                    Dim pptPicture As PowerPoint.Shape = pptSlide.Shapes.AddPicture(ppexport.ImagePath, MsoTriState.msoFalse, _
                        MsoTriState.msoTrue, 10, 10, -1, -1)
                    pptPicture.Visible = MsoTriState.msoFalse
                    With pptPicture
                        .Left = 48.12
                        .Top = 202.0
                        If ppexport.ChartPicture Then
                            ' The factor is relative to the current size, so a 580.5-point-high
                            ' chart picture gets 0.5 and ends at 290.25 points; the width factor
                            ' is computed afterwards from the then-current width, giving 623.25
                            ' points for every picture.
                            .ScaleHeight(CType(290.25 / pptPicture.Height, System.Single), MsoTriState.msoFalse, MsoScaleFrom.msoScaleFromTopLeft)
                        End If
                        .ScaleWidth(CType(623.25 / pptPicture.Width, System.Single), MsoTriState.msoFalse, MsoScaleFrom.msoScaleFromTopLeft)
                    End With
                    pptPicture.Visible = MsoTriState.msoTrue
                    iSlideCount = iSlideCount + 1
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Private Shared _sFile As String
    Public Enum OfficeApp
        Excel
        Powerpoint
    End Enum
End Class
