' Prints an OLAP report page by page. BeginPrint resets every paging cursor and, for spreadsheet
' content, runs the grid's query into _CellSet and works out the last printed column and row. Each
' PrintPage call draws the date and time, page number and headline, then continues whichever phase
' is unfinished: slicer lines, then the data, then the report note. Data is either the grid, drawn
' cell by cell in column strips, or a picture of the chart or gauge content. Where a phase stops
' at the bottom margin is kept in fields, so the next call resumes there, and EndPrint closes the
' cellset.
Imports Brinolin.GUI.Helper.PrintHelper
Imports System.Text
Imports System.Drawing.Printing
Imports System.IO
Namespace GUI.OLAPControls
    Partial Public Class OLAPPrintingDocument
        Inherits PrintDocument
        ''' <summary>
        ''' Of these values GetValue only ever returns Left or Right.
        ''' </summary>
        Enum Alignment
            Left
            Center
            Right
        End Enum
        ''' <summary>
        ''' Filled in BeginPrint only for spreadsheet content and read by GetValue, so GetValue and
        ''' GetColWidth must not run before BeginPrint.
        ''' </summary>
        Private _CellSet As ADOMD.Cellset
        Private _fnt As Font
        ''' <summary>
        ''' Last printed column and row indexes, counting the header columns and rows; both are
        ''' inclusive bounds.
        ''' </summary>
        Private _iXMaxPos As Integer
        Private _iYMaxPos As Integer
        ''' <summary>
        ''' Next grid cell to print, kept between PrintPage calls so that a new page continues where
        ''' the last one stopped.
        ''' </summary>
        Private _iXCurrent As Integer
        Private _iYCurrent As Integer
        Private _iX As Integer
        Private _iY As Integer
        Private _bPrintPageNumbers As Boolean
        Private _bDrawHeadline As Boolean
        Private _bDrawMembersOnEveryPage As Boolean
        Private _bDrawHeadingOnEveryPage As Boolean
        Private _bDrawSlicers As Boolean
        Private _bDrawTime As Boolean
        Private _iPage As Integer
        Private _sHeadLine As String
        Private _bErrHandled As Boolean
        Private _bSlicerMembersPrinted As Boolean
        Private _bDataPrinted As Boolean
        ''' <summary>
        ''' True while a slicer line is half drawn across a page break, so the resumed page neither
        ''' adds the blank gap nor restarts the line.
        ''' </summary>
        Private _bDrawingSlicerText As Boolean
        Private _dblColWidth As Double
        ''' <summary>
        ''' Left edge of the column being drawn; it moves right by the column width plus 8 for each
        ''' new column.
        ''' </summary>
        Private _dblXPos As Double
        Private _bNotesPrinted
        Private _olapGrid As OLAPGrid
        Private _olapChart As OLAPChart
        Private _perspectiveChart As PerspectiveChart
        Private _olapGauge As OLAPGauge
        Private _rpt As Report
        Private _od As Brinolin.OLAP.Data.OLAPData
        ''' <summary>
        ''' Index into DimensionList of the next slicer to print; it survives page breaks.
        ''' </summary>
        Private _iSlicer As Integer
        ''' <summary>
        ''' Text-wrapping cursor shared by the slicer and note phases: _iLastIndex is the start of
        ''' the next unprinted segment and _iCharIndex the next character to try.
        ''' </summary>
        Private _iLastIndex As Integer
        Private _iCharIndex As Integer


        ''' <summary>
        ''' Setting Report runs Initialize, which turns every print option back to True, so set the
        ''' options after Report. The page settings stay as Page Setup left them.
        ''' </summary>
        Public Property Report() As Report
            Get
                Return _rpt
            End Get
            Set(ByVal Value As Report)
                _rpt = Value
                Initialize()
            End Set
        End Property
        Public Property PrintHeadLine() As Boolean
            Get
                Return _bDrawHeadline
            End Get
            Set(ByVal Value As Boolean)
                _bDrawHeadline = Value
            End Set
        End Property
        Public Property PrintPageNumbers() As Boolean
            Get
                Return _bPrintPageNumbers
            End Get
            Set(ByVal Value As Boolean)
                _bPrintPageNumbers = Value
            End Set
        End Property

        Public Property PrintSlicerMembers() As Boolean
            Get
                Return _bDrawSlicers
            End Get
            Set(ByVal Value As Boolean)
                _bDrawSlicers = Value
            End Set
        End Property
        ''' <summary>
        ''' Without a report, Initialize only resets the flags and the paging counters.
        ''' </summary>
        Public Sub New()
            MyBase.new()
            Initialize()
            ' Set once, so the page that Page Setup chooses stays when Report is set for printing.
            DefaultPageSettings.Landscape = False
            ' PrintDocument margins are in hundredths of an inch, so this gives 1.2 inch on each
            ' side.
            DefaultPageSettings.Margins = New Margins(120, 120, 120, 120)
        End Sub
        Public Sub New(ByVal rpt As Report)
            ' Me.New sets the page defaults first; Initialize then runs again with the report so
            ' the typed content field gets filled.
            Me.New()
            Try
                _rpt = rpt
                Initialize()
            Catch e As Exception
                ' Errors are rethrown with the same message and the original exception as the
                ' inner exception, the same pattern used throughout.
                Throw New Exception(e.Message, e)
            End Try
        End Sub

        ''' <summary>
        ''' Turns every print option back on and clears the phase flags. When a report is set, it
        ''' also stores the content object in the field matching its OLAPContent kind, which later
        ''' code uses as a chart or a grid. _iSlicer and the wrap cursor are reset in BeginPrint
        ''' instead.
        ''' </summary>
        Private Sub Initialize()
            Try
                _iXCurrent = 0
                _iYCurrent = 0
                _iPage = 0
                _bPrintPageNumbers = True
                _bDrawHeadline = True
                _bDrawSlicers = True
                _bErrHandled = False
                _bDrawTime = True
                _bDataPrinted = False
                _bSlicerMembersPrinted = False
                _bNotesPrinted = False
                If Not _rpt Is Nothing Then
                    _od = _rpt.OlapDataContainer.Content.olapdata
                    Select Case _rpt.OlapDataContainer.OLAPContent
                        Case OLAP.Constants.OLAPConstants.OLAPContent.CHART
                            _olapChart = _rpt.OlapDataContainer.Content
                        Case OLAP.Constants.OLAPConstants.OLAPContent.GAUGE
                            _olapGauge = _rpt.OlapDataContainer.Content
                        Case OLAP.Constants.OLAPConstants.OLAPContent.PERSPECTIVECHART
                            _perspectiveChart = _rpt.OlapDataContainer.Content
                        Case OLAP.Constants.OLAPConstants.OLAPContent.Spreadsheet
                            _olapGrid = _rpt.OlapDataContainer.Content
                    End Select
                End If

            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Sub
        ''' <summary>
        ''' Returns the widest measured text of column x over rows y through y + lineCount, capped
        ''' at _iYMaxPos, so a column is only as wide as the rows that fit on this page; for example
        ''' y = 0, lineCount = 40 and _iYMaxPos = 25 measure rows 0 to 25.
        ''' </summary>
        Private Function GetColWidth(ByVal gr As Graphics, ByVal x As Integer, ByVal lineCount As Integer, ByVal y As Integer) As Double
            Dim al As Alignment
            Dim bold As Boolean
            Dim s As String
            Dim sz As SizeF
            Dim dblWidth As Double = 0
            Dim dblMaxWidth As Double = 0
            Dim iY As Integer
            Try
                For iY = y To Math.Min(y + lineCount, _iYMaxPos)
                    s = GetValue(iY, x, al, bold)
                    If bold Then
                        ' Member captions print bold, so they are measured in a bold font that is
                        ' made and disposed for each cell.
                        Using fntBold As New Font(_fnt.Name, _fnt.Size, FontStyle.Bold)
                            sz = gr.MeasureString(s, fntBold)
                        End Using
                        dblWidth = sz.Width
                    Else
                        sz = gr.MeasureString(s, _fnt)
                        dblWidth = sz.Width
                    End If
                    If dblWidth > dblMaxWidth Then
                        dblMaxWidth = dblWidth
                    End If
                Next
                Return dblMaxWidth
            Catch e As Exception
                Throw New Exception(e.Message, e)
            End Try
        End Function

        ''' <summary>
        ''' Text of printed cell (row, col) laid out as in the grid: the first rows hold the
        ''' column-axis members, the first columns the row-axis members, and the rest the formatted
        ''' cell values of _CellSet. Member captions are bold and left-aligned, values
        ''' right-aligned, and the empty corner left-aligned.
        ''' </summary>
        Private Function GetValue(ByVal row As Integer, ByVal col As Integer, ByRef al As Alignment, ByRef bold As Boolean) As String
            ' Header sizes come from the member count of each axis's first position, so both axes
            ' need at least one position.
            Dim nHeadRows As Integer = _CellSet.Axes(1).Positions(0).Members.Count
            Dim nHeadCols As Integer = _CellSet.Axes(0).Positions(0).Members.Count
            Dim m As ADOMD.Member
            al = Alignment.Left
            bold = False
            If row < nHeadRows And col < nHeadCols Then
                Return String.Empty
            ElseIf row < nHeadRows Then
                m = _CellSet.Axes(1).Positions(col - nHeadCols).Members(row)
            ElseIf col < nHeadCols Then
                m = _CellSet.Axes(0).Positions(row - nHeadRows).Members(col)
            Else
                al = Alignment.Right
                ' The data indexes are offset past the headers; with 2 header rows and 1 header
                ' column, printed cell (3, 4) reads Item(1, 3).
                Return Convert.ToString(_CellSet.Item(row - nHeadRows, col - nHeadCols).FormattedValue)
            End If
            bold = True
            Return _od.MemberNameList.GetMemberName(m.Caption, m.UniqueName)
        End Function

        ''' <summary>
        ''' Number of pages started in the current print run; it is 1 while the first page is drawn.
        ''' </summary>
        Public ReadOnly Property PrintingPage() As Integer
            Get
                Return _iPage
            End Get
        End Property

        Private Sub PrintingDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles Me.PrintPage
            Dim brBlack As SolidBrush = Nothing
            Dim fntHead As Font = Nothing
            Dim fntHeadLine As Font = Nothing
            Dim ms As MemoryStream = Nothing
            Dim img As Image = Nothing
            Try
                Dim al As Alignment
                Dim bold As Boolean
                Dim lineWidth As Double
                Dim linesPerPage As Single = 0
                Dim y As Single
                Dim x As Single
                Dim dblWidth As Single = 0
                Dim yStart As Single = 0
                Dim yAfterHead As Single
                Dim lastItem As Integer = 0
                Dim dimension As OLAP.Data.DimensionContainer
                Dim lineCount As Integer = 0
                Dim hasMorePages As Boolean = False
                Dim strSlicerText As String
                Dim strSlicer As String
                Dim strData As String
                Dim sz As SizeF
                Dim h As Integer
                Dim dblScale As Single

                brBlack = New SolidBrush(Color.Black)
                lineCount = 0
                ' Drawing starts at the margin's top-left; y keeps the top margin so the height
                ' already used can be worked out later.
                x = e.MarginBounds.Left
                y = e.MarginBounds.Top
                fntHead = New Font(_fnt.Name, 18, FontStyle.Regular)
                ' Every page starts its grid columns at the left margin.
                _dblXPos = e.MarginBounds.Left
                _od = _rpt.OlapDataContainer.Content.OlapData

                ' The counter is raised before drawing so the first page reads "Page 1".
                _iPage = _iPage + 1
                yAfterHead = y
                fntHeadLine = New Font(_fnt.Name, _fnt.Size, FontStyle.Bold)
                If _bDrawTime Then
                    ' Date/time and page number sit vertically centred in the top margin, at (Top
                    ' - font height) / 2; with Top = 120 and a 19-unit line that is 50.5.
                    e.Graphics.DrawString(Date.Now.ToLongDateString & " " & Date.Now.ToLongTimeString, _fnt, brBlack, CSng(e.MarginBounds.Left), (yAfterHead - _fnt.GetHeight(e.Graphics)) / 2.0F)
                End If
                If _bPrintPageNumbers Then
                    e.Graphics.DrawString("Page " & _iPage.ToString, _fnt, brBlack, e.MarginBounds.Right - e.Graphics.MeasureString("Page " & _iPage.ToString(), _fnt).Width, (yAfterHead - _fnt.GetHeight(e.Graphics)) / 2.0F)
                End If
                If _bDrawHeadline Then
                    ' The headline is centred across the margin width in 18 pt, and the text below
                    ' moves down by its measured height.
                    e.Graphics.DrawString(_sHeadLine, fntHead, brBlack, e.MarginBounds.Left + (e.MarginBounds.Width - e.Graphics.MeasureString(_sHeadLine, fntHead).Width) / 2, e.MarginBounds.Top)
                    yAfterHead = yAfterHead + e.Graphics.MeasureString(_sHeadLine, fntHead).Height
                End If
                ' The slicer phase can span pages: _iSlicer, the wrap cursor and
                ' _bDrawingSlicerText survive an early exit, and the phase ends for this print run
                ' once the flag is set.
                If _bDrawSlicers And Not _bSlicerMembersPrinted Then
                    While _iSlicer <= _od.DimensionList.Count - 1
                        dimension = _od.DimensionList(_iSlicer)
                        ' The captions are fetched for every dimension before the slicer check,
                        ' and the line reads "Dimension Hierarchy: captions", or "Dimension:
                        ' captions" when there is no hierarchy.
                        strSlicer = GetSlicerText(_od, dimension.Dimension, dimension.Hierarchy)
                        strSlicer = dimension.Dimension & IIf(dimension.Hierarchy.Length = 0, String.Empty, " " & dimension.Hierarchy) & ": " & strSlicer
                        ' Only slicers with at least one MDX entry get a line.
                        If dimension.GetDimensionType = OLAP.Data.DimensionContainer.DimensionType.SLICER And Not dimension.MDXList.Count = 0 Then
                            ' A fresh line is preceded by one and a third line heights of space; a
                            ' line resumed after a page break skips this and keeps its cursor.
                            If Not _bDrawingSlicerText = True Then
                                yAfterHead = yAfterHead + _fnt.GetHeight(e.Graphics)
                                yAfterHead = yAfterHead + _fnt.GetHeight(e.Graphics) / 3
                                _iLastIndex = 0
                                hasMorePages = False
                            End If
                            lineWidth = e.MarginBounds.Width
                            ' Wraps by growing the segment one character at a time and measuring
                            ' it. When it gets wider than the margin, the last character is
                            ' dropped and the rest is drawn as one line.
                            While _iCharIndex <= strSlicer.Length - 1
                                _bDrawingSlicerText = True
                                ' The segment covers _iLastIndex up to but not including
                                ' _iCharIndex.
                                strSlicerText = strSlicer.Substring(_iLastIndex, _iCharIndex - _iLastIndex)
                                sz = e.Graphics.MeasureString(strSlicerText, _fnt)
                                dblWidth = sz.Width
                                If dblWidth > lineWidth Then
                                    x = e.MarginBounds.Left
                                    strSlicerText = strSlicerText.Substring(0, strSlicerText.Length - 1)
                                    ' Only the first segment of a line starts with the label. Its
                                    ' length is the dimension length, plus the hierarchy length
                                    ' and a space if there is one, plus 2 for ": ". For "Time"
                                    ' with no hierarchy that is 6 characters, drawn bold, with the
                                    ' rest following in the regular font.
                                    If _iLastIndex = 0 Then
                                        strData = strSlicerText.Substring(0, dimension.Dimension.Length + dimension.Hierarchy.Length + IIf(dimension.Hierarchy.Length = 0, 0, 1) + 2)
                                        e.Graphics.DrawString(strData, fntHeadLine, brBlack, x, yAfterHead)
                                        x = x + e.Graphics.MeasureString(strData, fntHeadLine).Width
                                        strSlicerText = strSlicerText.Substring(strData.Length)
                                    End If
                                    ' The dropped character sits at _iCharIndex - 1, so the next
                                    ' segment starts with it.
                                    _iLastIndex = _iCharIndex - 1
                                    e.Graphics.DrawString(strSlicerText, _fnt, brBlack, x, yAfterHead, New StringFormat)
                                    lineWidth = e.MarginBounds.Width
                                    yAfterHead = yAfterHead + _fnt.GetHeight(e.Graphics)
                                    ' Exiting before _iCharIndex moves on means the next page
                                    ' measures the same segment again, starting a fresh line at
                                    ' the top.
                                    If yAfterHead > e.MarginBounds.Bottom Then
                                        e.HasMorePages = True
                                        Exit Sub
                                    End If
                                Else
                                    ' At the last character the rest of the string is drawn as the
                                    ' final line, without moving down; the next slicer's gap or
                                    ' the blank line after the loop provides the spacing.
                                    If _iCharIndex = strSlicer.Length - 1 Then
                                        x = e.MarginBounds.Left
                                        strSlicerText = strSlicer.Substring(_iLastIndex)
                                        If _iLastIndex = 0 Then
                                            strData = strSlicerText.Substring(0, dimension.Dimension.Length + dimension.Hierarchy.Length + IIf(dimension.Hierarchy.Length = 0, 0, 1) + 2)
                                            e.Graphics.DrawString(strData, fntHeadLine, brBlack, x, yAfterHead)
                                            x = x + e.Graphics.MeasureString(strData, fntHeadLine).Width
                                            strSlicerText = strSlicerText.Substring(strData.Length)
                                        End If
                                        sz = e.Graphics.MeasureString(strSlicerText, _fnt)
                                        dblWidth = sz.Width
                                        e.Graphics.DrawString(strSlicerText, _fnt, brBlack, x, yAfterHead, New StringFormat)
                                        lineWidth = e.MarginBounds.Width
                                    End If
                                End If
                                _iCharIndex = _iCharIndex + 1
                            End While
                            ' The cursor is cleared so the next dimension's line starts from its
                            ' first character.
                            _iCharIndex = 0
                            _bDrawingSlicerText = False
                            lineCount = lineCount + 1
                        End If
                        _iSlicer = _iSlicer + 1
                    End While
                    yAfterHead = yAfterHead + _fnt.GetHeight(e.Graphics)
                    _bSlicerMembersPrinted = True
                End If
                ' Data is only drawn once the slicer phase is done or switched off, and only until
                ' it has been finished once.
                If Not _bDataPrinted And (_bSlicerMembersPrinted Or Not _bDrawSlicers) Then
                    If _rpt.OlapDataContainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.Spreadsheet Then
                        ' Rows that fit in the remaining height; for a margin height of 860 with
                        ' 60 already used and 20 per line that gives 40, which limits the rows
                        ' GetColWidth measures.
                        linesPerPage = (e.MarginBounds.Height - ((yAfterHead - y))) / _fnt.GetHeight(e.Graphics)
                        yAfterHead = yAfterHead + _fnt.GetHeight(e.Graphics)
                        yStart = yAfterHead
                        ' The grid is drawn as vertical strips. Each column runs from the band's
                        ' first row down to the bottom margin, then the next column goes back to
                        ' yStart and row i, shifted right.
                        While _iXCurrent <= _iXMaxPos
                            _dblColWidth = GetColWidth(e.Graphics, _iXCurrent, CInt(linesPerPage), _iYCurrent)
                            Dim i As Integer = _iYCurrent
                            While _iYCurrent <= _iYMaxPos
                                strData = GetValue(_iYCurrent, _iXCurrent, al, bold)
                                sz = e.Graphics.MeasureString(strData, CType(IIf(bold, fntHeadLine, _fnt), Font))
                                lineWidth = sz.Width
                                yAfterHead = yAfterHead + _fnt.GetHeight(e.Graphics)
                                ' A row that does not fit ends the column and stays in _iYCurrent
                                ' for the next page.
                                If yAfterHead > e.MarginBounds.Bottom Then
                                    Exit While
                                Else
                                    Select Case al
                                        Case Alignment.Center
                                        Case Alignment.Left
                                            e.Graphics.DrawString(strData, CType(IIf(bold, fntHeadLine, _fnt), Font), brBlack, _dblXPos + 2, yAfterHead)
                                        Case Alignment.Right
                                            ' Right-aligned text ends 2 units inside the column's
                                            ' right edge, which sits at column width plus 8 of
                                            ' padding.
                                            e.Graphics.DrawString(strData, CType(IIf(bold, fntHeadLine, _fnt), Font), brBlack, _dblXPos + _dblColWidth + 8 - 2 - lineWidth, yAfterHead)
                                    End Select
                                End If
                                _iYCurrent = _iYCurrent + 1
                            End While

                            _iXCurrent = _iXCurrent + 1
                            ' More columns remain, so the next one restarts at the same row band
                            ' and top.
                            If _iXCurrent <> _iXMaxPos + 1 Then
                                _iYCurrent = i
                                yAfterHead = yStart
                                _dblXPos = _dblXPos + _dblColWidth + 8
                            ElseIf (_iXCurrent = _iXMaxPos + 1) AndAlso (_iYCurrent <> _iYMaxPos + 1) Then
                                e.HasMorePages = True
                                _iXCurrent = 0
                                Exit While
                            End If
                            ' If the next column would pass the right margin, the page ends and
                            ' the next one continues the same row band from that column, so wide
                            ' grids are paged across before down.
                            If _dblXPos + GetColWidth(e.Graphics, _iXCurrent, CInt(linesPerPage), _iYCurrent) > e.MarginBounds.Right Then
                                e.HasMorePages = True
                                _iYCurrent = i
                                Exit While
                            End If
                        End While
                        ' The grid is finished only when both cursors have passed their last
                        ' index.
                        If _iYCurrent = _iYMaxPos + 1 And _iXCurrent = _iXMaxPos + 1 Then
                            _bDataPrinted = True
                        End If
                        yAfterHead = yAfterHead + _fnt.GetHeight(e.Graphics)
                    Else
                        ' Every non-spreadsheet content kind is printed as one picture on this
                        ' page.
                        yAfterHead = yAfterHead + _fnt.GetHeight(e.Graphics)
                        ms = New MemoryStream
                        If _rpt.OlapDataContainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.CHART Then
                            ' The chart's formula text is turned off and the chart redrawn only
                            ' for the snapshot; it is turned back on right after.
                            _olapChart.DrawFormulaText = False
                            Try
                                _olapChart.Invalidate()
                            Catch ex As Exception
                                _olapChart.DrawFormulaText = False
                            End Try

                        End If
                        _rpt.OlapDataContainer.Content.SaveAsImage(ms, Dundas.Charting.WinControl.ChartImageFormat.Jpeg)
                        ' The image reads from ms, which stays open until the Finally block
                        ' disposes img before ms.
                        img = Image.FromStream(ms)
                        If _rpt.OlapDataContainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.CHART Then
                            _olapChart.DrawFormulaText = True
                            Try
                                _olapChart.Invalidate()
                            Catch ex As Exception
                            End Try

                        End If
                        ' A picture wider than the margin is scaled to the margin width, keeping
                        ' its aspect ratio; 1200 × 800 into 650 gives a scale of about 0.542 and a
                        ' height of 433. A narrower picture is centred at its own size.
                        If img.Width > e.MarginBounds.Width Then
                            dblScale = CSng(e.MarginBounds.Width / CType(img.Width, Double))
                            h = img.Height * dblScale
                            x = e.MarginBounds.Left
                            lineWidth = e.MarginBounds.Width
                        Else
                            lineWidth = img.Width
                            x = e.MarginBounds.Left + ((e.MarginBounds.Width - lineWidth) / 2)
                            h = img.Height
                        End If
                        e.Graphics.DrawImage(img, x, yAfterHead, Convert.ToInt32(lineWidth), h)

                        yAfterHead = yAfterHead + h
                        yAfterHead = yAfterHead + _fnt.GetHeight(e.Graphics)
                        _bDataPrinted = True
                    End If
                    ' The wrap cursor is cleared so the note phase starts from its first
                    ' character.
                    _iCharIndex = 0
                    _iLastIndex = 0
                End If
                ' Notes follow finished spreadsheet data, or come straight after any other content
                ' kind.
                If (_rpt.OlapDataContainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.Spreadsheet And _bDataPrinted) Or Not _rpt.OlapDataContainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.Spreadsheet Then
                    strData = _rpt.Note
                    If strData.Length <> 0 Then
                        yAfterHead = yAfterHead + _fnt.GetHeight(e.Graphics)
                    End If
                    lineWidth = e.MarginBounds.Width
                    x = e.MarginBounds.Left
                    ' Same character-by-character wrapping as the slicers, in FontNotes, moving
                    ' down by each line's measured height; an empty note skips the loop.
                    While _iCharIndex <= strData.Length - 1
                        strSlicerText = strData.Substring(_iLastIndex, _iCharIndex - _iLastIndex)
                        sz = e.Graphics.MeasureString(strSlicerText, _rpt.FontNotes)
                        dblWidth = sz.Width
                        If dblWidth > lineWidth Then
                            strSlicerText = strSlicerText.Substring(0, strSlicerText.Length - 1)
                            _iLastIndex = _iCharIndex - 1
                            e.Graphics.DrawString(strSlicerText, _rpt.FontNotes, brBlack, x, yAfterHead)
                            yAfterHead = yAfterHead + e.Graphics.MeasureString(strSlicerText, _rpt.FontNotes).Height
                            ' Exiting with HasMorePages leaves _iCharIndex in place, so the next
                            ' page continues the note from the unprinted segment.
                            If yAfterHead > e.MarginBounds.Bottom Then
                                e.HasMorePages = True
                                Exit Sub
                            End If
                        Else
                            If _iCharIndex = strData.Length - 1 Then
                                strSlicerText = strData.Substring(_iLastIndex)
                                sz = e.Graphics.MeasureString(strSlicerText, _rpt.FontNotes)
                                dblWidth = sz.Width
                                e.Graphics.DrawString(strSlicerText, _rpt.FontNotes, brBlack, x, yAfterHead)
                            End If
                        End If
                        _iCharIndex = _iCharIndex + 1
                    End While
                    ' Getting here means the note is complete, which ends the print job.
                    e.HasMorePages = False
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
                ' img is disposed before ms because the image was read from that stream.
                If Not img Is Nothing Then img.Dispose()
                If Not ms Is Nothing Then ms.Dispose()
                If Not fntHeadLine Is Nothing Then fntHeadLine.Dispose()
                If Not fntHead Is Nothing Then fntHead.Dispose()
                If Not brBlack Is Nothing Then brBlack.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Returns the comma-separated captions of one dimension's members, using a copy of the
        ''' OLAP data so the report's own layout is left untouched. Empty slicers are removed from
        ''' the copy, and the target dimension (or Measures) is moved onto the row axis. The query
        ''' is then run and the first member caption of each position on axis 0 is collected.
        ''' </summary>
        Private Function GetSlicerText(ByVal od As Brinolin.OLAP.Data.OLAPData, ByVal dimension As String, ByVal hierarchy As String) As String
            Dim odc As Brinolin.OLAP.Data.OLAPData
            Dim strBuf As New StringBuilder
            Dim slice As OLAP.Data.DimensionContainer
            Dim pos As ADOMD.Position
            Dim cs As ADOMD.Cellset
            Dim iDim As Integer
            Dim iPos As Integer
            Try
                odc = od.GetOLAPDataCopy()
                ' The loop runs backwards so that removing an entry does not shift the ones still
                ' to be visited.
                For iDim = odc.DimensionList.Count - 1 To 0 Step -1
                    slice = odc.DimensionList.Item(iDim)
                    If slice.GetDimensionType = Brinolin.OLAP.Data.DimensionContainer.DimensionType.SLICER And slice.MDXList.Count = 0 Then
                        odc.DimensionList.Remove(slice.Dimension, slice.Hierarchy, False)

                    End If
                Next
                If dimension.Equals("Measures") = False Then
                    For iDim = odc.DimensionList.Count - 1 To 0 Step -1
                        slice = odc.DimensionList.Item(iDim)
                        ' With no hierarchy given, only entries that have a different dimension
                        ' and no hierarchy are removed; every other entry, including any that has
                        ' a hierarchy, becomes a row at index 0.
                        If hierarchy.Length = 0 Then
                            If slice.Dimension.Equals(dimension) = False And slice.Hierarchy.Length = 0 Then
                                odc.DimensionList.RemoveAt(iDim)
                            Else
                                slice.DimType = OLAP.Data.DimensionContainer.DimensionType.Row
                                slice.Index = 0
                            End If
                        Else
                            If slice.Dimension.Equals(dimension) = True And slice.Hierarchy = hierarchy Then
                                slice.DimType = OLAP.Data.DimensionContainer.DimensionType.Row
                                slice.Index = 0
                            Else
                                odc.DimensionList.RemoveAt(iDim)
                            End If
                        End If

                    Next
                    ' Measures' default member goes on the columns so the query has a second axis.
                    odc.DimensionList.Add("Measures", String.Empty, OLAP.Data.DimensionContainer.DimensionType.Col)
                    odc.AddSet("Measures", String.Empty, "[Measures].DefaultMember", "[Measures].DefaultMember", OLAP.Data.OLAPData.DrillAction.NoDrill, 0)
                Else
                    For iDim = odc.DimensionList.Count - 1 To 0 Step -1
                        slice = odc.DimensionList.Item(iDim)
                        If slice.Dimension = "Measures" Then
                            slice.DimType = OLAP.Data.DimensionContainer.DimensionType.Row
                            slice.Index = 0
                        Else
                            ' Other row dimensions move to the columns, leaving Measures alone on
                            ' the rows, and the loop below numbers the columns from 0.
                            If slice.DimType = OLAP.Data.DimensionContainer.DimensionType.Row Then
                                slice.DimType = OLAP.Data.DimensionContainer.DimensionType.Col
                            End If
                        End If

                    Next
                    iPos = 0
                    For Each slice In odc.DimensionList.GetDimensions(OLAP.Data.DimensionContainer.DimensionType.Col)
                        slice.Index = iPos
                        iPos = iPos + 1
                    Next
                End If
                cs = OLAP.Data.MDXBuilder.GETOLAPData(odc, False)
                For iPos = 0 To cs.Axes(0).Positions.Count - 1

                    pos = cs.Axes(0).Positions(iPos)

                    strBuf.Append(pos.Members(0).Caption)
                    strBuf.Append(",")

                Next

                ' A nonzero length counts as True here, so an empty result is returned as an empty
                ' string.
                If strBuf.Length Then        'remove trailing ","
                    strBuf = strBuf.Remove(strBuf.Length - 1, 1)
                End If
                Return strBuf.ToString()
            Catch e As Exception
                Throw New Exception(e.Message, e)
            Finally
                ' cs is still Nothing if the copy or the query failed, so it is only closed once
                ' it has been set.
                If cs Is Nothing = False Then
                    cs.Close()
                End If
            End Try
        End Function
        ''' <summary>
        ''' Resets every cursor and flag for each print run, so the same document can be printed
        ''' again. It takes the headline from ReportName and uses Arial 12 unless the grid's own
        ''' font replaces it.
        ''' </summary>
        Private Sub PrintingDocument_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles Me.BeginPrint
            Try
                _sHeadLine = _rpt.ReportName
                _iY = 0
                _iYCurrent = 0
                _iXCurrent = 0
                _iPage = 0
                _bErrHandled = False

                _bDrawingSlicerText = False
                _bSlicerMembersPrinted = False
                _bDataPrinted = False
                _iSlicer = 0
                _iCharIndex = 0
                _iLastIndex = 0
                _dblColWidth = 0
                _fnt = New Font("Arial", 12, FontStyle.Regular)
                If _rpt.OlapDataContainer.OLAPContent = OLAP.Constants.OLAPConstants.OLAPContent.Spreadsheet Then
                    _CellSet = Brinolin.OLAP.Data.MDXBuilder.GETOLAPData(_olapGrid.OLAPData, False)
                    _fnt = _olapGrid.Font
                    'X = Cols, Y = Rows
                    _iXMaxPos = _CellSet.Axes(0).Positions(0).Members.Count + (_CellSet.Axes(1).Positions.Count) - 1
                    ' Likewise, 2 members on the first position of axis 1 and 10 positions on axis
                    ' 0 give _iYMaxPos = 11.
                    _iYMaxPos = _CellSet.Axes(1).Positions(0).Members.Count + (_CellSet.Axes(0).Positions.Count) - 1
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub
        ''' <summary>
        ''' The cellset is closed and cleared so the next print run's BeginPrint queries it again.
        ''' </summary>
        Private Sub OLAPPrintingDocument_EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles Me.EndPrint
            Try
                If _CellSet Is Nothing = False Then
                    _CellSet.Close()
                    _CellSet = Nothing
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

    End Class
End Namespace
