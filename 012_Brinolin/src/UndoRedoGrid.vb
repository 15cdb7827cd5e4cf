''' <summary>
''' Step list for the undo/redo history. Column 0 sits under a movable panel that draws the arrow at
''' the current step, and column 1 shows "Step n". Dragging the panel picks a step, and releasing it
''' raises CurrentStepChanged.
''' </summary>
Public Class UndoRedoGrid
    Inherits C1.Win.C1FlexGrid.C1FlexGrid

#Region " Event Declarations "

    ''' <summary>
    ''' Raised only on mouse up over the arrow panel. It carries the zero-based row of the chosen
    ''' step, even when that row has not changed.
    ''' </summary>
    Public Event CurrentStepChanged(ByVal sender As Object, ByVal e As StepChangedEventArgs)

#End Region

#Region " Private Member Variables "

    Private WithEvents _pnlImage As System.Windows.Forms.Panel
    Private _imgArrow As Image
    ''' <summary>
    ''' Zero-based row the arrow marks. This row's text is drawn in black and every other row's in
    ''' gray.
    ''' </summary>
    Private _iCurrentStep As Integer
    Private _bDragging As Boolean
    ''' <summary>
    ''' Press point within the panel, stored negated so that Offset subtracts it.
    ''' </summary>
    Private _iMouseX, _iMouseY As Integer
    ''' <summary>
    ''' Row the drag is over. MouseMove compares against it so the arrow moves only when the row
    ''' changes.
    ''' </summary>
    Private _iRow As Integer

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The row count is set before Initialize because Initialize labels every row and places the
    ''' arrow using that count.
    ''' </summary>
    Public Sub New(ByVal rows As Integer, ByVal currentStep As Integer)
        MyBase.New()

        InitializeComponent()

        Me.Rows.Count = rows
        _iCurrentStep = currentStep

        Me.Initialize()
    End Sub

#End Region

#Region " Public Methods "

    Public Sub Reset(ByVal rows As Integer, ByVal currentstep As Integer)
        Try
            Me.Rows.Count = rows
            _iCurrentStep = currentstep

            Me.Initialize()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    Private Sub Initialize()
        Try
            'Set DrawMode of grid to Owner
            Me.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw

            ' This check keeps Reset from adding a second arrow panel.
            If _imgArrow Is Nothing Then
                'Set the arrow image and create the panel (only do these once)
                _imgArrow = imgList.Images(0)

                _pnlImage = New System.Windows.Forms.Panel
                _pnlImage.BackColor = Color.LightSteelBlue

                Me.Controls.Add(_pnlImage)
            End If

            'Set the drag state to False
            _bDragging = False

            'No row is hovered over so set the current row to the current step
            _iRow = _iCurrentStep

            'Set number of columns to 2 (one for the arrow the other for the text Step 1, Step 2, ...)
            Me.Cols.Count = 2

            'Set number of fixed columns to 0
            Me.Cols.Fixed = 0

            'Set number of fixed rows to 0
            Me.Rows.Fixed = 0

            'Make sure column extends to the last column
            Me.ExtendLastCol = True

            'Set width of first column to image width (plus 2 pixels for optical clarity)
            Me.Cols(0).Width = imgList.Images(0).Width + 2

            'For each row, set the text to Step #
            For i As Integer = 0 To Me.Rows.Count - 1
                ' Row height is the image height plus 2. The panel then fits the cell, and the
                ' image drawn at (1, 1) stays inside it.
                Me.Rows(i).Height = imgList.Images(0).Height + 2
                Me.SetData(i, 1, "Step " & (i + 1).ToString)
            Next

            'Set the current step by placing the arrow graphic
            Me.SetCurrentStep(_iCurrentStep)

            'Remove border
            Me.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Normal).Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None

            'Set background color to light steel blue
            Me.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Normal).BackColor = Color.LightSteelBlue

            'Set highlighted background color to light steel blue
            Me.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Highlight).BackColor = Color.LightSteelBlue
            ' Highlight colors match Normal so a selected cell looks no different. Only the arrow
            ' marks the current step.
            Me.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Highlight).ForeColor = Color.Black

            'Set the border to zero
            Me.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None

            'No focus rectangle when tabbing the control
            Me.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A step outside 0 to Rows.Count - 1 is ignored without an error. PositionArrow sets
    ''' _iCurrentStep first, so ShowCell brings the new step into view, and if that scrolls,
    ''' AfterScroll places the panel again.
    ''' </summary>
    Public Sub SetCurrentStep(ByVal currentStep As Integer)
        Try
            'Set the current step to the one specified
            If currentStep < Me.Rows.Count And currentStep >= 0 Then
                Me.PositionArrow(currentStep)
                Me.ShowCell(_iCurrentStep, 0)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' The cell rectangle is in display coordinates, so this must run again whenever the grid
    ''' scrolls. Invalidate repaints the text so the new current row turns black.
    ''' </summary>
    Private Sub PositionArrow(ByVal currentStep As Integer)
        Try
            'Get the rectangle representing the cell specified
            Dim rc As Rectangle = Me.GetCellRectDisplay(currentStep, 0)

            'Position the panel over the cell
            _pnlImage.Size = New Size(rc.Width, rc.Height)
            _pnlImage.Location = New Point(rc.X, rc.Y)

            'Set the current step
            _iCurrentStep = currentStep

            'Force entire control to redraw
            Me.Invalidate()
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _pnlImage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _pnlImage.MouseDown
        Try
            'Set the drag state to True
            Me.Cursor = Cursors.SizeAll
            _bDragging = True
            _iMouseX = -e.X
            _iMouseY = -e.Y
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _pnlImage_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _pnlImage.MouseMove
        Dim i As Integer = -1
        Dim iRow As Integer = -1
        Dim rc As Rectangle

        Try
            'Check if left mouse button is pressed and grid is in drag state
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                ' Finds the first row whose displayed band contains the mouse Y. A boundary pixel
                ' shared by two rows goes to the upper one. If no row matches, iRow stays -1 and
                ' nothing moves.
                For i = 0 To Me.Rows.Count - 1
                    'Get the bounds of the cell
                    rc = Me.GetCellRectDisplay(i, 0)
                    Dim p As Point = Me.PointToClient(MousePosition)
                    'Test if the mouse in the over the cell currently
                    If p.Y >= rc.Y And p.Y <= rc.Y + rc.Height Then
                        iRow = i
                        Exit For
                    End If
                Next

                If iRow <> _iRow And iRow >= 0 Then
                    _iRow = iRow
                    'Position the panel to track the mouse cursor
                    Dim pnt As Point = Me.PointToClient(MousePosition)
                    pnt.Offset(_iMouseX, _iMouseY)
                    ' rc still holds the matched row's rectangle because the loop exited on it.
                    _pnlImage.Top = rc.Top

                    ' Reaching the top visible row scrolls up one row, clamped at 0; for example,
                    ' TopRow 3 becomes 2. Reaching the bottom visible row makes the row after it
                    ' the top row, clamped at the last row.
                    If _iRow = Me.TopRow Then
                        Me.TopRow = IIf(_iRow = 0, 0, _iRow - 1)
                    ElseIf _iRow = Me.BottomRow Then
                        Me.TopRow = IIf(_iRow = Me.Rows.Count - 1, Me.Rows.Count - 1, _iRow + 1)
                    End If

                    'If mouse hovers over a new cell, set the current step
                    Me.PositionArrow(_iRow)
                End If
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _pnlImage_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _pnlImage.MouseUp

        'Set the current step to the row the arrow was dropped on
        _iCurrentStep = _iRow


        RaiseEvent CurrentStepChanged(Me, New StepChangedEventArgs(_iCurrentStep))
    End Sub

    Private Sub _pnlImage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _pnlImage.Paint
        Try
            'Simply draw the image on the pamel when required
            e.Graphics.DrawImage(_imgArrow, 1, 1)
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Cell rectangles shift when the grid scrolls, so the panel is moved back over the current
    ''' step.
    ''' </summary>
    Private Sub UndoRedoGrid_AfterScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles Me.AfterScroll
        Try
            'After scroll in the grid, set the previous current step
            Me.PositionArrow(_iCurrentStep)
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _pnlImage_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pnlImage.MouseEnter
        Try
            Me.Cursor = Cursors.SizeAll
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _pnlImage_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pnlImage.MouseLeave
        Try
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Column 1 is drawn by hand so the current step shows in black and the other steps in gray.
    ''' The text is centered vertically; for example, with a cell 18 high and text 13 high, it
    ''' starts 2.5 px down.
    ''' </summary>
    Protected Overrides Sub OnOwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs)
        Try
            'Check if draw cell triggered in the second column
            If e.Col = 1 Then
                'If true, draw background and border only and draw the text separately
                Dim sStepText As String = "Step " & (e.Row.ToString + 1)
                Dim sz As SizeF
                Dim clr As Color

                If e.Row = _iCurrentStep Then
                    clr = Color.Black
                Else
                    clr = Color.Gray
                End If

                e.DrawCell(C1.Win.C1FlexGrid.DrawCellFlags.Background Or C1.Win.C1FlexGrid.DrawCellFlags.Border)

                sz = e.Graphics.MeasureString(sStepText, Me.Font)
                Using br As New SolidBrush(clr)
                    e.Graphics.DrawString(sStepText, Me.Font, br, e.Bounds.X + 2, e.Bounds.Y + (e.Bounds.Height - sz.Height) / 2)
                End Using

                e.Handled = True
            Else
                ' Column 0 is left to the grid's own drawing, and the arrow panel covers it.
                e.DrawCell(&HFF)
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub


#End Region

End Class


''' <summary>
''' Carries the zero-based row chosen in an UndoRedoGrid.
''' </summary>
Public Class StepChangedEventArgs
    Inherits System.EventArgs

#Region "Private Class Variables"
    Private _iCurrentStep As Integer
#End Region

#Region "Public Properties"

    Public ReadOnly Property CurrentStep() As Integer
        Get
            Return Me._iCurrentStep
        End Get
    End Property

#End Region
#Region "Constructors"
    Public Sub New(ByVal currentStep As Integer)
        MyBase.New()
        _iCurrentStep = currentStep
    End Sub

#End Region


End Class
