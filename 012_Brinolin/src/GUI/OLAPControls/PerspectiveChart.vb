' Shows OLAP query results as a scatter chart and splits its inner plot into four quadrants with a
' draggable crossing of two lines. The user can also draw a zoom rectangle and move an info box
' that reports counts, sums and the correlation for the points in the chosen area. GetOLAPData
' fetches a cellset through MDXBuilder and fills the series. PostPaint turns the stored relative
' positions into pixels, draws quadrant shares, lines, the zoom rectangle and the info box, and
' records the selected points in _points. Mouse handlers change absolute pixel fields that the
' next PostPaint saves back as relative coordinates, with Integer.MinValue and zero sizes as
' markers for no pending change, while Isolate, Eliminate and GetOLAPDataFromSelection rewrite the
' query from the selected points.
Option Explicit On 
Imports System.ComponentModel
Imports Brinolin.OLAP.Helper
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Constants
Imports Dundas.Charting.WinControl
Imports Brinolin.OLAP.Statistics
Imports System.Design
Imports System.Drawing
Imports Brinolin.GUI.Controls
Imports System.Text
Imports System.Windows.Forms
Imports Brinolin.General.Attributes
Namespace GUI.OLAPControls
Partial Public Class PerspectiveChart
    Inherits Dundas.Charting.WinControl.Chart
    Implements IOLAPDataConsumer
    ''' <summary>
    ''' Identifies what a left press grabbed, as decided by GetMouseDownPos; MouseMove reads it to
    ''' pick which coordinates to change and MouseUp sets it back to None. None while the left
    ''' button is held means a new zoom rectangle is being drawn from the press point.
    ''' </summary>
    Public Enum MouseDownPos
        VerticalLine
        HorizontalLine
        Both
        None
        ZoomRectangleRight
        ZoomRectangleLeft
        ZoomRectangleTop
        ZoomRectangleBottom
        ZoomRectangleUpperleftCorner
        ZoomRectangleLowerLeftCorner
        ZoomRectangleUpperRightCorner
        ZoomRectangleLowerRightCorner
        ZoomRectangleIn
        ZoomInfo
    End Enum
    ''' <summary>
    ''' Names the regions whose points are counted. In pixel terms from GetAreaRectangle, First is
    ''' upper right of the crossing, Second upper left, Third lower left and Fourth lower right,
    ''' since Y grows downward. None selects no points because its rectangle is empty, and ZoomInfo
    ''' is the info box, which none of the quadrant properties ever selects.
    ''' </summary>
    Public Enum Area
        First = 1
        Second = 2
        Third = 3
        Fourth = 4
        ZoomInfo = 5
        ZoomRectangle = 6
        None = 7
    End Enum
    Public Event QuadrantsResizing(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised on mouse up after any drag of the zoom rectangle or its edges, and after a left click
    ''' that started over nothing grabbable.
    ''' </summary>
    Public Event ZoomRectangleMoved(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised when a left click picks a new point of the first series, carrying the point's label
    ''' and unique name.
    ''' </summary>
    Public Event MemberSelected(ByVal sender As Object, ByVal e As MemberSelectedEventArgs)
    
    ''' <summary>
    ''' Side in pixels of the square grab handles at the line crossing and the zoom corners, and the
    ''' width of the grab bands along each line; RECT_HEIGHT is also how much a selected point's
    ''' marker grows.
    ''' </summary>
    Private Const RECT_WIDTH As Integer = 8
    Private Const RECT_HEIGHT As Integer = 8
    Private Const PEN_THICKNESS As Integer = 1
    ''' <summary>
    ''' Alpha, out of 255, of the zoom rectangle's fill color.
    ''' </summary>
    Private Const ALPHA_VALUE As Integer = 80
    ''' <summary>
    ''' Pixel positions of the crossing. Between paints they hold Integer.MinValue, which tells
    ''' PostPaint to take the position from _pointRelative; both being 0 makes PostPaint center the
    ''' crossing in the inner plot.
    ''' </summary>
    Private _iX As Double 'x location of vertical line
    Private _iY As Double 'y location of horizontal line
    ''' <summary>
    ''' Crossing of the two lines in chart-relative coordinates, so it keeps its place in the plot
    ''' when the control is resized.
    ''' </summary>
    Private _pointRelative As PointF
    ''' <summary>
    ''' Saved position and size of the info box; _rectZoomInfoAbsolute is its pixel working copy,
    ''' and a zero size there means no pending move.
    ''' </summary>
    Private _rectZoomInfoRelative As RectangleF ' Zoom info rectangle
    Private _rectZoomInfoAbsolute As RectangleF ' Zoom info rectangle
    ''' <summary>
    ''' Pixel location of the last left press: the fixed corner while a new zoom rectangle is drawn,
    ''' and the reference for telling a plain click from a drag on mouse up.
    ''' </summary>
    Private _iXMouseDown As Integer
    Private _iYMouseDown As Integer
    Private _enmMouseDownPos As MouseDownPos
    ''' <summary>
    ''' Pixel copy of the zoom rectangle, rebuilt from _rectZoomRelative before each mouse handling
    ''' and written back to it by PostPaint when its size is nonzero.
    ''' </summary>
    Private _rectZoom As RectangleF
    Private _rectZoomRelative As RectangleF
    Private _rectBorderColor As Color
    Private _rectBorderColorDefault As Color
    ''' <summary>
    ''' Whether the zoom rectangle is painted; a press over empty space sets it and a click that
    ''' neither moves, hits a point nor lands inside the rectangle clears it.
    ''' </summary>
    Private _bDrawZoomRectangle As Boolean

    ''' <summary>
    ''' Inner plot bounds in pixels from the last ChartArea paint; MouseMove uses them to keep the
    ''' zoom rectangle inside.
    ''' </summary>
    Private _rectFInnerplot As System.Drawing.RectangleF
    ''' <summary>
    ''' Offset between the press point and the top-left corner of the zoom rectangle or info box, so
    ''' a move keeps the same spot under the cursor.
    ''' </summary>
    Private _iXDiff As Double
    Private _iYDiff As Double
    Private WithEvents _od As OLAPData 'OLAPData object
    ''' <summary>
    ''' Point marked by a left click; its marker stays RECT_HEIGHT larger than normal until it is
    ''' deselected.
    ''' </summary>
    Private _dpSel As OLAPDataPoint
    ''' <summary>
    ''' Area whose points are selected, labeled and summarized in the info box.
    ''' </summary>
    Private _statArea As Area
    Private _cs As ADOMD.Cellset
    Private _info As Information
    ''' <summary>
    ''' Points inside the selected area as of the last paint; Isolate and Eliminate build their
    ''' query sets from this list.
    ''' </summary>
    Private _points As ArrayList
    ''' <summary>
    ''' Graphics of the most recent PostPaint; mouse handlers and GetOLAPDataFromSelection convert
    ''' between relative and pixel coordinates with it, so they need at least one paint to have
    ''' happened.
    ''' </summary>
    Private _gr As ChartGraphics
    Private _bChartTransposed As Boolean
    Private _bUpdateLinkedReports As Boolean
    Private _frmFilter As frmFilter
    Private _frmSort As frmSort
    Private _bCorrelationLineAdded As Boolean
    ''' <summary>
    ''' Built on the first right click and reused afterwards.
    ''' </summary>
    Private _ctxMenu As ContextMenu
    Private _backGroundColorZoomArea As Color
    ''' <summary>
    ''' Result of the last fit in AddCorrelation; a and b are used as intercept and slope of the
    ''' line y = a + b·x.
    ''' </summary>
    Private _corr As CorrelationInfo
    Private _bDataFetched As Boolean
    Private _linkedReports As ArrayList

    Public Sub New()
        Initialize()
    End Sub

    ''' <summary>
    ''' Each quadrant flag reads True only for its own area. Setting True selects that area; setting
    ''' False moves on to the next area in the cycle First, Second, Third, Fourth, ZoomRectangle,
    ''' None and back to First. Every setter repaints, so labels and the info box follow.
    ''' </summary>
    <CustomMenuItem("First Quadrant", 0)> Public Property FirstQuadrant() As Boolean
        Get
            If _statArea = Area.First Then
                Return True
            Else
                Return False
            End If

        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _statArea = Area.First
            Else
                _statArea = Area.Second
            End If
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Setting False selects Third, the next area in the cycle.
    ''' </summary>
    <CustomMenuItem("Second Quadrant", 1)> Public Property SecondQuadrant() As Boolean
        Get
            If _statArea = Area.Second Then
                Return True
            Else
                Return False
            End If

        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _statArea = Area.Second
            Else
                _statArea = Area.Third
            End If
            Invalidate()
        End Set
    End Property
    <CustomMenuItem("Third Quadrant", 2)> Public Property ThirdQuadrant() As Boolean
        Get
            If _statArea = Area.Third Then
                Return True
            Else
                Return False
            End If

        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _statArea = Area.Third
            Else
                _statArea = Area.Fourth
            End If
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Setting False skips ahead to the zoom rectangle, not to None.
    ''' </summary>
    <CustomMenuItem("Fourth Quadrant", 3)> Public Property FourthQuadrant() As Boolean
        Get
            If _statArea = Area.Fourth Then
                Return True
            Else
                Return False
            End If

        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _statArea = Area.Fourth
            Else
                _statArea = Area.ZoomRectangle
            End If
            Invalidate()
        End Set
    End Property
    <CustomMenuItem("Zoom Area", 4)> Public Property ZoomArea() As Boolean
        Get
            If _statArea = Area.ZoomRectangle Then
                Return True
            Else
                Return False
            End If

        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _statArea = Area.ZoomRectangle
            Else
                _statArea = Area.None
            End If
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Setting False wraps around to First; while None is selected the info box is hidden and no
    ''' point counts as selected.
    ''' </summary>
    <CustomMenuItem("None", 5, True)> Public Property None() As Boolean
        Get
            If _statArea = Area.None Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _statArea = Area.None
            Else
                _statArea = Area.First
            End If
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Replaces the members of the last column dimension with sets for the points in _points, so
    ''' the refetched query keeps only the points selected at the last paint. A user-written query
    ''' is first converted; if the conversion is declined nothing changes. Points whose unique names
    ''' are in the formula or property lists get no set.
    ''' </summary>
    <CustomMenuItem("Isolate", 6)> Public Sub Isolate()
        ' Isolates member in innerplot
        Dim fullDimName As DimensionContainer
        Dim dp As OLAPDataPoint
        Dim al As ArrayList
        Dim counter As Integer = 0
        Dim s As MDXSet
        Dim setName As String
        Dim setList As ArrayList
        Dim hierarchy As String
        Try
            If _od.UserMDX = True Then
                If General.ConvertManualQuery(_od) Then
                    _od.UserMDX = False
                    GetOLAPData()
                Else
                    Exit Sub
                End If
            End If

            al = _points
            setList = New ArrayList
            ' CountDimensions - 1 picks the last column dimension; with three column dimensions
            ' that is index 2.
            fullDimName = _od.DimensionList.GetDimension(_od.DimensionList.CountDimensions(DimensionContainer.DimensionType.Col) - 1, DimensionContainer.DimensionType.Col)
            For Each dp In al
                ' The dimension is cleared, and its name and hierarchy remembered, only on the
                ' first point, so an empty _points leaves the query untouched.
                If counter = 0 Then
                    _od.ClearDimension(fullDimName.Dimension, fullDimName.Hierarchy)
                    setName = fullDimName.Dimension
                    hierarchy = fullDimName.Hierarchy
                End If
                If Not _od.FormulaList.ExistsByUniqueName(dp.UniqueName) And Not _od.PropertyList.ExistsByUniqueName(dp.UniqueName) Then
                    s = New MDXSet(dp.UniqueName, dp.UniqueName, OLAPConstants.DrillAction.DrillDown, dp.LevelDepth)
                    setList.Add(s)
                End If
                counter += 1
            Next
            ' setName is set only when _points had at least one item, so the named sets of that
            ' dimension are cleared only then.
            If Not setName Is Nothing Then
                _od.NamedSetList.Clear(setName, hierarchy)
            End If
            ' The refetch runs only when at least one set was built; GetOLAPData then repaints,
            ' and PostPaint refreshes _points.
            If setList.Count <> 0 Then
                _od.DirtyFlag = True
                _od.AddSets(fullDimName.Dimension, fullDimName.Hierarchy, setList)
                GetOLAPData()
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Sub
    ''' <summary>
    ''' Adds every point in _points as an except set on the last column dimension, so the refetched
    ''' query leaves those members out. Unlike Isolate, formula members are not skipped and the
    ''' dimension is not cleared first.
    ''' </summary>
    <CustomMenuItem("Eliminate", 7, True)> Public Sub Eliminate()
        'Eliminates selection by adding an exception to the query
        Dim fullDimName As DimensionContainer
        Dim dp As OLAPDataPoint
        Dim al As ArrayList
        Dim counter As Integer = 0
        Dim s As MDXSet
        Dim setName As String
        Dim setList As ArrayList
        Try
            If _od.UserMDX = True Then
                If General.ConvertManualQuery(_od) Then
                    _od.UserMDX = False
                    GetOLAPData()
                Else
                    Exit Sub
                End If

            End If
            setList = New ArrayList
            al = _points
            fullDimName = _od.DimensionList.GetDimension(_od.DimensionList.CountDimensions(DimensionContainer.DimensionType.Col) - 1, DimensionContainer.DimensionType.Col)
            For Each dp In al
                If counter = 0 Then
                    setName = fullDimName.Dimension
                End If
                s = New MDXSet(dp.UniqueName, dp.UniqueName, OLAPConstants.DrillAction.DrillDown, dp.LevelDepth)
                setList.Add(s)
                counter += 1
            Next


            If setList.Count <> 0 Then
                _od.DirtyFlag = True
                _od.AddExceptSets(fullDimName.Dimension, fullDimName.Hierarchy, setList)
                GetOLAPData()

            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the pixel rectangle of an area by splitting the inner plot at the crossing (_iX,
    ''' _iY). With the inner plot at (50, 20) of size 400×300 and the crossing at (250, 170), Second
    ''' is (50, 20, 200, 150) and Fourth is (250, 170, 200, 150). ZoomInfo and ZoomRectangle are
    ''' converted from their stored relative rectangles through _gr rather than the gr argument, and
    ''' None returns an empty rectangle that contains no point.
    ''' </summary>
    Private Function GetAreaRectangle(ByVal q As Area, ByVal gr As ChartGraphics) As RectangleF
        'Returns a specific area's rectangle
        Dim rectFInner As RectangleF
        Dim rectF As RectangleF
        Dim rectangle As RectangleF
        Try
            rectFInner = GetInnerplotRectangle(gr)
            Select Case q
                Case Area.Second
                    rectangle = New RectangleF(rectFInner.X, rectFInner.Y, CSng(_iX - rectFInner.X), CSng(_iY - rectFInner.Y))
                    rectF = rectangle
                Case Area.Third
                    rectangle = New RectangleF(rectFInner.X, CSng(_iY), CSng(_iX - rectFInner.X), CSng(rectFInner.Height + rectFInner.Y - _iY))
                    rectF = rectangle
                Case Area.First
                    rectangle = New RectangleF(CSng(_iX), rectFInner.Y, CSng(rectFInner.X + rectFInner.Width - _iX), CSng(_iY - rectFInner.Y))
                    rectF = rectangle
                Case Area.Fourth
                    rectangle = New RectangleF(CSng(_iX), CSng(_iY), CSng(rectFInner.X + rectFInner.Width - _iX), CSng(rectFInner.Y + rectFInner.Height - _iY))
                    rectF = rectangle
                Case Area.ZoomInfo
                    rectF = _gr.GetAbsoluteRectangle(_rectZoomInfoRelative)
                Case Area.ZoomRectangle
                    rectF = _gr.GetAbsoluteRectangle(_rectZoomRelative)
            End Select
            Return rectF
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Function
    ''' <summary>
    ''' Tests the areas in the order First, Second, Third, Fourth, ZoomInfo, ZoomRectangle and
    ''' returns the first that contains the pixel, so a pixel inside both a quadrant and the zoom
    ''' rectangle reports the quadrant. When none contains it, the result is the enum's default 0,
    ''' which no Area member uses.
    ''' </summary>
    Private Function GetAreaRectangle(ByVal x As Integer, ByVal y As Integer, ByVal gr As ChartGraphics) As Area
        Dim a As Area
        Try
            If GetAreaRectangle(Area.First, gr).Contains(x, y) Then
                a = Area.First
            ElseIf GetAreaRectangle(Area.Second, gr).Contains(x, y) Then
                a = Area.Second
            ElseIf GetAreaRectangle(Area.Third, gr).Contains(x, y) Then
                a = Area.Third
            ElseIf GetAreaRectangle(Area.Fourth, gr).Contains(x, y) Then
                a = Area.Fourth
            ElseIf GetAreaRectangle(Area.ZoomInfo, gr).Contains(x, y) Then
                a = Area.ZoomInfo
            ElseIf GetAreaRectangle(Area.ZoomRectangle, gr).Contains(x, y) Then
                a = Area.ZoomRectangle
            End If
            Return a
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Function
    ''' <summary>
    ''' Drops the second series only when exactly two exist, which is the layout AddCorrelation
    ''' creates.
    ''' </summary>
    Public Sub RemoveCorrelation()
        Try
            If Me.Series.Count = 2 Then
                Series.RemoveAt(1)
                _bCorrelationLineAdded = False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fits a line through the points of the first series with Statistics.GetCorrelationInfo and
    ''' draws it as a second series across the X axis. It needs at least two points. When a line is
    ''' already present, it removes that line and reloads the data through AddData before fitting
    ''' again. Each failure shows a message and leaves _bCorrelationLineAdded False.
    ''' </summary>
    Public Sub AddCorrelation()
        'Adds a correlation line to the chartcontrol
        Dim maxX As Double
        Dim maxY As Double
        Dim minX As Double
        Dim minY As Double
        Dim i As Integer
        Dim xValue As Double
        Dim yValue As Double
        Dim arX() As Double
        Dim arY() As Double
        Dim validInput As Boolean
        Try

            'No points exist.
            If Series.Count = 0 Then
                Exit Sub
            End If
            'Icke tillräckligt med punkter.
            If Series(0).Points.Count <= 1 Then
                MessageBox.Show("More than one datapoint must exist to add a correlation line.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bCorrelationLineAdded = False
                Exit Sub
            End If
            'Correlation line exists
            If Series.Count = 2 Then
                Series.Remove(Series(1))
                _bCorrelationLineAdded = False
                ' The flag is False while AddData runs and True again right after.
                Me.AddData()
                _bCorrelationLineAdded = True
            End If
            'Add correlation series
            Series.Add("Correlation")
            Series(1).Color = Color.SteelBlue
            Series(1).Type = SeriesChartType.Line
            'Set values to arrays
            For i = 0 To Series(0).Points.Count - 1
                xValue = Series(0).Points(i).XValue
                yValue = Series(0).Points(i).YValues(0)
                ReDim Preserve arX(i)
                arX(i) = xValue
                ReDim Preserve arY(i)
                arY(i) = yValue
            Next
            ' The line spans the whole X axis range, from its minimum to its maximum, not just the
            ' range of the data.
            minX = ChartAreas("Default").AxisX.Minimum
            maxX = ChartAreas("Default").AxisX.Maximum
            _corr = Brinolin.OLAP.Statistics.Statistics.GetCorrelationInfo(arX, arY)
            validInput = True

            ' Any NaN among intercept, slope or coefficient rejects the fit; Series(1) has already
            ' been added by then, so a later RemoveCorrelation still finds two series.
            If Double.IsNaN(_corr.b) Or Double.IsNaN(_corr.a) Or Double.IsNaN(_corr.CorrCoefficient) Then
                validInput = False
            End If

            If Not validInput Then
                MessageBox.Show("A valid correlation line cannot be obtained from the values in the chart.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bCorrelationLineAdded = False
                Exit Sub
            End If

            If Not _corr Is Nothing Then
                ' Endpoints follow y = a + b·x: with a = 2, b = 0.5 and the axis running from 0 to
                ' 100, the line goes from (0, 2) to (100, 52).
                minY = _corr.a + _corr.b * minX
                maxY = _corr.a + _corr.b * maxX
                Series(1).Points.Add(New DataPoint(minX, minY))
                Series(1).Points.Add(New DataPoint(maxX, maxY))
                _bCorrelationLineAdded = True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writeback is not offered here: this reports False and BeginWriteback throws.
    ''' </summary>
    Public ReadOnly Property GetBeginWriteback() As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Fetches a cellset on first use when none is held; GetOLAPData replaces it on each refresh
    ''' through a call that passes False instead of True. GetMemberName and the tooltip read member
    ''' captions through this property.
    ''' </summary>
    Public ReadOnly Property CellSet() As ADOMD.Cellset
        Get
            'Returns a Cellset
            If _cs Is Nothing Then
                _cs = MDXBuilder.GETOLAPData(_od, True)
            End If
            Return _cs
        End Get
    End Property
    Public Property DrawZoomRectangle() As Boolean
        Get
            Return _bDrawZoomRectangle
        End Get
        Set(ByVal Value As Boolean)
            _bDrawZoomRectangle = Value
        End Set
    End Property
    ''' <summary>
    ''' Lets the user pick a file name and writes the chart in the format chosen by its extension.
    ''' </summary>
    Public Sub SaveChartToImage()
        'Saves chart onto a file as an image format
        Dim dialogResult As DialogResult
        Dim sref As String
        Dim extension As String
        Dim dlgSaveImage As SaveFileDialog
        Dim strFilter As String
        Dim strFile As String
        Try
            dlgSaveImage = New SaveFileDialog
            ' The last filter entry matches all the supported extensions at once.
            strFilter = "Jpeg files (*.jpg;*.jpeg)|*.jpg;*.jpeg|Gif files (*.gif)|*.gif|Metafiles (*.emf)|*.emf|Bmp files (*.bmp)|*.bmp|Png files (*.png)|*.png|All graphic files (*.emf;*.bmp;*.gif;*.jpg;*.jpeg;*.png)|*.emf;*.bmp;*.gif;*.jpg;*.jpeg;*.png"
            dlgSaveImage.Filter = strFilter
            dialogResult = dlgSaveImage.ShowDialog()
            ' Any dialog result other than Cancel is taken as a chosen file.
            If dialogResult <> DialogResult.Cancel Then
                sref = dlgSaveImage.FileName
                strFile = sref
                ' Only names whose extension is GIF, JPG, JPEG, BMP, EMF or PNG, in any case, are
                ' written; any other name saves nothing.
                extension = IO.Path.GetExtension(strFile).TrimStart("."c).ToUpper
                Select Case extension
                    Case "GIF"
                        Me.SaveAsImage(strFile, ChartImageFormat.Gif)
                    Case "JPG", "JPEG"
                        Me.SaveAsImage(strFile, ChartImageFormat.Jpeg)
                    Case "BMP"
                        Me.SaveAsImage(strFile, ChartImageFormat.Bmp)
                    Case "EMF"
                        Me.SaveAsImage(strFile, ChartImageFormat.Emf)
                    Case "PNG"
                        Me.SaveAsImage(strFile, ChartImageFormat.Png)
                End Select
            End If


        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Flipping the flag and refetching redraws the chart transposed; the Transposed property only
    ''' sets the flag and does not refetch.
    ''' </summary>
    Public Sub TransposeChart()
        'transposes the chart
        Try
            _bChartTransposed = Not _bChartTransposed
            GetOLAPData()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Property UpdateLinkedReports() As Boolean
        Get
            Return _bUpdateLinkedReports
        End Get
        Set(ByVal Value As Boolean)
            _bUpdateLinkedReports = Value
        End Set
    End Property
    ''' <summary>
    ''' Shared by the constructor and Reset. Existing _points and _info are reused, so a reset adds
    ''' no second Information control, while _linkedReports is always replaced with a new empty
    ''' list. The rest sets defaults: the zoom rectangle area selected, no zoom rectangle drawn,
    ''' grids off, axis arrows, number formats and colors. A "Default" chart area is created when
    ''' none exists, since every other member looks that area up by name.
    ''' </summary>
    Private Sub Initialize()
        'Initialize the control
        Try
            _bCorrelationLineAdded = False
            _statArea = Area.ZoomRectangle
            _bChartTransposed = False
            If Not _points Is Nothing Then
                _points.Clear()
            Else
                _points = New ArrayList
            End If
            _backGroundColorZoomArea = Color.Red
            If _info Is Nothing Then
                _info = New Information("Retrieving data...")
                Controls.Add(_info)
            End If
            _info.Visible = False
            _bUpdateLinkedReports = True
            _enmMouseDownPos = MouseDownPos.None
            _bDrawZoomRectangle = False
            _linkedReports = New ArrayList
            _rectBorderColorDefault = Color.Black
            _rectBorderColor = _rectBorderColorDefault
            _bDataFetched = False
            Me.Font = New Font("Arial", 8, FontStyle.Regular)
            Me.Legends(0).Enabled = True
            _statArea = Area.ZoomRectangle
            If Me.ChartAreas.Count = 0 Then
                Me.ChartAreas.Add("Default")
            End If
            Me.ChartAreas("Default").AxisX.MinorGrid.Enabled = False
            Me.ChartAreas("Default").AxisY.MinorGrid.Enabled = False
            Me.ChartAreas("Default").AxisX.MajorGrid.Enabled = False
            Me.ChartAreas("Default").AxisY.MajorGrid.Enabled = False
            Me.ChartAreas("Default").AxisX.Arrows = ArrowsType.Lines

            Me.ChartAreas("Default").AxisY.Arrows = ArrowsType.Lines
            Me.ChartAreas("Default").AxisX.LabelStyle.Font = Me.Font
            Me.ChartAreas("Default").AxisY.LabelStyle.Font = Me.Font
            Me.ChartAreas("Default").AxisX.LabelStyle.Format = "# ### ### ##0.00"
            Me.ChartAreas("Default").AxisY.LabelStyle.Format = "# ### ### ##0.00"
            Me.BackColor = Color.LightSteelBlue
            Me.BackGradientEndColor = Color.LightSteelBlue
            Me.BackGradientType = GradientType.DiagonalLeft
            Me.ChartAreas("Default").BackColor = Color.White
            Me.Invalidate()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Sub
    Public Sub SetXAxisTitle(ByVal title As String)
        'Sets the title for X-Axis
        Try
            Me.ChartAreas("Default").AxisX.Title = title
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Sub SetYAxisTitle(ByVal title As String)
        'Sets the title for Y-Axis
        Try
            Me.ChartAreas("Default").AxisY.Title = title
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Classifies a pixel by what a press there would grab, testing in a fixed order so overlaps
    ''' resolve predictably: crossing handle, vertical line band, horizontal line band, the four
    ''' zoom corners, the four zoom edges, the info box (only while an area is selected) and last
    ''' the zoom interior. Corner and crossing handles are RECT_WIDTH × RECT_HEIGHT squares centered
    ''' on the point; with the crossing at (250, 170) its handle covers x 246 to 253 and y 166 to
    ''' 173. Edges accept pixels within 2 of the line.
    ''' </summary>
    Private Function GetMouseDownPos(ByVal x As Double, ByVal y As Double) As MouseDownPos
        'Returns the position of the mouse
        Dim xLine As Double
        Dim yLine As Double
        Dim rectZoom As RectangleF
        Dim rectInfo As RectangleF
        Dim rectUpperleftCorner As Rectangle
        Dim rectUpperleftXLine As Rectangle
        Dim rectUpperleftYLine As Rectangle
        Dim rectZoomUpperLeftCorner As Rectangle
        Dim rectZoomUpperRightCorner As Rectangle
        Dim rectZoomLowerLeftCorner As Rectangle
        Dim rectZoomLowerRightCorner As Rectangle
        Try
            ' The crossing and rectangles come from their relative values through _gr, so this
            ' needs a prior PostPaint.
            xLine = _gr.GetAbsolutePoint(_pointRelative).X
            yLine = _gr.GetAbsolutePoint(_pointRelative).Y
            rectZoom = _gr.GetAbsoluteRectangle(_rectZoomRelative)
            rectInfo = _gr.GetAbsoluteRectangle(_rectZoomInfoRelative)
            rectUpperleftCorner = New Rectangle(CInt(xLine - CDbl(RECT_WIDTH / 2)), CInt(yLine - CDbl(RECT_HEIGHT / 2)), RECT_WIDTH, RECT_HEIGHT)
            ' Bands RECT_HEIGHT tall along the horizontal line and RECT_WIDTH wide along the
            ' vertical line, each spanning the inner plot.
            rectUpperleftXLine = New Rectangle(CInt(_rectFInnerplot.X), CInt(yLine - CDbl(RECT_HEIGHT / 2)), CInt(_rectFInnerplot.Width), RECT_HEIGHT)
            rectUpperleftYLine = New Rectangle(CInt(xLine - CDbl(RECT_WIDTH / 2)), CInt(_rectFInnerplot.Y), RECT_WIDTH, CInt(_rectFInnerplot.Height))
            rectZoomUpperLeftCorner = New Rectangle(CInt(rectZoom.X - CSng(RECT_WIDTH / 2)), CInt(rectZoom.Y - CSng(RECT_HEIGHT / 2)), RECT_WIDTH, RECT_HEIGHT)
            rectZoomLowerLeftCorner = New Rectangle(CInt(rectZoom.X - CSng(RECT_WIDTH / 2)), CInt(rectZoom.Y + rectZoom.Height - CSng(RECT_HEIGHT / 2)), RECT_WIDTH, RECT_HEIGHT)
            rectZoomUpperRightCorner = New Rectangle(CInt(rectZoom.X + rectZoom.Width - CSng(RECT_WIDTH / 2)), CInt(rectZoom.Y - CSng(RECT_HEIGHT / 2)), RECT_WIDTH, RECT_HEIGHT)
            rectZoomLowerRightCorner = New Rectangle(CInt(rectZoom.X + rectZoom.Width - CSng(RECT_WIDTH / 2)), CInt(rectZoom.Y + rectZoom.Height - CSng(RECT_HEIGHT / 2)), RECT_WIDTH, RECT_HEIGHT)
            'returnera läget:
            If rectUpperleftCorner.Contains(x, y) Then
                Return MouseDownPos.Both
            End If
            If rectUpperleftYLine.Contains(x, y) Then
                Return MouseDownPos.VerticalLine
            End If
            If rectUpperleftXLine.Contains(x, y) Then
                Return MouseDownPos.HorizontalLine
            End If
            If rectZoomUpperLeftCorner.Contains(x, y) Then
                Return MouseDownPos.ZoomRectangleUpperleftCorner
            End If
            If rectZoomLowerLeftCorner.Contains(x, y) Then
                Return MouseDownPos.ZoomRectangleLowerLeftCorner
            End If
            If rectZoomUpperRightCorner.Contains(x, y) Then
                Return MouseDownPos.ZoomRectangleUpperRightCorner
            End If
            If rectZoomLowerRightCorner.Contains(x, y) Then
                Return MouseDownPos.ZoomRectangleLowerRightCorner
            End If
            ' The edge tests are reached only when no corner matched, so a pixel near a corner
            ' reports the corner.
            If x >= rectZoom.X + rectZoom.Width - 2 And x <= rectZoom.X + rectZoom.Width + 2 And y >= rectZoom.Y And y <= rectZoom.Y + rectZoom.Height Then
                Return MouseDownPos.ZoomRectangleRight
            End If
            If x >= rectZoom.X - 2 And x <= rectZoom.X + 2 And y >= rectZoom.Y And y <= rectZoom.Y + rectZoom.Height Then
                Return MouseDownPos.ZoomRectangleLeft
            End If
            If y >= rectZoom.Y - 2 And y <= rectZoom.Y + 2 And x >= rectZoom.X And x <= rectZoom.X + rectZoom.Width Then
                Return MouseDownPos.ZoomRectangleTop
            End If
            If y >= rectZoom.Y + rectZoom.Height - 2 And y <= rectZoom.Y + 2 + rectZoom.Height And x >= rectZoom.X And x <= rectZoom.X + rectZoom.Width Then
                Return MouseDownPos.ZoomRectangleBottom
            End If

            ' The info box can be grabbed only while an area is selected, matching PostPaint,
            ' which draws it only then.
            If rectInfo.Contains(x, y) And _statArea <> Area.None Then
                Return MouseDownPos.ZoomInfo
            End If
            If rectZoom.Contains(x, y) Then
                Return MouseDownPos.ZoomRectangleIn
            End If
            Return MouseDownPos.None
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Function
    ''' <summary>
    ''' Opens a modeless filter form owned by the containing form and returns it; each call creates
    ''' a new form. When a user-written query is not converted, it returns Nothing and opens
    ''' nothing.
    ''' </summary>
    Public Function ShowFilter() As frmFilter
        'Shows frmFilter
        Try
            If _od.UserMDX = True Then
                If General.ConvertManualQuery(_od) Then
                    _od.UserMDX = False
                    GetOLAPData()
                Else
                    Exit Function
                End If
            End If
            _frmFilter = New frmFilter(Me.OLAPData)
            _frmFilter.Owner = Me.FindForm
            _frmFilter.Show()
            Return _frmFilter
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Works like ShowFilter for the sort form, without returning the form.
    ''' </summary>
    Public Sub ShowSort()
        'Shows frmSort
        Try
            If _od.UserMDX = True Then
                If General.ConvertManualQuery(_od) Then
                    _od.UserMDX = False
                    GetOLAPData()
                Else
                    Exit Sub
                End If

            End If
            _frmSort = New frmSort(Me.OLAPData)
            _frmSort.Owner = Me.FindForm
            _frmSort.Show()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Sub Reset()
        'Resets the control
        Try
            Me.Initialize()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Public Function GetMemberNameList() As MemberNameList
        'Return a reference to memberNameList
        Return _od.MemberNameList
    End Function
    ''' <summary>
    ''' Gives the display name of the first member at position index on axis 0 of CellSet, looked up
    ''' in MemberNameList from its caption and unique name. An index past the last position returns
    ''' Nothing, which SetDatapointLabels treats as no label.
    ''' </summary>
    Private Function GetMemberName(ByVal index As Integer) As String
        'Returns the Membername at indexValue 0 at Axis 0
        Dim member As ADOMD.Member
        Dim name As String
        Try
            If (CellSet.Axes.Item(0).Positions.Count - 1) >= index Then
                member = CellSet.Axes.Item(0).Positions.Item(index).Members.Item(0)
                name = _od.MemberNameList.GetMemberName(member.Caption, member.UniqueName)
            End If
            Return name
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    Public Property OLAPData() As OLAPData Implements IOLAPDataConsumer.OLAPData
        Get
            Return _od
        End Get
        Set(ByVal Value As OLAPData)
            _od = Value
        End Set
    End Property
    Public Shadows Event OLAPDataConsumerCreated(ByVal sender As Object, ByVal e As OLAPDataConsumerEventArgs) Implements IOLAPDataConsumer.OLAPDataConsumerCreated
    Public Shadows Event OLAPDataConsumerSelected(ByVal sender As Object, ByVal e As OLAPDataConsumerEventArgs) Implements IOLAPDataConsumer.OLAPDataConsumerSelected
    Public Shadows Event BeforeDataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs) Implements IOLAPDataConsumer.BeforeDataRetrieved
    Public Shadows Event DataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs) Implements IOLAPDataConsumer.DataRetrieved
    Public Sub BeginWriteback()
        Throw New ApplicationException("Writeback is not available in perspective chart.")

    End Sub
    Public Shadows Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs) Implements IOLAPDataConsumer.BeforeContextMenuIsShown
    ''' <summary>
    ''' Reloads data and shows either the chart or a message on the parent container. The query must
    ''' have row and column dimensions, return two axes with positions on both, and have exactly two
    ''' positions on axis 1; each failed check hides the chart and sets a message. Errors are not
    ''' rethrown: they hide the chart and report the base exception's message as an error. Parent
    ''' must be an OLAPDataContainer, because every message path casts to it.
    ''' </summary>
    Public Sub GetOLAPData()
        'Gets the data from olap database
        Dim message As String = String.Empty
        Try 'Get olap data and fill _ds
            If CanGetData(message) Then
                Me.Cursor = Cursors.WaitCursor
                RaiseEvent BeforeDataRetrieved(Me, New System.EventArgs)
                _info.Text = "Retrieving data..."
                _info.Visible = True
                _info.Refresh()
                ' Replaces the cached cellset, so CellSet, GetMemberName and the tooltip read the
                ' new results.
                _cs = MDXBuilder.GETOLAPData(Me.OLAPData, False)
                ' On this path _info stays visible until the Finally block hides it.
                If _cs.Axes.Count <> 2 Then
                    Me.Visible = False
                    _bDataFetched = False
                    CType(Me.Parent, OLAPDataContainer).IsError = False
                    CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"
                    Exit Sub
                End If
                If _cs.Axes(0).Positions.Count = 0 Or _cs.Axes(1).Positions.Count = 0 Then
                    Me.Visible = False
                    _info.Visible = False
                    CType(Me.Parent, OLAPDataContainer).IsError = False
                    CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"
                    _bDataFetched = False
                    Exit Sub
                Else
                    Me.Visible = True
                End If
                ' Points are added only when axis 1 has exactly two positions; with one or three
                ' the chart stays hidden with the message.
                If _cs.Axes(1).Positions.Count <> 2 Then
                    Me.Visible = False
                    _info.Visible = False
                    CType(Me.Parent, OLAPDataContainer).IsError = False
                    CType(Me.Parent, OLAPDataContainer).Message = "You must choose exactly two measures"
                    _bDataFetched = False
                Else
                    Me.Visible = True
                    ' AddData fills the series, then Refresh paints it so PostPaint recomputes the
                    ' selection, and only then is DataFetched set.
                    AddData()
                    Me.Refresh()
                    DataFetched = True
                    _info.Visible = False
                End If
            Else
                Me.Visible = False
                DataFetched = False
                CType(Me.Parent, OLAPDataContainer).IsError = False
                CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"
            End If
        Catch ex As Exception
            Me.Visible = False
            DataFetched = False
            _info.Visible = False
            CType(Me.Parent, OLAPDataContainer).IsError = True
            CType(Me.Parent, OLAPDataContainer).Message = ex.GetBaseException.Message
        Finally
            'Set Form-values 
            _info.Visible = False
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' True only when both the column and the row dimension lists hold at least one dimension.
    ''' </summary>
    Private Function CanGetData(ByRef message As String) As Boolean
        'Checks so that data exist
        Try
            Dim b As Boolean = True
            If Me.OLAPData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Col).Count = 0 Then
                b = False
            End If
            If Me.OLAPData.DimensionList.GetDimensions(DimensionContainer.DimensionType.ROW).Count = 0 Then
                b = False

            End If
            Return b
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Converts the chart area's inner plot into pixels. InnerPlotPosition is in percent of the
    ''' chart area, whose own Position is turned into pixels through gr. With the area at (10, 10,
    ''' 600, 400) and the inner plot at (5, 5, 90, 85) percent, the result is (40, 30, 540, 340).
    ''' </summary>
    Private Function GetInnerplotRectangle(ByVal gr As ChartGraphics) As RectangleF
        'returnerar innerplotrektangeln
        Dim rOuter As RectangleF
        Dim rectFInner As RectangleF
        Dim rectangle As RectangleF
        Dim rectF As RectangleF
        Try
            rectF = Me.ChartAreas("Default").InnerPlotPosition.ToRectangleF
            rOuter = Me.ChartAreas("Default").Position.ToRectangleF
            rOuter = gr.GetAbsoluteRectangle(rOuter)
            rectangle = New RectangleF(rOuter.X + rectF.X / 100 * rOuter.Width, rOuter.Y + rectF.Y / 100 * rOuter.Height, rectF.Width / 100 * rOuter.Width, rectF.Height / 100 * rOuter.Height)
            rectFInner = rectangle
            Return rectFInner
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Function
    ''' <summary>
    ''' Clamps x and y into rectF in place: with rectF at (40, 30, 540, 340), x = 700 becomes 580
    ''' and y = 10 becomes 30.
    ''' </summary>
    Private Sub SetLimits(ByVal rectF As RectangleF, ByRef x As Double, ByRef y As Double)
        'Sets given x- and y-values to be withing the given rectangle
        Try
            If x < rectF.X Then
                x = rectF.X
            End If
            If x > rectF.X + rectF.Width Then
                x = rectF.X + rectF.Width
            End If
            If y < rectF.Y Then
                y = rectF.Y
            End If
            If y > rectF.Y + rectF.Height Then
                y = rectF.Y + rectF.Height
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Every point in the first series must be an OLAPDataPoint, as the loop casts each one.
    ''' </summary>
    Private Sub ResetDatapointLabels()
        Dim dp As OLAPDataPoint
        Try
            If Series.Count <> 0 Then
                For Each dp In Series(0).Points
                    dp.Label = String.Empty
                Next

            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Clears all labels, then labels either every point or only those in the selected area with
    ''' the member name at the same index on axis 0. Points are matched by index, so the series
    ''' order has to follow the order of the positions on axis 0.
    ''' </summary>
    Private Sub SetDatapointLabels(ByVal all As Boolean, ByVal gr As ChartGraphics)
        'Adds labels to each datapoint given 
        Dim count As Integer = 0
        Dim dp As OLAPDataPoint
        Dim name As String
        Try
            ResetDatapointLabels()
            If Not Me.Series.Count = 0 Then

                If all Then
                    For Each dp In Series(0).Points
                        name = GetMemberName(count)
                        If Not name Is Nothing Then
                            dp.Label = name

                        End If
                        count += 1
                    Next

                Else
                    For Each dp In GetSelectedDatapoints(gr)
                        count = Series(0).Points.IndexOf(dp)
                        name = Me.GetMemberName(count)
                        If Not name Is Nothing Then
                            dp.Label = name
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Sub
    ''' <summary>
    ''' Heading of the info box, for example "Third Quadrant" from the enum name, or "Zoom"; any
    ''' other area gives Nothing, which StringBuilder.Append adds as nothing.
    ''' </summary>
    Private Function GetZoomRectangleHeader() As String
        'Returns the name of selected statarea
        Dim s As String
        Try
            Select Case Me._statArea
                Case Area.First, Area.Second, Area.Third, Area.Fourth
                    s = _statArea.ToString & " Quadrant"
                Case Area.ZoomRectangle
                    s = "Zoom"
            End Select
            Return s
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Builds the info box text from the points inside the selected area: how many of all points
    ''' fall there and what share that is, the sums of their X and Y values with their shares of the
    ''' totals, the totals, and the correlation coefficient while a line is shown. With 3 of 12
    ''' points selected the ratio is 0.25 and shows as 25.00%; selected X values summing to 150 out
    ''' of 600 also show 25.00%. A zero total makes a share NaN or infinity, which is printed that
    ''' way.
    ''' </summary>
    Private Function GetZoomInfo(ByVal gr As ChartGraphics) As String
        'Returns string-value of information that should be
        'presented in zoominfo-rectangle
        Dim corr As Double
        Dim dp As OLAPDataPoint
        Dim theString As String
        Dim areaInfo As New StringBuilder
        Dim ratio As Double
        Dim sum As Double
        Dim points As ArrayList
        Dim size As Integer
        Dim zoomXPercent As String
        Dim zoomYPercent As String
        Dim sumX As Double
        Dim sumY As Double
        Dim totalSumX As Double
        Dim totalSumY As Double
        Try
            ' _corr is Nothing until AddCorrelation has run its fit, so it is read only while the
            ' flag says a line was added.
            If _bCorrelationLineAdded Then
                corr = _corr.CorrCoefficient
            End If
            points = Me.GetSelectedDatapoints(gr)
            If Me.Series.Count <> 0 Then
                size = Me.Series(0).Points.Count
                ratio = CType(points.Count, Double) / CType(size, Double)
            End If
            sumX = 0
            totalSumX = 0
            sumY = 0
            totalSumY = 0
            If Not Me.Series.Count = 0 Then
                For Each dp In Series(0).Points
                    totalSumY += dp.YValues(0)
                    totalSumX += dp.XValue
                Next

            End If
            For Each dp In points
                sumY += dp.YValues(0)
                sumX += dp.XValue
            Next
            sum = CDbl(sumX / totalSumX)
            zoomXPercent = sum.ToString("##0.00%")

            sum = CDbl(sumY / totalSumY)
            zoomYPercent = sum.ToString("##0.00%")
            areaInfo.Append(GetZoomRectangleHeader)
            areaInfo.Append(ControlChars.CrLf)
            areaInfo.Append(ControlChars.CrLf)
            areaInfo.Append("Number of items: ")
            areaInfo.Append(points.Count.ToString)
            areaInfo.Append(" of ")
            areaInfo.Append(size.ToString)
            areaInfo.Append(" items. (")
            areaInfo.Append(ratio.ToString("##0.00%"))
            areaInfo.Append(")")
            areaInfo.Append(ControlChars.CrLf)
            areaInfo.Append(ControlChars.CrLf)
            areaInfo.Append("Sum of items in X-axis (zoom): ")
            areaInfo.Append(sumX.ToString("# ### ##0.00"))
            areaInfo.Append(" (" & zoomXPercent & ")")

            areaInfo.Append(ControlChars.CrLf)
            areaInfo.Append("Sum of items in Y-axis (zoom): ")
            areaInfo.Append(sumY.ToString("# ### ##0.00"))
            areaInfo.Append(" (" & zoomYPercent & ")")
            areaInfo.Append(ControlChars.CrLf)
            areaInfo.Append(ControlChars.CrLf)
            areaInfo.Append("Sum of items in X-axis: ")
            areaInfo.Append(totalSumX.ToString("# ### ##0.00"))
            areaInfo.Append(ControlChars.CrLf)
            areaInfo.Append("Sum of items in Y-axis: ")
            areaInfo.Append(totalSumY.ToString("# ### ##0.00"))
            areaInfo.Append(ControlChars.CrLf)
            areaInfo.Append(ControlChars.CrLf)
            areaInfo.Append("Correlation coefficient: ")
            If _bCorrelationLineAdded Then
                areaInfo.Append((corr).ToString("#0.00"))
            Else
                areaInfo.Append("Not available")
            End If
            theString = areaInfo.ToString
            Return theString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Function
    ''' <summary>
    ''' Runs after the chart library paints each element, but draws only for the ChartArea. It turns
    ''' the stored relative crossing and rectangles into pixels, applies any pending pixel changes
    ''' from the mouse, and saves the result back as relative values. It then draws quadrant shares,
    ''' labels, lines, the zoom rectangle and the info box, and resets the pixel fields to their
    ''' no-change markers. A dirty query tints the whole control, and errors go to ClientHelper
    ''' rather than being rethrown.
    ''' </summary>
    Private Sub PerspectiveChart_PostPaint(ByVal sender As Object, ByVal e As ChartPaintEventArgs) Handles Me.PostPaint
        'Handles before control is painted again
        Dim percent As Double
        Dim areaTotal As Double
        Dim areaX As Double
        Dim p As PointF
        Dim areaPercent As Double
        Dim rectFInner As RectangleF
        Dim sf As StringFormat
        Dim areaString As String
        Dim dimension As String
        Dim areaTitle As String
        Dim sizeF As SizeF
        Dim coordPoint As PointF
        Dim rectBackGround As RectangleF
        Dim absPoint As PointF
        Try
            ' _gr must be set here first, because GetAreaRectangle, GetMouseDownPos and the mouse
            ' handlers use it for the zoom rectangle and the info box.
            _gr = e.ChartGraphics
            If sender.GetType Is GetType(ChartArea) Then
                'Ritar statistikmetoden
                sf = New StringFormat
                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Center
                sf.Trimming = StringTrimming.EllipsisCharacter
                rectFInner = GetInnerplotRectangle(e.ChartGraphics)
                _rectFInnerplot = rectFInner
                ' Both being 0 happens before the first paint or after X and Y are set to 0; the
                ' crossing then starts at the inner plot's center, for example (250, 170) for a
                ' plot at (50, 20) of size 400×300.
                If _iX = 0 And _iY = 0 Then
                    _iX = _rectFInnerplot.X + _rectFInnerplot.Width / 2
                    _iY = _rectFInnerplot.Y + _rectFInnerplot.Height / 2
                    _pointRelative = e.ChartGraphics.GetRelativePoint(New PointF(CSng(_iX), CSng(_iY)))
                End If
                ' A value other than Integer.MinValue is a new pixel position from a drag or a
                ' property; only that coordinate of the relative point is replaced and the other
                ' is kept.
                If Not _iX = Integer.MinValue Then
                    Me._pointRelative = e.ChartGraphics.GetRelativePoint(New PointF(CSng(_iX), e.ChartGraphics.GetAbsolutePoint(_pointRelative).Y))
                End If

                If Not _iY = Integer.MinValue Then
                    Me._pointRelative = e.ChartGraphics.GetRelativePoint(New PointF(e.ChartGraphics.GetAbsolutePoint(_pointRelative).X, CSng(_iY)))
                End If
                ' Reading back through _pointRelative makes the pixel position follow the current
                ' size of the plot.
                _iX = e.ChartGraphics.GetAbsolutePoint(Me._pointRelative).X
                _iY = e.ChartGraphics.GetAbsolutePoint(Me._pointRelative).Y
                ' A nonzero size means the mouse changed the rectangle in pixels, so that change
                ' is saved as the new relative rectangle; otherwise the stored relative one is
                ' used.
                If Not (_rectZoom.Width = 0 And _rectZoom.Height = 0) Then
                    _rectZoomRelative = e.ChartGraphics.GetRelativeRectangle(_rectZoom)
                End If
                If Not (_rectZoomInfoAbsolute.Width = 0 And _rectZoomInfoAbsolute.Height = 0) Then
                    _rectZoomInfoRelative = e.ChartGraphics.GetRelativeRectangle(_rectZoomInfoAbsolute)
                End If
                _rectZoom = e.ChartGraphics.GetAbsoluteRectangle(_rectZoomRelative)
                ' The clamp acts on the pixel values after the relative point was saved, so it
                ' limits where lines are drawn and which points count as selected, and it is
                ' applied again on every paint.
                Me.SetLimits(rectFInner, _iX, _iY) 'checks so that x and y is within the innerplot-rectangle             
                ' Each quadrant's share is its pixel area over the inner plot's area: with a
                ' 400×300 plot at (50, 20) and the crossing at (250, 170), the First quadrant is
                ' 200×150 and shows "25.00% of total area".
                areaX = rectFInner.Height * rectFInner.Width
                areaTotal = ((rectFInner.Width + rectFInner.X) - _iX) * (_iY - rectFInner.Y)
                areaPercent = areaTotal / areaX
                areaString = areaPercent.ToString("##0.00%")
                areaString += " of total area"
                coordPoint = New PointF(CSng((_iX - rectFInner.X) / 2 + rectFInner.X), CSng((_iY - rectFInner.Y) / 2 + rectFInner.Y))
                p = coordPoint
                p.X -= e.ChartGraphics.MeasureString(areaString, Font).Width / 2
                p.Y -= e.ChartGraphics.MeasureString(areaString, Font).Height / 2
                ' The text is centered in the quadrant's rectangle by sf and cut with an ellipsis
                ' when it doesn't fit.
                e.ChartGraphics.DrawString(areaString, Font, Brushes.Black, GetAreaRectangle(Area.First, e.ChartGraphics), sf)
                areaTotal = (_iY - rectFInner.Y) * (_iX - rectFInner.X)
                areaPercent = areaTotal / areaX
                areaString = areaPercent.ToString("##0.00%")
                areaString += " of total area"
                coordPoint = New PointF(CSng((_iX - rectFInner.X) / 2 + rectFInner.X), CSng((rectFInner.Height + rectFInner.Y - _iY) / 2 + _iY))
                p = coordPoint
                p.X -= e.ChartGraphics.MeasureString(areaString, Font).Width / 2
                p.Y -= e.ChartGraphics.MeasureString(areaString, Font).Height / 2
                e.ChartGraphics.DrawString(areaString, Font, Brushes.Black, GetAreaRectangle(Area.Second, e.ChartGraphics), sf)
                areaTotal = (rectFInner.Y + rectFInner.Height - _iY) * (_iX - rectFInner.X)
                areaPercent = areaTotal / areaX
                areaString = areaPercent.ToString("##0.00%")
                areaString += " of total area"
                coordPoint = New PointF(CSng((rectFInner.X + rectFInner.Width - _iX) / 2 + _iX), CSng((_iY - rectFInner.Y) / 2 + rectFInner.Y))
                p = coordPoint
                p.X -= e.ChartGraphics.MeasureString(areaString, Font).Width / 2
                p.Y -= e.ChartGraphics.MeasureString(areaString, Font).Height / 2
                e.ChartGraphics.DrawString(areaString, Font, Brushes.Black, GetAreaRectangle(Area.Third, e.ChartGraphics), sf)
                areaTotal = (rectFInner.X + rectFInner.Width - _iX) * (rectFInner.Y + rectFInner.Height - _iY)
                areaPercent = areaTotal / areaX
                areaString = areaPercent.ToString("##0.00%")
                areaString += " of total area"
                ' Labels are reset and set here, so only points in the selected area carry member
                ' names.
                Call SetDatapointLabels(False, e.ChartGraphics)
                coordPoint = New PointF(CSng((rectFInner.X + rectFInner.Width - _iX) / 2 + _iX), CSng((rectFInner.Height + rectFInner.Y - _iY) / 2 + _iY))
                p = coordPoint
                p.X -= e.ChartGraphics.MeasureString(areaString, Font).Width / 2
                p.Y -= e.ChartGraphics.MeasureString(areaString, Font).Height / 2
                e.ChartGraphics.DrawString(areaString, Font, Brushes.Black, GetAreaRectangle(Area.Fourth, e.ChartGraphics), sf)
                'Draw the lines
                e.ChartGraphics.DrawLine(New Pen(Color.Black, 1), CSng(_iX), rectFInner.Y, CSng(_iX), rectFInner.Y + rectFInner.Height)
                e.ChartGraphics.DrawLine(New Pen(Color.Black, 1), rectFInner.X, CSng(_iY), rectFInner.X + rectFInner.Width, CSng(_iY))
                ' The rectangle is kept inside the inner plot before drawing: a left or top edge
                ' outside the plot moves onto it, and a right or bottom edge past the plot is
                ' pulled in by shrinking the width or height.
                If _bDrawZoomRectangle Then
                    If _rectZoom.X < rectFInner.X Then
                        _rectZoom.X = rectFInner.X
                    End If
                    If _rectZoom.X + _rectZoom.Width > rectFInner.X + rectFInner.Width Then
                        _rectZoom.Width = rectFInner.X + rectFInner.Width - _rectZoom.X
                    End If
                    If _rectZoom.Y < rectFInner.Y Then
                        _rectZoom.Y = rectFInner.Y
                    End If
                    If _rectZoom.Y + _rectZoom.Height > rectFInner.Y + rectFInner.Height Then
                        _rectZoom.Height = rectFInner.Y + rectFInner.Height - _rectZoom.Y
                    End If
                    ' Filled with ALPHA_VALUE transparency so the points beneath stay visible.
                    e.ChartGraphics.FillRectangle(New SolidBrush(Color.FromArgb(ALPHA_VALUE, _backGroundColorZoomArea)), _rectZoom.X, _rectZoom.Y, _rectZoom.Width, _rectZoom.Height)
                    e.ChartGraphics.DrawRectangle(New Pen(_rectBorderColor, 1), _rectZoom.X, _rectZoom.Y, _rectZoom.Width, _rectZoom.Height)
                End If
                'Draw the zoom info box
                If Not _statArea = Area.None Then
                    sf = New StringFormat
                    areaTitle = GetZoomInfo(e.ChartGraphics)
                    ' Selection snapshot for Isolate and Eliminate, taken after the crossing and
                    ' the zoom rectangle were updated for this paint.
                    _points = Me.GetSelectedDatapoints(e.ChartGraphics)
                    _rectZoomInfoAbsolute = _gr.GetAbsoluteRectangle(_rectZoomInfoRelative)
                    ' The box keeps its relative position, but its size is measured again from the
                    ' text on each paint, plus 10 pixels; the top 22 pixels get a header shading.
                    _rectZoomInfoAbsolute.Height = e.ChartGraphics.MeasureString(areaTitle, Font).Height + 10
                    _rectZoomInfoAbsolute.Width = e.ChartGraphics.MeasureString(areaTitle, Font).Width + 10
                    _rectZoomInfoRelative = e.ChartGraphics.GetRelativeRectangle(_rectZoomInfoAbsolute)

                    e.ChartGraphics.FillRectangle(New SolidBrush(Color.FromArgb(180, Color.White)), _rectZoomInfoAbsolute)
                    e.ChartGraphics.FillRectangle(New SolidBrush(Color.FromArgb(180, Color.LightSteelBlue)), New RectangleF(_rectZoomInfoAbsolute.X, _rectZoomInfoAbsolute.Y, _rectZoomInfoAbsolute.Width, 22))
                    e.ChartGraphics.DrawRectangle(Pens.Black, _rectZoomInfoAbsolute.X, _rectZoomInfoAbsolute.Y, _rectZoomInfoAbsolute.Width, _rectZoomInfoAbsolute.Height)
                    e.ChartGraphics.DrawString(GetZoomInfo(e.ChartGraphics), Font, Brushes.Black, New PointF(CSng(_rectZoomInfoAbsolute.X) + 5, CSng(_rectZoomInfoAbsolute.Y) + 5), sf)
                End If
                ' Setting the markers here means the next paint uses the saved relative values
                ' unless a mouse move sets new pixel ones first.
                _iX = Integer.MinValue
                _iY = Integer.MinValue
                _rectZoom.Width = 0
                _rectZoom.Height = 0
                _rectZoomInfoAbsolute.Width = 0
                _rectZoomInfoAbsolute.Height = 0
            End If


            ' A dirty query, for example one marked by _od_OLAPDataChanged, is shown by tinting
            ' the whole control while the flag stays set.
            If Me._od.DirtyFlag Then
                rectBackGround = New RectangleF(0, 0, CSng(Me.Width), CSng(Me.Height))
                e.ChartGraphics.FillRectangle(New SolidBrush(Color.FromArgb(60, SystemColors.InactiveCaption)), rectBackGround)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Advances the selected area through First, Second, Third, Fourth, ZoomRectangle and back to
    ''' First; None and ZoomInfo stay as they are.
    ''' </summary>
    Private Sub SetStatArea()
        'Sets the area that should be described
        Try
            If _statArea = Area.First Then
                _statArea = Area.Second
            ElseIf _statArea = Area.Second Then
                _statArea = Area.Third
            ElseIf _statArea = Area.Third Then
                _statArea = Area.Fourth
            ElseIf _statArea = Area.Fourth Then
                _statArea = Area.ZoomRectangle
            ElseIf _statArea = Area.ZoomRectangle Then
                _statArea = Area.First
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Sub
    ''' <summary>
    ''' On a left single click, a hit on a point of the first series toggles its selection. A new
    ''' point's marker grows by RECT_HEIGHT (size 5 becomes 13) and MemberSelected is raised;
    ''' clicking the same point again shrinks it back. A click off the points while one is selected
    ''' only clears that selection. Otherwise GetMouseDownPos decides whether a line, the zoom
    ''' rectangle, an edge or the info box is dragged, or, over empty space, a new zoom rectangle
    ''' starts. A right click shows the context menu, and every press raises
    ''' OLAPDataConsumerSelected.
    ''' </summary>
    Private Sub PerspectiveChart_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        'Handles the mouse click
        Dim hitTestRes As HitTestResult
        Dim p As Point
        Dim dp As OLAPDataPoint
        Try
            RaiseEvent OLAPDataConsumerSelected(Me, New OLAPDataConsumerEventArgs(Me.Parent, Me))
            If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
                _iXMouseDown = e.X
                _iYMouseDown = e.Y
                hitTestRes = HitTest(e.X, e.Y)
                If Not Me.Series.Count = 0 Then
                    If hitTestRes.PointIndex >= 0 And hitTestRes.Series Is Me.Series(0) Then

                        ' A different point was selected before, so its marker shrinks back first.
                        If Not _dpSel Is Nothing AndAlso _dpSel IsNot Me.Series(0).Points(hitTestRes.PointIndex) Then
                            dp = _dpSel
                            dp.MarkerSize -= RECT_HEIGHT
                        End If
                        If _dpSel IsNot Me.Series(0).Points(hitTestRes.PointIndex) Then
                            _dpSel = Me.Series(0).Points(hitTestRes.PointIndex)
                            RaiseEvent MemberSelected(Me, New MemberSelectedEventArgs("Measures", String.Empty, _dpSel.Label, _dpSel.UniqueName))
                            dp = _dpSel
                            dp.MarkerSize += RECT_HEIGHT
                        Else
                            dp = _dpSel
                            dp.MarkerSize -= RECT_HEIGHT
                            _dpSel = Nothing
                        End If
                        Exit Sub

                    ElseIf Not _dpSel Is Nothing Then
                        dp = _dpSel
                        dp.MarkerSize -= RECT_HEIGHT
                        _dpSel = Nothing
                        Exit Sub

                    End If
                End If
                ' The pixel copies are rebuilt from the relative values because PostPaint zeroed
                ' their sizes.
                _rectZoom = _gr.GetAbsoluteRectangle(_rectZoomRelative)
                _rectZoomInfoAbsolute = _gr.GetAbsoluteRectangle(_rectZoomInfoRelative)
                _enmMouseDownPos = GetMouseDownPos(e.X, e.Y)
                If _enmMouseDownPos = MouseDownPos.ZoomInfo Then
                    ' Grab offset: pressing at (120, 90) on a box whose corner is at (100, 80)
                    ' stores (20, 10), and MouseMove keeps the corner 20 and 10 pixels from the
                    ' cursor.
                    _iXDiff = e.X - _rectZoomInfoAbsolute.X
                    _iYDiff = e.Y - _rectZoomInfoAbsolute.Y
                ElseIf _enmMouseDownPos = MouseDownPos.ZoomRectangleIn Then
                    _iXDiff = e.X - _rectZoom.X
                    _iYDiff = e.Y - _rectZoom.Y
                ElseIf _enmMouseDownPos = MouseDownPos.None Then
                    ' Starts a new rectangle at the press point; clearing the relative rectangle
                    ' stops the next paint from restoring the old one.
                    _bDrawZoomRectangle = True
                    _iXMouseDown = e.X
                    _iYMouseDown = e.Y
                    _rectZoom = New RectangleF
                    _rectZoomRelative = New RectangleF
                End If
                Invalidate()
            ElseIf e.Button = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then
                If _ctxMenu Is Nothing Then
                    _ctxMenu = ControlHelper.GetContextMenu(Me)
                Else
                    ' After the first right click, the last two menu items are removed each time
                    ' before BeforeContextMenuIsShown is raised again.
                    _ctxMenu.MenuItems.RemoveAt(_ctxMenu.MenuItems.Count - 1)
                    _ctxMenu.MenuItems.RemoveAt(_ctxMenu.MenuItems.Count - 1)
                End If
                RaiseEvent BeforeContextMenuIsShown(Me, New CustomMenuItemEventArgs(_ctxMenu))
                _ctxMenu.Show(Me, New Point(e.X, e.Y))
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' A point counts as selected when its pixel position lies inside the rectangle of the current
    ''' area. Each value goes through GetPositionFromAxis, which gives a position relative to the
    ''' chart, and then into pixels, so the result depends on the same gr that drew the chart. With
    ''' area None the rectangle is empty and so is the list.
    ''' </summary>
    Private Function GetSelectedDatapoints(ByVal gr As ChartGraphics) As ArrayList
        'Returns an ArrayList containing the selected datapoints
        Dim absPoint As PointF
        Dim o As OLAPDataPoint
        Dim da As ArrayList
        Dim dal As ArrayList
        Dim x As Double
        Dim y As Double
        Dim rect As RectangleF
        Dim lp As PointF
        Try
            dal = New ArrayList
            If Not Me.Series.Count = 0 Then
                For Each o In Me.Series(0).Points
                    y = gr.GetPositionFromAxis("Default", AxisName.Y, o.GetValueY(0))
                    x = gr.GetPositionFromAxis("Default", AxisName.X, o.XValue)
                    absPoint = gr.GetAbsolutePoint(New PointF(CSng(x), CSng(y)))
                    rect = GetAreaRectangle(_statArea, gr)
                    If rect.Contains(absPoint.X, absPoint.Y) Then
                        dal.Add(o)
                    End If
                Next
            End If
            da = dal
            Return da
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Function
    ''' <summary>
    ''' Ends a press by raising ZoomRectangleMoved for any zoom drag and for a left click that
    ''' started over nothing grabbable, then clearing the drag state. A click that didn't move,
    ''' missed every data point and isn't inside the zoom rectangle hides the rectangle. The pixel
    ''' fields go back to their markers so the repaint uses the relative values.
    ''' </summary>
    Private Sub PerspectiveChart_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseUp
        'Handles mouse event
        Try
            'Fire an event if a zoomrectangle has been
            'dragged and dropped in a new location
            Select Case _enmMouseDownPos
                Case MouseDownPos.ZoomRectangleRight, MouseDownPos.ZoomRectangleLeft, MouseDownPos.ZoomRectangleTop, MouseDownPos.ZoomRectangleBottom, MouseDownPos.ZoomRectangleUpperleftCorner, MouseDownPos.ZoomRectangleLowerLeftCorner, MouseDownPos.ZoomRectangleUpperRightCorner, MouseDownPos.ZoomRectangleLowerRightCorner, MouseDownPos.ZoomRectangleIn
                    RaiseEvent ZoomRectangleMoved(Me, New EventArgs)
                Case MouseDownPos.None
                    If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
                        RaiseEvent ZoomRectangleMoved(Me, New EventArgs)
                    End If
            End Select
            _enmMouseDownPos = MouseDownPos.None
            Cursor = Cursors.Default
            If _iXMouseDown = e.X And _iYMouseDown = e.Y And (Not DatapointHit(_iXMouseDown, _iYMouseDown)) And Not GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.ZoomRectangleIn Then
                _bDrawZoomRectangle = False
            End If
            _iX = Integer.MinValue
            _iY = Integer.MinValue
            _rectZoom.Width = 0
            _rectZoom.Height = 0
            _rectZoomInfoAbsolute.Width = 0
            _rectZoomInfoAbsolute.Height = 0
            Invalidate()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Setting True runs AddCorrelation, after which the getter can still read False if no fit
    ''' could be made; setting False removes the line.
    ''' </summary>
    Public Property CorrelationAdded() As Boolean
        Get
            Return _bCorrelationLineAdded
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                AddCorrelation()
            Else
                RemoveCorrelation()
            End If
        End Set
    End Property
    ''' <summary>
    ''' True when the pixel hits any point of any series, the correlation line included.
    ''' </summary>
    Private Function DatapointHit(ByVal x As Double, ByVal y As Double) As Boolean
        Dim b As Boolean = False
        Dim hitTestRes As HitTestResult
        Try
            hitTestRes = HitTest(CInt(x), CInt(y))
            If Not Me.Series.Count = 0 AndAlso hitTestRes.PointIndex >= 0 Then
                b = True
            End If
            Return b
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' A dirty query is refetched first, so changes wait for the next mouse movement. With no
    ''' button held, the cursor shape shows what a press would grab. During a drag the grabbed
    ''' coordinates change in pixels, and Invalidate lets PostPaint save them as relative values.
    ''' Errors here are rethrown rather than passed to ClientHelper.
    ''' </summary>
    Private Sub PerspectiveChart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        'Handles mousemovement
        Dim x As Double
        Dim y As Double
        Try

            If Me._od.DirtyFlag Then
                Me.GetOLAPData()
            End If
            x = CType(e, System.Windows.Forms.MouseEventArgs).X
            y = CType(e, MouseEventArgs).Y
            ' The pixel copies are rebuilt from the relative values because PostPaint zeroed their
            ' sizes.
            _rectZoom = _gr.GetAbsoluteRectangle(_rectZoomRelative)
            _rectZoomInfoAbsolute = _gr.GetAbsoluteRectangle(_rectZoomInfoRelative)
            If e.Button = Windows.Forms.MouseButtons.None Then
                If GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.Both Then
                    Me.Cursor = Cursors.SizeAll
                ElseIf GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.VerticalLine Then
                    Me.Cursor = Cursors.SizeWE
                ElseIf GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.HorizontalLine Then
                    Me.Cursor = Cursors.SizeNS
                ElseIf GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.ZoomRectangleUpperleftCorner Then
                    Me.Cursor = Cursors.SizeNWSE
                ElseIf GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.ZoomRectangleLowerRightCorner Then
                    Me.Cursor = Cursors.SizeNWSE
                ElseIf GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.ZoomRectangleLowerLeftCorner Then
                    Me.Cursor = Cursors.SizeNESW
                ElseIf GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.ZoomRectangleUpperRightCorner Then
                    Me.Cursor = Cursors.SizeNESW
                ElseIf GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.ZoomRectangleRight Then
                    Me.Cursor = Cursors.SizeWE
                ElseIf GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.ZoomRectangleLeft Then
                    Me.Cursor = Cursors.SizeWE
                ElseIf GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.ZoomRectangleBottom Then
                    Me.Cursor = Cursors.SizeNS
                ElseIf GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.ZoomRectangleTop Then
                    Me.Cursor = Cursors.SizeNS
                ElseIf GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.ZoomInfo Then
                    Me.Cursor = Cursors.Hand
                ElseIf GetMouseDownPos(CType(e, MouseEventArgs).X, CType(e, MouseEventArgs).Y) = MouseDownPos.ZoomRectangleIn Then
                    Me.Cursor = Cursors.Hand
                Else
                    Me.Cursor = Cursors.Default
                End If
            End If
            Select Case _enmMouseDownPos
                Case MouseDownPos.HorizontalLine
                    ' Line drags set only the pixel coordinate; PostPaint clamps it into the inner
                    ' plot.
                    _iY = y
                Case MouseDownPos.VerticalLine
                    _iX = x
                Case MouseDownPos.Both
                    _iX = x
                    _iY = y
                ' Corner and edge drags keep the opposite sides fixed: dragging the left edge of a
                ' rectangle at X 100 with width 200 to x = 80 gives X 80 and width 220, so the
                ' right edge stays at 300.
                Case MouseDownPos.ZoomRectangleLowerLeftCorner
                    _rectZoom.Width += _rectZoom.X - x
                    _rectZoom.X = CSng(x)
                    _rectZoom.Height = _rectZoom.Height + (y - (_rectZoom.Y + _rectZoom.Height))
                Case MouseDownPos.ZoomRectangleUpperleftCorner
                    _rectZoom.Width += _rectZoom.X - x
                    _rectZoom.X = CSng(x)
                    _rectZoom.Height += _rectZoom.Y - y
                    _rectZoom.Y = CSng(y)
                Case MouseDownPos.ZoomRectangleLowerRightCorner
                    _rectZoom.Width += (x - (_rectZoom.X + _rectZoom.Width))
                    _rectZoom.Height += (y - (_rectZoom.Y + _rectZoom.Height))
                Case MouseDownPos.ZoomRectangleUpperRightCorner
                    _rectZoom.Height += (_rectZoom.Y - y)
                    _rectZoom.Y = CSng(y)
                    _rectZoom.Width += (x - (_rectZoom.X + _rectZoom.Width))
                Case MouseDownPos.ZoomRectangleRight
                    _rectZoom.Width += x - (_rectZoom.X + _rectZoom.Width)
                Case MouseDownPos.ZoomRectangleLeft
                    _rectZoom.Width += (_rectZoom.X - x)
                    _rectZoom.X = CSng(x)
                Case MouseDownPos.ZoomRectangleTop
                    _rectZoom.Height += _rectZoom.Y - y
                    _rectZoom.Y = CSng(y)
                Case MouseDownPos.ZoomRectangleBottom
                    _rectZoom.Height += y - (_rectZoom.Y + _rectZoom.Height)
                Case MouseDownPos.ZoomRectangleIn
                    ' The whole rectangle follows the grab offset, but on each axis only while it
                    ' stays inside the inner plot on that axis; otherwise that coordinate keeps
                    ' its last value.
                    If Not x - _iXDiff < _rectFInnerplot.X And Not x - _iXDiff > (_rectFInnerplot.X + _rectFInnerplot.Width) - _rectZoom.Width Then
                        _rectZoom.X = CSng(x - _iXDiff)
                    End If
                    If Not y - _iYDiff < _rectFInnerplot.Y And Not y - _iYDiff > (_rectFInnerplot.Y + _rectFInnerplot.Height) - _rectZoom.Height Then
                        _rectZoom.Y = CSng(y - _iYDiff)
                    End If
                Case MouseDownPos.ZoomInfo
                    ' The info box follows the grab offset but stays at least 2 pixels inside the
                    ' control on every side.
                    _rectZoomInfoAbsolute.X = CSng(x - Me._iXDiff)
                    _rectZoomInfoAbsolute.Y = CSng(y - Me._iYDiff)
                    If _rectZoomInfoAbsolute.X + _rectZoomInfoAbsolute.Width > Me.Width Then
                        _rectZoomInfoAbsolute.X = Me.Width - _rectZoomInfoAbsolute.Width - 2
                    End If
                    If _rectZoomInfoAbsolute.Y + _rectZoomInfoAbsolute.Height > Me.Height Then
                        _rectZoomInfoAbsolute.Y = Me.Height - _rectZoomInfoAbsolute.Height - 2
                    End If
                    If _rectZoomInfoAbsolute.X < 2 Then
                        _rectZoomInfoAbsolute.X = 2
                    End If
                    If _rectZoomInfoAbsolute.Y < 2 Then
                        _rectZoomInfoAbsolute.Y = 2
                    End If
            End Select
            ' For a new rectangle, the press point and the cursor give opposite corners in any
            ' direction. When the cursor is level with the press point on an axis, no branch
            ' matches and the rectangle keeps its last value. The top-left corner is kept inside
            ' the inner plot, and width and height are at least 2 pixels.
            If CType(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Left And _enmMouseDownPos = MouseDownPos.None Then
                If x > _iXMouseDown And y > _iYMouseDown Then
                    _rectZoom.X = _iXMouseDown
                    _rectZoom.Y = _iYMouseDown
                    _rectZoom.Height = CSng(y - _iYMouseDown)
                    _rectZoom.Width = CSng(x - _iXMouseDown)
                ElseIf x < _iXMouseDown And y < _iYMouseDown Then
                    _rectZoom.X = CSng(x)
                    _rectZoom.Y = CSng(y)
                    _rectZoom.Height = CSng(_iYMouseDown - y)
                    _rectZoom.Width = CSng(_iXMouseDown - x)
                ElseIf x > _iXMouseDown And y < _iYMouseDown Then
                    _rectZoom.X = _iXMouseDown
                    _rectZoom.Y = CSng(y)
                    _rectZoom.Height = CSng(_iYMouseDown - y)
                    _rectZoom.Width = CSng(x - _iXMouseDown)
                ElseIf x < _iXMouseDown And y > _iYMouseDown Then
                    _rectZoom.X = CSng(x)
                    _rectZoom.Y = _iYMouseDown
                    _rectZoom.Height = CSng(y - _iYMouseDown)
                    _rectZoom.Width = CSng(_iXMouseDown - x)
                End If
                If _rectZoom.X < _rectFInnerplot.X Then
                    _rectZoom.X = _rectFInnerplot.X
                End If
                If _rectZoom.Y < _rectFInnerplot.Y Then
                    _rectZoom.Y = _rectFInnerplot.Y
                End If
                If _rectZoom.Width < 2 Then
                    _rectZoom.Width = 2
                End If
                If _rectZoom.Height < 2 Then
                    _rectZoom.Height = 2
                End If
            End If
            Invalidate()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Sub
    ''' <summary>
    ''' Only sets the flag; TransposeChart also refetches.
    ''' </summary>
    Public Property Transposed() As Boolean
        Get
            Return _bChartTransposed
        End Get
        Set(ByVal Value As Boolean)
            _bChartTransposed = Value
        End Set
    End Property

    ''' <summary>
    ''' The zoom rectangle, info box and crossing are exposed in chart-relative coordinates, so they
    ''' can be saved and restored whatever the control's size; the setters take effect on the next
    ''' paint.
    ''' </summary>
    Public Property RectZoomX() As Double
        Get
            Return _rectZoomRelative.X
        End Get
        Set(ByVal Value As Double)
            _rectZoomRelative.X = CSng(Value)
        End Set
    End Property
    Public Property RectZoomY() As Double
        Get
            Return _rectZoomRelative.Y
        End Get
        Set(ByVal Value As Double)
            _rectZoomRelative.Y = CSng(Value)
        End Set
    End Property
    Public Property RectZoomHeight() As Double
        Get
            Return _rectZoomRelative.Height
        End Get
        Set(ByVal Value As Double)
            _rectZoomRelative.Height = CSng(Value)
        End Set
    End Property
    Public Property RectZoomWidth() As Double
        Get
            Return _rectZoomRelative.Width
        End Get
        Set(ByVal Value As Double)
            _rectZoomRelative.Width = CSng(Value)
        End Set
    End Property
    Public Property RectZoomInfoX() As Double
        Get
            Return _rectZoomInfoRelative.X
        End Get
        Set(ByVal Value As Double)
            _rectZoomInfoRelative.X = CSng(Value)
        End Set
    End Property
    Public Property RectZoomInfoY() As Double
        Get
            Return _rectZoomInfoRelative.Y
        End Get
        Set(ByVal Value As Double)
            _rectZoomInfoRelative.Y = CSng(Value)
        End Set
    End Property
    Public Property RectZoomInfoHeight() As Double
        Get
            Return _rectZoomInfoRelative.Height
        End Get
        Set(ByVal Value As Double)
            _rectZoomInfoRelative.Height = CSng(Value)
        End Set
    End Property
    Public Property RectZoomInfoWidth() As Double
        Get
            Return _rectZoomInfoRelative.Width
        End Get
        Set(ByVal Value As Double)
            _rectZoomInfoRelative.Width = CSng(Value)
        End Set
    End Property
    Public Property PointRelativeX() As Double
        Get
            Return _pointRelative.X
        End Get
        Set(ByVal Value As Double)
            _pointRelative.X = CSng(Value)
        End Set
    End Property
    Public Property PointRelativeY() As Double
        Get
            Return _pointRelative.Y
        End Get
        Set(ByVal Value As Double)
            _pointRelative.Y = CSng(Value)
        End Set
    End Property
    ''' <summary>
    ''' Pixel position of the crossing, which holds Integer.MinValue between paints. Setting X and Y
    ''' both to 0 recenters the crossing on the next paint, and any other value replaces that
    ''' coordinate then.
    ''' </summary>
    Public Property X() As Double
        Get
            Return _iX
        End Get
        Set(ByVal Value As Double)
            _iX = Value
        End Set
    End Property
    Public Property Y() As Double
        Get
            Return _iY
        End Get
        Set(ByVal Value As Double)
            _iY = Value
        End Set
    End Property

    ''' <summary>
    ''' List created by Initialize; Reset replaces it with a new empty one.
    ''' </summary>
    Public Function LinkedReports() As System.Collections.ArrayList
        Return _linkedReports
    End Function

    Public Property DataFetched() As Boolean
        Get
            Return _bDataFetched
        End Get
        Set(ByVal value As Boolean)
            _bDataFetched = value
        End Set
    End Property
    ''' <summary>
    ''' Tooltip for a hit point: the member name at the same position index on axis 0 of CellSet,
    ''' then the point's Y and X values. For the two-point correlation series the index still
    ''' addresses axis 0, and a, b and the coefficient are appended.
    ''' </summary>
    Private Sub PerspectiveChart_GetToolTipText(ByVal sender As Object, ByVal e As Dundas.Charting.WinControl.ToolTipEventArgs) Handles MyBase.GetToolTipText
        'Makes the tooltip to display the value at given datapoint
        Dim s As String
        Dim filterString As String
        Dim uName As String
        Try
            If e.HitTestResult.PointIndex >= 0 And Not e.HitTestResult.Series Is Nothing Then
                s = CellSet.Axes(0).Positions(e.HitTestResult.PointIndex).Members(0).Caption
                uName = CellSet.Axes(0).Positions(e.HitTestResult.PointIndex).Members(0).UniqueName
                filterString = "Member:" & _od.MemberNameList.GetMemberName(s, uName)
                filterString += ControlChars.CrLf
                filterString += "Y-value: " & CDbl(e.HitTestResult.Series.Points(e.HitTestResult.PointIndex).YValues(0))
                filterString += ControlChars.CrLf
                filterString += "X-value: " & CDbl(e.HitTestResult.Series.Points(e.HitTestResult.PointIndex).XValue)
                If Series.Count = 2 AndAlso (e.HitTestResult.Series Is Series(1) And Not _corr Is Nothing) Then
                    filterString += ControlChars.CrLf
                    filterString += "a: " & _corr.a.ToString
                    filterString += ControlChars.CrLf
                    filterString += "b: " & _corr.b.ToString
                    filterString += ControlChars.CrLf
                    filterString += "Correlation coefficient: " & CStr(_corr.CorrCoefficient)
                End If
                e.Text = filterString
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a copy of the query whose first column dimension holds only the points in the
    ''' selected area, skipping formula members; with no point selected the copy comes back
    ''' unchanged. Unlike Isolate, which works on the last column dimension, this uses index 0. It
    ''' reads _gr, so a paint must have happened first.
    ''' </summary>
    Public Function GetOLAPDataFromSelection() As OLAPData Implements IOLAPDataConsumer.GetOLAPDataFromSelection
        Dim od As OLAPData
        Dim l As ArrayList
        Dim fieldName As String
        Dim hList As String
        Try
            od = _od.GetOLAPDataCopy
            l = GetSelectedDatapoints(_gr)
            If l.Count <> 0 Then
                fieldName = od.DimensionList.GetDimension(0, DimensionContainer.DimensionType.Col).Dimension
                hList = od.DimensionList.GetDimension(0, DimensionContainer.DimensionType.Col).Hierarchy
                od.ClearDimension(fieldName, hList)
                For Each m As OLAPDataPoint In l
                    If Not od.FormulaList.ExistsByUniqueName(m.UniqueName) Then
                        od.AddSet(fieldName, hList, m.UniqueName, m.UniqueName, OLAPData.DrillAction.DrillDown, m.LevelDepth)
                    End If
                Next
            End If
            Return od
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Function
    ''' <summary>
    ''' The control itself stands for the selection.
    ''' </summary>
    Public ReadOnly Property SelectedItem() As Object Implements IOLAPDataConsumer.SelectedItem
        Get
            Return Me
        End Get
    End Property
    ''' <summary>
    ''' Marks the query dirty once and repaints, so PostPaint shows the tint; the fetch itself waits
    ''' for MouseMove.
    ''' </summary>
    Private Sub _od_OLAPDataChanged(ByVal sender As Object, ByVal e As OLAPDataChangedEventArgs) Handles _od.OLAPDataChanged
        Try
            If Not _od.DirtyFlag Then
                _od.DirtyFlag = True
                Refresh()
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the information label centered in the control; any exception here is ignored.
    ''' </summary>
    Private Sub PerspectiveChart_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Try
            _info.Left = CInt((Me.Width - _info.Width) / 2)
            _info.Top = CInt((Me.Height - _info.Height) / 2)
        Catch ex As Exception
        End Try

    End Sub
End Class
End Namespace
