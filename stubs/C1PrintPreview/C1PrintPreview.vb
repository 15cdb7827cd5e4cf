' Stand-in for the ComponentOne C1PrintPreview library, written from how this program calls it.
' Shows the pages of a System.Drawing.Printing.PrintDocument. The pages are drawn into bitmaps
' by raising the document's BeginPrint/QueryPageSettings/PrintPage/EndPrint steps directly
' (Mono's own preview controller refuses to run when no printer is installed).

Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace C1.Win.C1PrintPreview

    Public Class C1PrintPreview
        Inherits UserControl
        Implements ISupportInitialize

        Private ReadOnly _toolBar As New PreviewToolBar With {.Dock = DockStyle.Top, .Appearance = ToolBarAppearance.Flat, .ShowToolTips = True}
        Private ReadOnly _statusBar As New PreviewStatusBar With {.Dock = DockStyle.Bottom}
        Private ReadOnly _nav As New NavigationBar With {.Dock = DockStyle.Left, .Width = 160}
        Private ReadOnly _splitter As New System.Windows.Forms.Splitter With {.Dock = DockStyle.Left}
        Private ReadOnly _view As New PageView With {.Dock = DockStyle.Fill}
        Private ReadOnly _thumbImages As New ImageList With {.ImageSize = New Size(64, 90), .ColorDepth = ColorDepth.Depth24Bit}
        Private _doc As PrintDocument
        Private _mouseMode As ToolBarButtonActionEnum = ToolBarButtonActionEnum.MouseHand

        Public Sub New()
            Controls.Add(_view)
            Controls.Add(_splitter)
            Controls.Add(_nav)
            Controls.Add(_statusBar)
            Controls.Add(_toolBar)
            _nav.ThumbnailsView.LargeImageList = _thumbImages
            _nav.ThumbnailsView.MultiSelect = False
            AddHandler _nav.ThumbnailsView.SelectedIndexChanged, AddressOf ThumbnailSelected
            AddHandler _toolBar.ButtonClick, AddressOf ToolBarButtonClick
            AddHandler _view.PageChanged, Sub() ShowStatus()
            AddHandler _view.MouseClick, AddressOf PageClicked
        End Sub

        ''' <summary>The document to preview; setting it lays out its pages.</summary>
        Public Property Document As PrintDocument
            Get
                Return _doc
            End Get
            Set(value As PrintDocument)
                _doc = value
                Reflow()
            End Set
        End Property

        ''' <summary>"color:..;landscape:..;margins:l,t,r,b;papersize:w,h,..": read only where the printer settings cannot give the page (see PaperOf).</summary>
        Public Property C1DPageSettings As String

        Public ReadOnly Property NavigationBar As NavigationBar
            Get
                Return _nav
            End Get
        End Property

        Public ReadOnly Property Splitter As System.Windows.Forms.Splitter
            Get
                Return _splitter
            End Get
        End Property

        Public ReadOnly Property StatusBar As PreviewStatusBar
            Get
                Return _statusBar
            End Get
        End Property

        Public ReadOnly Property ToolBar As PreviewToolBar
            Get
                Return _toolBar
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>Buttons without pictures show their tool tip as text; actions a PrintDocument cannot offer are disabled.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            For Each b As ToolBarButton In _toolBar.Buttons
                Dim pb As PreviewToolBarButton = TryCast(b, PreviewToolBarButton)
                If pb Is Nothing OrElse pb.Style = ToolBarButtonStyle.Separator Then Continue For
                If _toolBar.ImageList Is Nothing AndAlso String.IsNullOrEmpty(pb.Text) Then pb.Text = pb.ToolTipText
                Select Case pb.Action
                    Case ToolBarButtonActionEnum.FileOpen, ToolBarButtonActionEnum.FileSave, ToolBarButtonActionEnum.Stop, ToolBarButtonActionEnum.FindText,
                         ToolBarButtonActionEnum.HistoryPrev, ToolBarButtonActionEnum.HistoryNext, ToolBarButtonActionEnum.HelpShow
                        pb.Enabled = False
                    Case ToolBarButtonActionEnum.ShowNavigationBar
                        pb.Pushed = _nav.Visible
                    Case ToolBarButtonActionEnum.MouseHand, ToolBarButtonActionEnum.MouseZoom, ToolBarButtonActionEnum.MouseZoomOut, ToolBarButtonActionEnum.MouseSelect
                        pb.Pushed = pb.Action = _mouseMode
                End Select
            Next
        End Sub

        ''' <summary>Draws all pages of the document again.</summary>
        Private Sub Reflow()
            Dim pages As New List(Of Bitmap)
            Try
                If _doc IsNot Nothing Then Render(_doc, pages)
            Catch ex As TargetInvocationException
                _statusBar.Text = ex.InnerException.Message
            Catch ex As Exception
                _statusBar.Text = ex.Message
            End Try
            _view.SetPages(pages)
            _thumbImages.Images.Clear()
            _nav.ThumbnailsView.Items.Clear()
            For i As Integer = 0 To pages.Count - 1
                Dim thumb As New Bitmap(pages(i), _thumbImages.ImageSize)
                Using g As Graphics = Graphics.FromImage(thumb)
                    g.DrawRectangle(Pens.Gray, 0, 0, thumb.Width - 1, thumb.Height - 1)
                End Using
                _thumbImages.Images.Add(thumb)
                _nav.ThumbnailsView.Items.Add((i + 1).ToString(CultureInfo.CurrentCulture), i)
            Next
            If pages.Count > 0 Then ShowStatus()
        End Sub

        Private Sub Render(doc As PrintDocument, pages As List(Of Bitmap))
            Dim started As New PrintEventArgs()
            Raise(doc, "OnBeginPrint", started)
            If started.Cancel Then Return
            Try
                Dim more As Boolean = True
                Do While more
                    Dim q As New QueryPageSettingsEventArgs(CType(doc.DefaultPageSettings.Clone(), PageSettings))
                    Raise(doc, "OnQueryPageSettings", q)
                    Dim ps As PageSettings = q.PageSettings
                    Dim m As Margins = Nothing
                    Dim paper As Size = PaperOf(ps, m)
                    Dim page As New Bitmap(paper.Width, paper.Height)
                    page.SetResolution(100, 100)
                    Using g As Graphics = Graphics.FromImage(page)
                        g.Clear(Color.White)
                        Dim e As New PrintPageEventArgs(g, New Rectangle(m.Left, m.Top, paper.Width - m.Left - m.Right, paper.Height - m.Top - m.Bottom), New Rectangle(Point.Empty, paper), ps)
                        Raise(doc, "OnPrintPage", e)
                        If e.Cancel Then Exit Do
                        more = e.HasMorePages
                    End Using
                    pages.Add(page)
                Loop
            Finally
                Raise(doc, "OnEndPrint", New PrintEventArgs())
            End Try
        End Sub

        ''' <summary>Calls one of the document's protected print steps (which raises its event).</summary>
        Private Shared Sub Raise(doc As PrintDocument, stepName As String, e As EventArgs)
            GetType(PrintDocument).GetMethod(stepName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(doc, New Object() {e})
        End Sub

        ''' <summary>
        ''' Paper size (1/100 inch, turned for landscape) and margins of a page. Where the printer
        ''' settings cannot answer (Mono with no printer installed) they come from C1DPageSettings,
        ''' else portrait Letter with 1 inch margins.
        ''' </summary>
        Private Function PaperOf(ps As PageSettings, ByRef margins As Margins) As Size
            Dim paper As Size, landscape As Boolean
            Try
                paper = New Size(ps.PaperSize.Width, ps.PaperSize.Height)
                landscape = ps.Landscape
                margins = ps.Margins
            Catch ex As InvalidPrinterException
                Dim text As String = If(C1DPageSettings, "")
                Dim m As Match = Regex.Match(text, "papersize:(\d+),(\d+)")
                paper = If(m.Success, New Size(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value)), New Size(850, 1100))
                landscape = text.Contains("landscape:True")
                m = Regex.Match(text, "margins:(\d+),(\d+),(\d+),(\d+)")
                margins = If(m.Success, New Margins(CInt(m.Groups(1).Value), CInt(m.Groups(3).Value), CInt(m.Groups(2).Value), CInt(m.Groups(4).Value)), New Margins(100, 100, 100, 100))
            End Try
            Return If(landscape, New Size(paper.Height, paper.Width), paper)
        End Function

        Private Sub ShowStatus()
            _statusBar.Text = String.Format(CultureInfo.CurrentCulture, "Page {0} of {1}", _view.StartPage + 1, _view.PageCount)
        End Sub

        Private Sub ThumbnailSelected(sender As Object, e As EventArgs)
            If _nav.ThumbnailsView.SelectedIndices.Count > 0 Then _view.StartPage = _nav.ThumbnailsView.SelectedIndices(0)
        End Sub

        Private Sub PageClicked(sender As Object, e As MouseEventArgs)
            If _mouseMode = ToolBarButtonActionEnum.MouseZoom Then _view.Zoom *= 1.25
            If _mouseMode = ToolBarButtonActionEnum.MouseZoomOut Then _view.Zoom /= 1.25
        End Sub

        Private Sub ToolBarButtonClick(sender As Object, e As ToolBarButtonClickEventArgs)
            Dim b As PreviewToolBarButton = TryCast(e.Button, PreviewToolBarButton)
            If b Is Nothing Then Return
            Try
                Select Case b.Action
                    Case ToolBarButtonActionEnum.FilePrint
                        If _doc IsNot Nothing Then
                            Using dlg As New PrintDialog With {.Document = _doc}
                                If dlg.ShowDialog(Me) = DialogResult.OK Then _doc.Print()
                            End Using
                        End If
                    Case ToolBarButtonActionEnum.FilePageSetup
                        If _doc IsNot Nothing Then
                            Using dlg As New PageSetupDialog With {.Document = _doc}
                                If dlg.ShowDialog(Me) = DialogResult.OK Then Reflow()
                            End Using
                        End If
                    Case ToolBarButtonActionEnum.FileReflow : Reflow()
                    Case ToolBarButtonActionEnum.ShowNavigationBar
                        _nav.Visible = Not _nav.Visible
                        _splitter.Visible = _nav.Visible
                        b.Pushed = _nav.Visible
                    Case ToolBarButtonActionEnum.MouseHand, ToolBarButtonActionEnum.MouseZoom, ToolBarButtonActionEnum.MouseZoomOut, ToolBarButtonActionEnum.MouseSelect
                        _mouseMode = b.Action
                        For Each other As ToolBarButton In _toolBar.Buttons
                            Dim ob As PreviewToolBarButton = TryCast(other, PreviewToolBarButton)
                            If ob IsNot Nothing AndAlso ob.Action >= ToolBarButtonActionEnum.MouseHand AndAlso ob.Action <= ToolBarButtonActionEnum.MouseSelect Then ob.Pushed = ob.Action = _mouseMode
                        Next
                    Case ToolBarButtonActionEnum.GoFirst : _view.StartPage = 0
                    Case ToolBarButtonActionEnum.GoPrev : _view.StartPage -= _view.PagesShown
                    Case ToolBarButtonActionEnum.GoNext : _view.StartPage += _view.PagesShown
                    Case ToolBarButtonActionEnum.GoLast : _view.StartPage = _view.PageCount - 1
                    Case ToolBarButtonActionEnum.ZoomIn : _view.Zoom *= 1.25
                    Case ToolBarButtonActionEnum.ZoomOut : _view.Zoom /= 1.25
                    Case ToolBarButtonActionEnum.ViewActualSize : _view.Arrange(1, 1, 1)
                    Case ToolBarButtonActionEnum.ViewFullPage : _view.Arrange(1, 1, 0)
                    Case ToolBarButtonActionEnum.ViewPageWidth : _view.Arrange(1, 1, _view.PageWidthZoom())
                    Case ToolBarButtonActionEnum.ViewTwoPages : _view.Arrange(2, 1, 0)
                    Case ToolBarButtonActionEnum.ViewFourPages : _view.Arrange(2, 2, 0)
                End Select
            Catch ex As Exception
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                _view.SetPages(New List(Of Bitmap))
                _thumbImages.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Draws Columns x Rows pages from StartPage. Zoom 1 is actual size; Zoom 0 fits the
        ''' pages into the view.
        ''' </summary>
        Private Class PageView
            Inherits Panel
            Private _pages As New List(Of Bitmap)
            Private _start, _cols, _rows As Integer
            Private _zoom As Double
            Public Event PageChanged As EventHandler

            Public Sub New()
                _cols = 1 : _rows = 1
                AutoScroll = True
                BackColor = SystemColors.AppWorkspace
                DoubleBuffered = True
                SetStyle(ControlStyles.ResizeRedraw, True)
            End Sub

            Public Sub SetPages(pages As List(Of Bitmap))
                For Each p As Bitmap In _pages
                    p.Dispose()
                Next
                _pages = pages
                _start = 0
                Arrange(_cols, _rows, _zoom)
            End Sub

            Public ReadOnly Property PageCount As Integer
                Get
                    Return _pages.Count
                End Get
            End Property

            Public ReadOnly Property PagesShown As Integer
                Get
                    Return _cols * _rows
                End Get
            End Property

            Public Property StartPage As Integer
                Get
                    Return _start
                End Get
                Set(value As Integer)
                    _start = Math.Max(0, Math.Min(value, _pages.Count - 1))
                    Invalidate()
                    RaiseEvent PageChanged(Me, EventArgs.Empty)
                End Set
            End Property

            Public Property Zoom As Double
                Get
                    Return If(_zoom > 0, _zoom, PixelsPerUnit() / 0.96)
                End Get
                Set(value As Double)
                    Arrange(_cols, _rows, Math.Max(0.05, Math.Min(value, 10)))
                End Set
            End Property

            Public Sub Arrange(cols As Integer, rows As Integer, zoom As Double)
                _cols = cols : _rows = rows : _zoom = zoom
                Dim s As Double = PixelsPerUnit()
                Dim first As Bitmap = If(_pages.Count > 0, _pages(0), Nothing)
                AutoScrollMinSize = If(_zoom > 0 AndAlso first IsNot Nothing, New Size(CInt(first.Width * s * _cols) + 10 * (_cols + 1), CInt(first.Height * s * _rows) + 10 * (_rows + 1)), Size.Empty)
                Invalidate()
            End Sub

            ''' <summary>Zoom at which one page fills the width of the view.</summary>
            Public Function PageWidthZoom() As Double
                If _pages.Count = 0 Then Return 1
                Return Math.Max(0.05, (ClientSize.Width - 20 - SystemInformation.VerticalScrollBarWidth) / (_pages(0).Width * 0.96))
            End Function

            ''' <summary>Screen pixels per 1/100 inch of paper.</summary>
            Private Function PixelsPerUnit() As Double
                If _zoom > 0 OrElse _pages.Count = 0 Then Return 0.96 * If(_zoom > 0, _zoom, 1)
                Dim p As Bitmap = _pages(0)
                Return Math.Max(0.01, Math.Min((ClientSize.Width - 10 * (_cols + 1)) / (p.Width * _cols), (ClientSize.Height - 10 * (_rows + 1)) / (p.Height * _rows)))
            End Function

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                MyBase.OnPaint(e)
                If _pages.Count = 0 Then Return
                Dim s As Double = PixelsPerUnit()
                e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                For i As Integer = 0 To _cols * _rows - 1
                    If _start + i >= _pages.Count Then Exit For
                    Dim p As Bitmap = _pages(_start + i)
                    Dim w As Integer = CInt(p.Width * s), h As Integer = CInt(p.Height * s)
                    Dim r As New Rectangle(AutoScrollPosition.X + 10 + (i Mod _cols) * (w + 10), AutoScrollPosition.Y + 10 + (i \ _cols) * (h + 10), w, h)
                    e.Graphics.FillRectangle(Brushes.DimGray, r.X + 3, r.Y + 3, w, h)
                    e.Graphics.DrawImage(p, r)
                    e.Graphics.DrawRectangle(Pens.Black, r)
                Next
            End Sub
        End Class

    End Class

End Namespace
