''' <summary>
''' A tool window of the project form with its own title bar. Docked, it is a child form inside
''' one of frmProject's panels. Released, it floats as a top-level form that is dragged by its
''' title bar; dropped on its dock area (IsInAnchorRegion, set by the Moving handler) it raises
''' Anchored, and frmProject docks it again.
''' </summary>
Public Class UserForm
    Inherits System.Windows.Forms.Form

    Public Event Released(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Anchored(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Moving(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event CloseButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event TitleBarMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    Friend WithEvents pnlTitleBar As Panel
    Friend WithEvents pnlContent As Panel
    Private WithEvents lblTitle As Label
    Private WithEvents cmdRelease As Button
    Private WithEvents cmdClose As Button
    Private WithEvents pnlGrip As Panel

    Private _bReleased As Boolean
    Private _bCanResize As Boolean
    Private _bReleaseEnabled As Boolean = True
    Private _bHasCloseButton As Boolean = True
    Private _bIsInAnchorRegion As Boolean
    Private _iHeightRelease As Integer
    Private _iWidthRelease As Integer
    Private _iMaxHeight As Integer
    ' Offset of the cursor from the form's corner while the title bar or the grip is dragged.
    Private _szDrag As Size
    Private _bDragging As Boolean

    Public Sub New()
        MyBase.New()
        Me.AutoScaleMode = AutoScaleMode.None
        Me.TopLevel = False
        Me.FormBorderStyle = FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual

        pnlTitleBar = New Panel
        pnlTitleBar.SetBounds(0, 0, Me.ClientSize.Width, 20)
        pnlTitleBar.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        pnlTitleBar.BackColor = SystemColors.ActiveCaption
        lblTitle = New Label
        lblTitle.Dock = DockStyle.Fill
        lblTitle.TextAlign = ContentAlignment.MiddleLeft
        lblTitle.ForeColor = SystemColors.ActiveCaptionText
        lblTitle.Font = New Font(Me.Font, FontStyle.Bold)
        cmdRelease = NewTitleButton("^")
        cmdClose = NewTitleButton("x")
        pnlTitleBar.Controls.AddRange(New Control() {lblTitle, cmdRelease, cmdClose})

        pnlContent = New Panel
        pnlContent.SetBounds(0, 20, Me.ClientSize.Width, Me.ClientSize.Height - 20)
        pnlContent.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom

        pnlGrip = New Panel
        pnlGrip.Size = New Size(10, 10)
        pnlGrip.Cursor = Cursors.SizeNWSE
        pnlGrip.BackColor = SystemColors.ControlDark

        Me.Controls.AddRange(New Control() {pnlGrip, pnlContent, pnlTitleBar})
        UpdateTitleBar()
    End Sub

    Private Function NewTitleButton(ByVal text As String) As Button
        Dim cmd As New Button
        cmd.Text = text
        cmd.Width = 20
        cmd.Dock = DockStyle.Right
        cmd.FlatStyle = FlatStyle.Flat
        cmd.ForeColor = SystemColors.ActiveCaptionText
        Return cmd
    End Function

    ''' <summary>
    ''' The release button shows only while docked and ReleaseEnabled; the grip only while
    ''' released and CanResize.
    ''' </summary>
    Private Sub UpdateTitleBar()
        cmdRelease.Visible = _bReleaseEnabled AndAlso Not _bReleased
        cmdClose.Visible = _bHasCloseButton
        pnlGrip.Visible = _bCanResize AndAlso _bReleased
        If pnlGrip.Visible Then pnlGrip.BringToFront()
    End Sub

    Public Sub AddContent(ByVal content As Control)
        pnlContent.Controls.Add(content)
    End Sub

    ''' <summary>
    ''' Floats the form at its current screen position with the release size (if one is set),
    ''' then raises Released. Does nothing when already released or when ReleaseEnabled is off.
    ''' </summary>
    Public Sub Release()
        If _bReleased OrElse Not _bReleaseEnabled Then Exit Sub
        Dim pt As Point = Me.Location
        If Not Me.Parent Is Nothing Then
            pt = Me.Parent.PointToScreen(pt)
            Me.Parent.Controls.Remove(Me)
        End If
        Me.Dock = DockStyle.None
        Me.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        Me.TopLevel = True
        ' Mono leaves the window of a removed child under its hidden foster parent when TopLevel is
        ' switched on: a new handle makes it a window of the screen. The content is taken out
        ' meanwhile, as Mono would make its windows anew in the wrong stacking order.
        Me.Controls.Remove(pnlContent)
        Me.RecreateHandle()
        Me.Controls.Add(pnlContent)
        SetReleased(True)
        Me.Location = pt
        If _iWidthRelease > 0 AndAlso _iHeightRelease > 0 Then Me.Size = New Size(_iWidthRelease, _iHeightRelease)
        SetHeight()
        Me.Show()
        RaiseEvent Released(Me, New System.EventArgs)
    End Sub

    Public Sub SetReleased(ByVal released As Boolean)
        _bReleased = released
        UpdateTitleBar()
    End Sub

    Public Function GetReleased() As Boolean
        Return _bReleased
    End Function

    ''' <summary>
    ''' Keeps the form no taller than MaxHeight; 0 means no limit.
    ''' </summary>
    Public Sub SetHeight()
        If _iMaxHeight > 0 AndAlso Me.Height > _iMaxHeight Then Me.Height = _iMaxHeight
    End Sub

    Public Property Title() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal Value As String)
            lblTitle.Text = Value
        End Set
    End Property

    Public Property CanResize() As Boolean
        Get
            Return _bCanResize
        End Get
        Set(ByVal Value As Boolean)
            _bCanResize = Value
            UpdateTitleBar()
        End Set
    End Property

    Public Property ReleaseEnabled() As Boolean
        Get
            Return _bReleaseEnabled
        End Get
        Set(ByVal Value As Boolean)
            _bReleaseEnabled = Value
            UpdateTitleBar()
        End Set
    End Property

    Public Property HasCloseButton() As Boolean
        Get
            Return _bHasCloseButton
        End Get
        Set(ByVal Value As Boolean)
            _bHasCloseButton = Value
            UpdateTitleBar()
        End Set
    End Property

    ''' <summary>
    ''' The floating size; kept up to date while the released form is resized.
    ''' </summary>
    Public Property HeightRelease() As Integer
        Get
            Return _iHeightRelease
        End Get
        Set(ByVal Value As Integer)
            _iHeightRelease = Value
        End Set
    End Property

    Public Property WidthRelease() As Integer
        Get
            Return _iWidthRelease
        End Get
        Set(ByVal Value As Integer)
            _iWidthRelease = Value
        End Set
    End Property

    Public Property MaxHeight() As Integer
        Get
            Return _iMaxHeight
        End Get
        Set(ByVal Value As Integer)
            _iMaxHeight = Value
        End Set
    End Property

    Public Property IsInAnchorRegion() As Boolean
        Get
            Return _bIsInAnchorRegion
        End Get
        Set(ByVal Value As Boolean)
            _bIsInAnchorRegion = Value
        End Set
    End Property

    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        If Not pnlGrip Is Nothing Then pnlGrip.Location = New Point(Me.ClientSize.Width - 10, Me.ClientSize.Height - 10)
        If _bReleased AndAlso Me.WindowState = FormWindowState.Normal Then
            _iWidthRelease = Me.Width
            _iHeightRelease = Me.Height
        End If
    End Sub

    ''' <summary>
    ''' A form docked into a panel shows again: Mono hides a form when TopLevel is switched off.
    ''' </summary>
    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        MyBase.OnParentChanged(e)
        If Not Me.Parent Is Nothing Then Me.Visible = True
    End Sub

    ''' <summary>
    ''' Keeps the form at least 1 x 1 pixel when its panel gets too small: Mono recurses without end
    ''' (stack overflow) when a form inside a panel grows again from zero width or height.
    ''' </summary>
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
        MyBase.SetBoundsCore(x, y, Math.Max(width, 1), Math.Max(height, 1), specified)
    End Sub

    Private Sub cmdRelease_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRelease.Click
        Release()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        RaiseEvent CloseButtonClicked(Me, New System.EventArgs)
    End Sub

    Private Sub TitleBar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTitle.MouseDown, pnlTitleBar.MouseDown
        RaiseEvent TitleBarMouseDown(Me, e)
        If _bReleased AndAlso e.Button = MouseButtons.Left Then
            _bDragging = True
            _szDrag = New Size(Windows.Forms.Cursor.Position.X - Me.Left, Windows.Forms.Cursor.Position.Y - Me.Top)
        End If
    End Sub

    Private Sub TitleBar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTitle.MouseMove, pnlTitleBar.MouseMove
        If Not _bDragging Then Exit Sub
        Me.Location = Point.Subtract(Windows.Forms.Cursor.Position, _szDrag)
        RaiseEvent Moving(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' A drag that ends inside the dock area raises Anchored.
    ''' </summary>
    Private Sub TitleBar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTitle.MouseUp, pnlTitleBar.MouseUp
        If Not _bDragging Then Exit Sub
        _bDragging = False
        If _bIsInAnchorRegion Then
            _bIsInAnchorRegion = False
            RaiseEvent Anchored(Me, New System.EventArgs)
        End If
    End Sub

    Private Sub pnlGrip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlGrip.MouseDown
        _szDrag = New Size(Windows.Forms.Cursor.Position.X - Me.Width, Windows.Forms.Cursor.Position.Y - Me.Height)
    End Sub

    Private Sub pnlGrip_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlGrip.MouseMove
        If e.Button <> MouseButtons.Left Then Exit Sub
        Me.Size = New Size(Math.Max(60, Windows.Forms.Cursor.Position.X - _szDrag.Width), Math.Max(40, Windows.Forms.Cursor.Position.Y - _szDrag.Height))
        SetHeight()
    End Sub

End Class
