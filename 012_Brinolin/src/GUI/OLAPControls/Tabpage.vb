' Draws a tab header as a Panel: a gradient background and border that change with Selected, with
' Text centred on top. A mouse press followed by a move starts a Move drag that carries the
' Tabpage itself, and the drag handlers accept only that kind of payload, so pages can be dragged
' between one another when the owning TabContainer allows it. A left double-click asks the
' container to rename a tab when it is editable. Text and Selected are plain fields read at paint
' time, so callers set them and then repaint.
Option Strict On
Option Explicit On 
Imports Brinolin.General.Attributes
Imports Brinolin.GUI.Controls

Namespace GUI.OLAPControls
<Serializable()> Public Class Tabpage
    Inherits Panel
    Private _sText As String
    Private _bSelected As Boolean
    ''' <summary>
    ''' Set by MouseDown and cleared by MouseUp or by the first MouseMove that starts a drag, so one
    ''' press yields at most one drag.
    ''' </summary>
    Private _bMouseDown As Boolean
    ''' <summary>
    ''' Owner that the mouse handlers ask whether dragging and renaming are permitted, and which
    ''' performs the rename.
    ''' </summary>
    Private _tabContainer As TabContainer

    Public Sub New(ByVal tabcontainer As TabContainer, ByVal text As String)
        Try
            Me.AllowDrop = False
            _sText = text
            Me.AllowDrop = True
            _bMouseDown = False
            _tabContainer = tabcontainer
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Only stores the flag; PaintTitleBar reads it, so a change shows only after the next repaint.
    ''' </summary>
    <SaveAttribute("Selected", True, SaveAttribute.ElementType.Attribute)> Public Property Selected() As Boolean
        Get
            Try
                Selected = _bSelected
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Try
                _bSelected = Value
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Declares its own Text over the Panel one, backed by a private field; measuring, drawing and
    ''' ToString all use this value, and setting it does not trigger a repaint.
    ''' </summary>
    <SaveAttribute("Text", True, SaveAttribute.ElementType.Attribute)> Public Property Text() As String
        Get
            Try
                Text = _sText
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                _sText = Value
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
            End Try
        End Set
    End Property

    Private Sub TabPage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Any exception here is swallowed, leaving whatever was drawn so far on screen.
        Try
            ' The background is painted first so the text lands on top of it.
            PaintTitleBar(e.Graphics)
            ' Centres the text: a 100 x 24 page with text measuring 40 x 14 gives XVal (100 - 40)
            ' / 2 = 30 and YVal (24 - 14) / 2 = 5.
            Dim XVal As Integer = CInt((Me.Width - e.Graphics.MeasureString(Me.Text, Me.Font).Width) / 2)
            Dim YVal As Integer = CInt((Me.Height - e.Graphics.MeasureString(Me.Text, Me.Font).Height) / 2)
            e.Graphics.DrawString(_sText, Me.Font, Brushes.Black, XVal, YVal)
        Catch ex As Exception

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Clears to Gainsboro, fills the client area with a path gradient whose edge colour is white
    ''' normally and LightSteelBlue when selected, then draws a one-pixel border, dark blue when
    ''' selected and gray otherwise.
    ''' </summary>
    <Objective("Paint the titlebar so that control looks like a form"), _
     History("Alex Sample", "2002-07-01", "First version")> _
    Private Sub PaintTitleBar(ByVal oGraphics As Graphics)
        Try
            'Create colors
            Dim gPath As New System.Drawing.Drawing2D.GraphicsPath
            Dim pgBrush As System.Drawing.Drawing2D.PathGradientBrush
            Dim SurroundColors() As Color
            Dim SurroundColorsWhenSelected() As Color

            SurroundColors = New Color() {Color.White, Color.White}
            SurroundColorsWhenSelected = New Color() {Color.LightSteelBlue, Color.LightSteelBlue}

            oGraphics.Clear(Color.Gainsboro)

            ' The path spans from 20 pixels left of the control to 30 pixels past its right edge
            ' (x from -20 to Width + 30), so part of the gradient falls outside the visible area.
            gPath.AddRectangle(New Rectangle(-20, 0, Me.Width + 50, Me.Height))

            pgBrush = New System.Drawing.Drawing2D.PathGradientBrush(gPath)
            pgBrush.CenterPoint = New PointF(Me.Height, Me.Width)
            If Selected Then
                pgBrush.SurroundColors = SurroundColorsWhenSelected
            Else
                pgBrush.SurroundColors = SurroundColors
            End If

            oGraphics.FillRectangle(pgBrush, 0, 0, Convert.ToInt32(Me.Width), Convert.ToInt32(Me.Height))
            ' Brush and path are created on every paint, so they are disposed as soon as the fill
            ' is done.
            pgBrush.Dispose()
            gPath.Dispose()

            If Selected Then
                ' Width - 1 and Height - 1 keep the right and bottom lines inside the client area;
                ' a 100-pixel-wide page draws its right edge at x = 99.
                oGraphics.DrawRectangle(Pens.DarkBlue, 0, 0, Me.Width - 1, Me.Height - 1)
            Else
                oGraphics.DrawRectangle(Pens.Gray, 0, 0, Me.Width - 1, Me.Height - 1)
            End If
        Catch ex As Exception

        Finally
        End Try
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        Try
            ' Fetches the payload by the Tabpage type format that MouseMove stores it under; the
            ' exact type check then gives Move only to plain Tabpage objects.
            Dim oObject As Object = drgevent.Data.GetData(GetType(Tabpage))
            If oObject Is Nothing Then drgevent.Effect = DragDropEffects.None : Exit Sub

            If oObject.GetType Is GetType(Tabpage) Then
                drgevent.Effect = DragDropEffects.Move
            Else
                drgevent.Effect = DragDropEffects.None
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same test as OnDragEnter, applied again while the pointer moves over the page.
    ''' </summary>
    Protected Overrides Sub OnDragOver(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        Try
            Dim oObject As Object = drgevent.Data.GetData(GetType(Tabpage))
            If oObject Is Nothing Then drgevent.Effect = DragDropEffects.None : Exit Sub

            If oObject.GetType Is GetType(Tabpage) Then
                drgevent.Effect = DragDropEffects.Move
            Else
                drgevent.Effect = DragDropEffects.None
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the tab title so lists and debug views show it.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _sText
    End Function

    Private Sub TabPage_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Try
            _bMouseDown = False
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
        End Try
    End Sub

    Private Sub TabPage_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            If _bMouseDown Then
                ' Cleared before DoDragDrop, which blocks until the drop ends, so no further drag
                ' starts until the next MouseDown.
                _bMouseDown = False
                Dim oData As New DataObject
                oData.SetData(GetType(Tabpage), Me)
                ' Without AllowDragging the press is still consumed, so no drag begins for the
                ' rest of that press.
                If _tabContainer.AllowDragging = True Then Me.DoDragDrop(oData, DragDropEffects.Move)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
        End Try
    End Sub

    Private Sub TabPage_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        _bMouseDown = True
        ' Renaming happens only on the second click of a left-button double-click while the
        ' container reports IsEditable; which tab is renamed is decided by RenameTab.
        If e.Clicks = 2 And e.Button = MouseButtons.Left And _tabContainer.IsEditable Then _tabContainer.RenameTab()
    End Sub
End Class
End Namespace
