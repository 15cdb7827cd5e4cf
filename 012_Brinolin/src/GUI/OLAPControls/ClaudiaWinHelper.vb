' A start-up helper panel that paints a gradient header reading "What do you want to do?" and a
' gradient body with four bullet circles and a grooved divider. It reports every link click and
' every change of the check box through one Clicked event. Each event carries a HelperEventArgs
' holding the chosen action and a flag that is the inverse of the "do not show again" check box.
' The constructor enables double-buffered user painting and redraw on resize, and the Resize
' handler also forces a Refresh, so both panels repaint fully at any size.
Option Strict On
Option Explicit On 

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace GUI.OLAPControls
Public Class ClaudiaWinHelper
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Raised once per user action; listeners branch on e.Action and read e.ShowHelperAgain to
    ''' decide whether the helper appears next time.
    ''' </summary>
    Public Event Clicked(ByVal sender As Object, ByVal e As HelperEventArgs)

#Region "Windows Form Designer generated code"
    Public Sub New()
        MyBase.new()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' With these styles the control paints into an off-screen buffer, skips the separate
        ' background erase, and invalidates the whole client area on every resize, which avoids
        ' flicker in the gradient panels.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        'Add any initialization statements after InitializeComponent call
        Initialize()

    End Sub

#End Region

#Region "Variables"

    Private _iDescriptionCounter As Int32

    Private _iAlphaComponent As Int32

    Private _fntDescription As Font

#End Region

#Region "Methods"

    Private Sub Initialize()
        Try

            'Initialize Member
            _iDescriptionCounter = 0
            _iAlphaComponent = 140
            _fntDescription = New Font("Arial", 22)

        Catch ex As Exception
            ' Rethrows with the same message and keeps the caught exception as InnerException.
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Any exception while painting the header is caught and ignored, so a failed paint leaves the
    ''' panel partly drawn and the control keeps running.
    ''' </summary>
    Private Sub pnlText_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlText.Paint

        Dim txt As String
        Dim ptY As Int32
        Dim font As Font
        Try
            txt = "What do you want to do?"
            font = New Font("Arial", 12, FontStyle.Bold)
            ' Centers the text vertically. For example, a 30 px panel with 19 px text gives (30 -
            ' 19) / 2 = 5.5, which CInt rounds to 6.
            ptY = CInt((pnlText.Height - e.Graphics.MeasureString(txt, font).Height) / 2)
            Dim rect As RectangleF = New RectangleF(0, 0, CSng(pnlText.Width), CSng(pnlText.Height))
            Dim grad1 As Drawing2D.LinearGradientBrush
            grad1 = New Drawing2D.LinearGradientBrush(rect, Color.SteelBlue, Color.LightSteelBlue, LinearGradientMode.Horizontal)
            e.Graphics.FillRectangle(grad1, rect)
            grad1.Dispose()
            e.Graphics.SmoothingMode = SmoothingMode.HighQuality
            ' Indented 4 px, the same left edge as the bullet circles in the body panel.
            e.Graphics.DrawString(txt, font, Brushes.White, 4, ptY)
            font.Dispose()
            ' Height - 1 is the last visible row, so the gray rule sits on the bottom edge of the
            ' header.
            e.Graphics.DrawLine(Pens.Gray, 0, pnlText.Height - 1, pnlText.Width, pnlText.Height - 1)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Draws one 16 px bullet whose top-left corner is (4, y). The gray outline is drawn last so it
    ''' stays on top of both fills.
    ''' </summary>
    Private Sub DrawCircle(ByVal gr As Graphics, ByVal y As Int32)

        Try
            gr.SmoothingMode = SmoothingMode.HighQuality
            Dim rec As RectangleF
            rec = New RectangleF(4, y, 16, 16)
            Using br As New SolidBrush(Color.FromArgb(200, Color.White.R, Color.White.G, Color.White.B))
                gr.FillEllipse(br, rec)
            End Using

            ' Inset by 3 px on each side: 4 + 3 = 7 and 16 - 2 * 3 = 10, so the inner disc is
            ' centered in the outer one.
            rec = New RectangleF(7, y + 3, 10, 10)
            Using br As New SolidBrush(Color.LightGray)
                gr.FillEllipse(br, rec)
            End Using

            rec = New RectangleF(4, y, 16, 16)
            gr.DrawEllipse(Pens.Gray, rec)


        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Paints the body gradient, then the divider, then the bullets. Painting exceptions are
    ''' swallowed here as well.
    ''' </summary>
    Private Sub pnlMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlMain.Paint

        Dim lines As Int32
        Dim startY As Int32, gap As Int32
        Dim font As Font


        Try
            startY = 170
            gap = 50
            font = New Font("Arial", 12, FontStyle.Bold)
            Dim rect As RectangleF = New RectangleF(0, 0, CSng(pnlMain.Width), CSng(pnlMain.Height))
            Dim grad1 As Drawing2D.LinearGradientBrush
            grad1 = New Drawing2D.LinearGradientBrush(rect, Color.LightGray, Color.Beige, LinearGradientMode.Horizontal)
            e.Graphics.FillRectangle(grad1, rect)
            grad1.Dispose()
            font.Dispose()

            ' Gray at 170, a 2 px beige line at 171 and gray at 173 together form a grooved
            ' separator.
            e.Graphics.DrawLine(Pens.Gray, 0, startY, pnlMain.Width, startY)
            Using pn As New Pen(Color.Beige, 2)
                e.Graphics.DrawLine(pn, 0, startY + 1, pnlMain.Width, startY + 1)
            End Using
            e.Graphics.DrawLine(Pens.Gray, 0, startY + 3, pnlMain.Width, startY + 3)

            ' The bullets are 20 px apart, so each 16 px circle leaves a 4 px gap above the next.
            DrawCircle(e.Graphics, 64)
            DrawCircle(e.Graphics, 84)
            DrawCircle(e.Graphics, 104)
            DrawCircle(e.Graphics, 124)

        Catch ex As Exception
        End Try

    End Sub

#End Region

    Private Sub lnkOpenProject_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkOpenProject.LinkClicked
        ' ShowHelperAgain is the negation of the check box: checked means the helper should not
        ' show again.
        RaiseEvent Clicked(Me, New HelperEventArgs(Not Me.chkDoNotShowAgain.Checked, HelperEventArgs.ActionType.OpenProject))
    End Sub

    ''' <summary>
    ''' The Handles clause binds this handler to lnkCreateReport, whatever its name says.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCreateReport.LinkClicked
        RaiseEvent Clicked(Me, New HelperEventArgs(Not Me.chkDoNotShowAgain.Checked, HelperEventArgs.ActionType.CreateReport))
    End Sub

    Private Sub lnkConnectToServer_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkConnectToServer.LinkClicked
        RaiseEvent Clicked(Me, New HelperEventArgs(Not Me.chkDoNotShowAgain.Checked, HelperEventArgs.ActionType.ConnectToServer))
    End Sub

    Private Sub ClaudiaWinHelper_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Refresh repaints immediately and synchronously, on top of the invalidation that
        ' ResizeRedraw already causes.
        Me.Refresh()
    End Sub

    Private Sub chkDoNotShowAgain_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDoNotShowAgain.CheckedChanged
        ' Fires on both checking and unchecking, so listeners see each toggle with the current
        ' flag.
        RaiseEvent Clicked(Me, New HelperEventArgs(Not Me.chkDoNotShowAgain.Checked, HelperEventArgs.ActionType.DoNotShowAgain))
    End Sub

    Private Sub lnklblWatchEducationMovie_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblWatchEducationMovie.LinkClicked
        RaiseEvent Clicked(Me, New HelperEventArgs(Not Me.chkDoNotShowAgain.Checked, HelperEventArgs.ActionType.WatchEducationMovie))
    End Sub
End Class

''' <summary>
''' Immutable pair of action and show-again flag, fixed in the constructor.
''' </summary>
Public Class HelperEventArgs
    Public Enum ActionType
        CreateReport = 0
        OpenProject = 1
        ConnectToServer = 2
        DoNotShowAgain = 3
        WatchEducationMovie = 4
    End Enum
    Private _enmActionType As ActionType, _bShowHelperAgain As Boolean
    Public Sub New(ByVal showHelperAgain As Boolean, ByVal actionType As ActionType)
        _enmActionType = actionType
        _bShowHelperAgain = showHelperAgain
    End Sub
    Public ReadOnly Property [Action]() As ActionType
        Get
            Return _enmActionType
        End Get
    End Property
    ''' <summary>
    ''' Returns the Boolean boxed as Object, so callers under Option Strict On must convert it, for
    ''' example CBool(e.ShowHelperAgain).
    ''' </summary>
    Public ReadOnly Property ShowHelperAgain() As Object
        Get
            Return _bShowHelperAgain
        End Get
    End Property
End Class


End Namespace
