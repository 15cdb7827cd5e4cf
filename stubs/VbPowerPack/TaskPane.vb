' Stand-in for VbPowerPack (TaskPane, TaskFrame, BlendFill), written from how this code calls it, on plain
' Windows Forms panels: the pane stacks its visible frames top-down in Controls order and scrolls; a frame is a
' captioned panel whose caption (drawn with its BlendFill) expands or collapses it when clicked.
Imports System.Drawing.Drawing2D

Public Enum BlendStyle
    Vertical
End Enum

Public Enum TaskFrameCornerStyle
    MaxRound
End Enum

Public Class BlendFill
    Private ReadOnly _start As Color, _finish As Color

    Public Sub New(style As BlendStyle, start As Color, finish As Color)
        _start = start
        _finish = finish
    End Sub

    Friend Function CreateBrush(area As Rectangle) As Brush
        Return New LinearGradientBrush(area, _start, _finish, LinearGradientMode.Vertical)
    End Function
End Class

Public Class TaskPane
    Inherits Panel
    Private Const Gap As Integer = 12

    ' MaxRound rounds the top corners of the captions by half the caption height.
    Public Property CornerStyle As TaskFrameCornerStyle

    Protected Overrides Sub OnLayout(e As LayoutEventArgs)
        Dim frames As New List(Of Control)
        For Each frame As Control In Controls
            If TypeOf frame Is TaskFrame AndAlso frame.Visible Then frames.Add(frame)
        Next
        ' The height first, so that the width is known with or without the scroll bar.
        AutoScrollMinSize = New Size(0, Gap + frames.Sum(Function(f) f.Height + Gap))
        Dim width As Integer = ClientSize.Width
        If AutoScrollMinSize.Height > ClientSize.Height Then width = Math.Min(width, Width - SystemInformation.VerticalScrollBarWidth)
        Dim y As Integer = Gap
        For Each frame As Control In frames
            frame.SetBounds(Gap + AutoScrollPosition.X, y + AutoScrollPosition.Y, width - 2 * Gap, frame.Height)
            y += frame.Height + Gap
        Next
        MyBase.OnLayout(e)
    End Sub
End Class

Public Class TaskFrame
    Inherits Panel
    Private Const CaptionHeight As Integer = 25
    Private _expanded As Boolean = True
    Private _expandedHeight As Integer = 100
    Private _hover As Boolean

    Public Sub New()
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        Padding = New Padding(1, CaptionHeight, 1, 1)
    End Sub

    Public Property CaptionBlend As New BlendFill(BlendStyle.Vertical, Color.White, Color.LightSteelBlue)
    Public Property CaptionHighlightColor As Color = Color.Blue

    ' Collapsing leaves only the caption; the pane then restacks the frames.
    Public Property IsExpanded As Boolean
        Get
            Return _expanded
        End Get
        Set(value As Boolean)
            If value = _expanded Then Return
            _expanded = value
            Height = If(value, _expandedHeight, CaptionHeight)
            Parent?.PerformLayout()
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        If _expanded Then _expandedHeight = Height
        MyBase.OnSizeChanged(e)
    End Sub

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        Invalidate()
        MyBase.OnTextChanged(e)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim caption As New Rectangle(0, 0, Width, CaptionHeight)
        Using path As New GraphicsPath, brush As Brush = CaptionBlend.CreateBrush(caption), pen As New Pen(ForeColor), bold As New Font(Font, FontStyle.Bold)
            Dim r As Integer = If(TryCast(Parent, TaskPane)?.CornerStyle = TaskFrameCornerStyle.MaxRound, CaptionHeight \ 2, 1)
            path.AddArc(0, 0, 2 * r, 2 * r, 180, 90)
            path.AddArc(Width - 1 - 2 * r, 0, 2 * r, 2 * r, 270, 90)
            path.AddLine(Width - 1, CaptionHeight, 0, CaptionHeight)
            path.CloseFigure()
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            e.Graphics.FillPath(brush, path)
            TextRenderer.DrawText(e.Graphics, Text, bold, New Rectangle(8, 0, Width - 30, CaptionHeight),
                If(_hover AndAlso Enabled, CaptionHighlightColor, ForeColor), TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            ' Chevron: up when expanded, down when collapsed.
            Dim x As Integer = Width - 18, y As Integer = CaptionHeight \ 2
            Dim d As Integer = If(_expanded, -3, 3)
            e.Graphics.DrawLines(pen, {New Point(x - 4, y - d), New Point(x, y + d), New Point(x + 4, y - d)})
        End Using
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        SetHover(e.Y < CaptionHeight)
        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        SetHover(False)
        MyBase.OnMouseLeave(e)
    End Sub

    Private Sub SetHover(value As Boolean)
        If value = _hover Then Return
        _hover = value
        Cursor = If(value, Cursors.Hand, Cursors.Default)
        Invalidate(New Rectangle(0, 0, Width, CaptionHeight))
    End Sub

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        If e.Y < CaptionHeight Then IsExpanded = Not IsExpanded
        MyBase.OnMouseClick(e)
    End Sub
End Class
