' A panel that hosts one OLAP data consumer control (chart, grid, perspective chart or gauge),
' created by the AddContent overloads and docked to fill it. The current consumer is kept in a
' WithEvents field, so its selection, data-retrieved and context-menu events are re-raised as the
' container's own. While no consumer is showing, OnPaint draws a gradient background with a
' centred status message. When the consumer's data is dirty, mouse movement over the panel starts
' a fetch. RecreateContent swaps a chart for a fresh one that keeps its OLAPData.
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Constants.OLAPConstants
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Helper
Imports Brinolin.GUI.Controls

Namespace GUI.OLAPControls

Public Class OLAPDataContainer
    Inherits System.Windows.Forms.Panel

#Region " Private Members "

    ''' <summary>
    ''' WithEvents means the Handles clauses below follow whatever instance is assigned here, so
    ''' replacing the consumer moves every subscription to the new one. The object is also added to
    ''' Controls, so it must be a Control.
    ''' </summary>
    Private WithEvents _content As IOLAPDataConsumer
    ''' <summary>
    ''' Records which kind was created last; RecreateContent branches on it through the OLAPContent
    ''' property.
    ''' </summary>
    Private _enmOLAPContent As OLAPContent
#End Region

    ''' <summary>
    ''' Set only by the consumer's selection event and returned by SelectedOLAPDataConsumer; it is
    ''' Nothing until the first selection.
    ''' </summary>
    Private _olapDataConsumerSelected As Object
    ''' <summary>
    ''' Drawn by OnPaint, and shown in a message box on mouse-down when IsError is True.
    ''' </summary>
    Private _sMessage As String = "No Data Has Been Retrieved."
    Private _bIsError As Boolean

#Region " Public Events "
    Public Event DataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event OLAPDataConsumerContainerCreated(ByVal sender As Object, ByVal e As OLAPDataConsumerEventArgs)
    Public Event OLAPDataConsumerSelected(ByVal sender As Object, ByVal e As OLAPDataConsumerEventArgs)
    Public Event OLAPDataConsumerCreated(ByVal sender As Object, ByVal e As OLAPDataConsumerEventArgs)
    Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs)
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
        Me.Font = New Font("Arial", 8)
        _bIsError = False
        'Stop Flickering on the control
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' With UserPaint and AllPaintingInWmPaint, OnPaint does all the drawing; ResizeRedraw
        ' repaints the whole panel on resize, so the message stays centred.
        Me.SetStyle(ControlStyles.UserPaint, True)
    End Sub
#End Region


#Region " Public Properties "


    Public Property IsError() As Boolean
        Get

            Return _bIsError
        End Get
        Set(ByVal Value As Boolean)
            _bIsError = Value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return _sMessage
        End Get
        Set(ByVal Value As String)
            _sMessage = Value
        End Set
    End Property
#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Creates only Chart or Spreadsheet consumers and assigns them no OLAPData. Unlike the other
    ''' overloads, the control stays visible and only OLAPDataConsumerContainerCreated is raised.
    ''' </summary>
    Public Function AddContent(ByVal content As OLAPContent) As Object
        Try
            Select Case content
                Case OLAPConstants.OLAPContent.Chart
                    _content = New OLAPChart
                Case OLAPConstants.OLAPContent.Spreadsheet
                    _content = New OLAPGrid
            End Select
            _enmOLAPContent = content
            ' Passing an IOLAPDataConsumer to Controls.Add depends on late conversion; a consumer
            ' that is not a Control throws InvalidCastException here.
            Me.Controls.Add(_content)

            CType(_content, Control).Visible = True
            CType(_content, Control).Dock = DockStyle.Fill
            'Event raised once the control is created.
            RaiseEvent OLAPDataConsumerContainerCreated(Me, New OLAPDataConsumerEventArgs(Me, _content))
            Return _content
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Used only by RecreateContent, and it raises no events. For Chart it reuses the current
    ''' consumer's OLAPData, so the read must come before _content is reassigned. The other kinds
    ''' get a new OLAPData.
    ''' </summary>
    Private Function AddContentInternal(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal olapContent As OLAPContent) As Object
        Dim od As OLAPData
        Try
            Select Case olapContent
                Case OLAPConstants.OLAPContent.Chart
                    od = _content.OLAPData
                    _content = New OLAPChart
                    _content.OLAPData = od
                Case OLAPConstants.OLAPContent.Spreadsheet
                    _content = New OLAPGrid
                    od = New OLAPData
                    _content.OLAPData = od
                Case OLAPConstants.OLAPContent.PerspectiveChart
                    _content = New PerspectiveChart()
                    od = New OLAPData
                    _content.OLAPData = od
                Case OLAPConstants.OLAPContent.Gauge
                    _content = New OLAPGauge
                    od = New OLAPData
                    _content.OLAPData = od
            End Select

            ' Server, database and cube are written through the consumer's SelectedItem rather
            ' than through the od variable assigned above.
            _content.SelectedItem.olapdata.Server = server
            _content.SelectedItem.olapdata.database = database
            _content.SelectedItem.olapdata.cube = cube
            _enmOLAPContent = olapContent
            Me.Controls.Add(_content)

            'This should be hidden when initialized because the dimension widget will come up automatically on mouse move.
            CType(_content, Control).Visible = False
            CType(_content, Control).Dock = DockStyle.Fill
            Return _content
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds a new, empty OLAPData for every kind and sets its connection settings. It raises
    ''' OLAPDataConsumerContainerCreated and then OLAPDataConsumerCreated, both after the control is
    ''' added and docked.
    ''' </summary>
    Public Function AddContent(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal olapContent As OLAPContent) As Object
        Dim od As OLAPData
        Try
            Select Case olapContent
                Case OLAPConstants.OLAPContent.Chart
                    _content = New OLAPChart
                    od = New OLAPData
                    _content.OLAPData = od
                Case OLAPConstants.OLAPContent.Spreadsheet
                    _content = New OLAPGrid
                    od = New OLAPData
                    _content.OLAPData = od
                Case OLAPConstants.OLAPContent.PerspectiveChart
                    _content = New PerspectiveChart()
                    od = New OLAPData
                    _content.OLAPData = od
                Case OLAPConstants.OLAPContent.Gauge
                    _content = New OLAPGauge
                    od = New OLAPData
                    _content.OLAPData = od
            End Select

            _content.SelectedItem.olapdata.Server = server
            _content.SelectedItem.olapdata.database = database
            _content.SelectedItem.olapdata.cube = cube
            _enmOLAPContent = olapContent
            Me.Controls.Add(_content)

            'This should be hidden when initialized because the dimension widget will come up automatically on mouse move.
            CType(_content, Control).Visible = False
            CType(_content, Control).Dock = DockStyle.Fill
            'Event raised once the control is created.
            RaiseEvent OLAPDataConsumerContainerCreated(Me, New OLAPDataConsumerEventArgs(Me, _content))
            RaiseEvent OLAPDataConsumerCreated(Me, New OLAPDataConsumerEventArgs(Me, _content))
            Return _content

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Attaches the caller's OLAPData as given, without setting server, database or cube. A
    ''' PerspectiveChart is shown at once and does not raise OLAPDataConsumerCreated; the other
    ''' kinds start hidden and raise both creation events.
    ''' </summary>
    Public Function AddContent(ByVal od As OLAPData, ByVal olapContent As OLAPContent) As Object
        Try
            Select Case olapContent
                Case OLAPConstants.OLAPContent.Chart
                    _content = New OLAPChart
                    _content.OLAPData = od
                Case OLAPConstants.OLAPContent.Spreadsheet
                    _content = New OLAPGrid
                    _content.OLAPData = od
                Case OLAPConstants.OLAPContent.Gauge
                    _content = New OLAPGauge
                    _content.OLAPData = od
                Case OLAPConstants.OLAPContent.PerspectiveChart
                    _content = New PerspectiveChart()
                    _content.OLAPData = od
            End Select

            _enmOLAPContent = olapContent
            Me.Controls.Add(_content)

            'This should be hidden when initialized because the dimension widget will come up automatically on mouse move.
            'Sometimes you do not want this i.e. if there is a selected item already dragged on the control.
            If olapContent = OLAPConstants.OLAPContent.PerspectiveChart Then CType(_content, Control).Visible = True Else CType(_content, Control).Visible = False
            CType(_content, Control).Dock = DockStyle.Fill

            'Event raised once the control is created.
            RaiseEvent OLAPDataConsumerContainerCreated(Me, New OLAPDataConsumerEventArgs(Me, _content))
            If olapContent <> OLAPConstants.OLAPContent.PerspectiveChart Then RaiseEvent OLAPDataConsumerCreated(Me, New OLAPDataConsumerEventArgs(Me, _content))

            Return _content
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Setting this only changes the recorded kind and does not rebuild the content;
    ''' RecreateContent reads it to decide whether to act.
    ''' </summary>
    Public Property OLAPContent() As OLAPContent
        Get
            Return _enmOLAPContent
        End Get
        Set(ByVal Value As OLAPContent)
            _enmOLAPContent = Value
        End Set
    End Property

    Public ReadOnly Property Content() As Object
        Get
            Return _content
        End Get
    End Property

    ''' <summary>
    ''' Acts only when the recorded kind is Chart; for any other kind it does nothing. For example,
    ''' a chart bound to some cube is removed, and a new hidden OLAPChart is built that carries the
    ''' same OLAPData object and its server, database and cube.
    ''' </summary>
    Public Sub RecreateContent()
        Try
            If OLAPContent = OLAPConstants.OLAPContent.Chart Then
                'Get the old control's OLAP Data.
                Dim od As OLAPData = CType(_content, IOLAPDataConsumer).OLAPData

                'Remove it.  
                Me.Controls.Remove(_content)
                ' Must come after Remove so that the old chart leaves Controls before the new one
                ' is added. AddContentInternal reads the OLAPData of _content again before
                ' replacing it.
                AddContentInternal(od.Server, od.Database, od.Cube, OLAPConstants.OLAPContent.Chart)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls OnControlRemoved for the current content without taking it out of Controls, so
    ''' ControlRemoved listeners run while the child stays attached.
    ''' </summary>
    Public Sub CleanUp()
        Try
            OnControlRemoved(New ControlEventArgs(CType(Content, Control)))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#End Region
#Region " Event Handlers "
    ''' <summary>
    ''' Keeps the selected consumer from the event args and re-raises with the original sender, so
    ''' listeners see the inner control as sender. Errors go to ClientHelper.HandleException instead
    ''' of returning to the consumer.
    ''' </summary>
    Private Sub _content_OLAPDataConsumerSelected(ByVal sender As Object, ByVal e As Brinolin.OLAP.Helper.OLAPDataConsumerEventArgs) Handles _content.OLAPDataConsumerSelected
        Try
            _olapDataConsumerSelected = e.OLAPDataConsumer
            RaiseEvent OLAPDataConsumerSelected(sender, e)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Public ReadOnly Property SelectedOLAPDataConsumer() As Object
        Get
            Return _olapDataConsumerSelected
        End Get
    End Property

    ''' <summary>
    ''' Paints only the panel's own surface; a visible docked consumer covers it, so the message
    ''' appears when there is no content or the content is hidden.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim ix, iy As Integer
        Dim b As Drawing2D.LinearGradientBrush
        Dim rect As RectangleF
        Dim sf As New System.Drawing.StringFormat
        Try
            'I use this for wrapping text.
            sf = New StringFormat
            sf.Trimming = StringTrimming.EllipsisCharacter
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            sf.FormatFlags = StringFormatFlags.NoClip

            'http://www.codeproject.com/.NET/windowsxpgradient.asp
            rect = New RectangleF(0, 0, Me.Width, Me.Height)
            b = New Drawing2D.LinearGradientBrush(rect, Color.Gainsboro, Color.White, Drawing2D.LinearGradientMode.Horizontal)
            e.Graphics.FillRectangle(b, rect)

            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' Worked example: Width 300 and a text width of 120 give ix = (300-120)/2 = 90; Height
            ' 200 and a text height of 14 give iy = (200-14)/2 - 20 = 73, which is 20 px above
            ' centre.
            ix = CInt((Width - e.Graphics.MeasureString(_sMessage, Font).Width) / 2)
            iy = CInt((Height - e.Graphics.MeasureString(_sMessage, Font).Height) / 2 - 20)
            ' When the message is wider than the panel, ix goes negative, so it is clamped to 2
            ' and the text starts near the left edge.
            If ix < 2 Then ix = 2
            ' Width - ix - 2 leaves a 2 px right margin, which wrapping and ellipsis trimming use.
            ' The height runs from iy to the full panel height, so wrapped lines can continue
            ' downward.
            rect = New RectangleF(ix, iy, Width - ix - 2, Height)
            e.Graphics.DrawString(_sMessage, Font, Brushes.Gray, rect, sf)
        Catch ex As Exception
            'Catches all exceptions because if this is placed in the control and fails, what are you supposed to do in the failing control?  Continue painting?  It will fail each time...
        End Try
    End Sub

    ''' <summary>
    ''' Passes the consumer's sender and args through unchanged.
    ''' </summary>
    Private Sub _content_BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As CustomMenuItemEventArgs) Handles _content.BeforeContextMenuIsShown
        RaiseEvent BeforeContextMenuIsShown(sender, e)
    End Sub


    ''' <summary>
    ''' A mouse-down on the panel surface raises selection with the container and the current
    ''' content. It does not update _olapDataConsumerSelected.
    ''' </summary>
    Private Sub OLAPDataContainer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Try
            'Set the selected object to another selected object container
            RaiseEvent OLAPDataConsumerSelected(Me, New OLAPDataConsumerEventArgs(Me, _content))
            If _bIsError = True Then MessageBox.Show("The query failed due to the following error:" + vbCrLf + vbCrLf + _sMessage, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-raised with the container as sender and a fresh EventArgs, so listeners cannot tell which
    ''' inner control fired.
    ''' </summary>
    Private Sub _content_DataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs) Handles _content.DataRetrieved
        RaiseEvent DataRetrieved(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' The panel only gets mouse moves while no visible fill-docked child covers it. Any move then
    ''' starts a fetch when OLAPData.DirtyFlag is set. Every exception here is swallowed, and
    ''' Finally always restores the default cursor.
    ''' </summary>
    Private Sub OLAPDataContainer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Try
            If _content IsNot Nothing Then
                If _content.OLAPData.DirtyFlag Then
                    Me.Cursor = Cursors.WaitCursor
                    ' A late-bound call, so the consumer must expose a public getolapdata method
                    ' at run time.
                    CType(_content, Object).getolapdata()
                End If
            End If
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

End Class
End Namespace
