' Hosts a borderless RichTextBox inside an OLAPGrid where the user types a formula that always
' begins with "=". StartEdit anchors the editor at the selected cell as a 1x1 box, and the timer
' then grows it a step at a time toward a target size. Each text change measures the text to
' choose the block of cells it should cover, and GetRect turns that block into a rectangle and
' sets the scrollbars. EndEdit writes the text after "=" into the owner's _FormulaEdit object,
' which StartEdit creates, so StartEdit must run first.
Namespace GUI.OLAPControls
Friend Class GridEditor
    Inherits System.Windows.Forms.RichTextBox

#Region " Declarations "

    ''' <summary>
    ''' Raised only on a committed edit that has more than the leading "=".
    ''' </summary>
    Public Event EndEditing(ByVal sender As Object, ByVal e As EventArgs)
    Private WithEvents _owner As OLAPGrid
    Private WithEvents _tmr As Timer
    ''' <summary>
    ''' Row and column range the editor currently covers; GetRect also writes _ir2 as a side effect.
    ''' </summary>
    Private _ir1, _ir2, _ic1, _ic2 As Integer
    ''' <summary>
    ''' Target size the timer grows toward, one pixel smaller than the covered rectangle in each
    ''' direction.
    ''' </summary>
    Private _iHeight, _iWidth As Integer
    ''' <summary>
    ''' Timer tick interval in milliseconds.
    ''' </summary>
    Const INTERVALL As Integer = 5

#End Region

#Region " Construction "

    Public Sub New(ByVal owner As OLAPGrid)
        Try
            Me._owner = owner

            ' init 
            Me._tmr = New Timer
            Me._tmr.Enabled = False
            Me._tmr.Interval = INTERVALL
            ' As a child of the grid, the editor's Bounds are in the grid's client coordinates.
            Me._owner.Controls.Add(Me)
            Me.Visible = False
            Me.BorderStyle = BorderStyle.None
            Me.ScrollBars = RichTextBoxScrollBars.None
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Widens from ColSel one column at a time until the measured text fits on one line. Rows are
    ''' then truncate(textWidth / rectWidth) + 1, so 250 px of text in a 100 px rectangle gives 2 +
    ''' 1 = 3 rows, r2 = r1 + 2.
    ''' </summary>
    Private Sub GetEditorLocation(ByVal text As String, ByRef r1 As Integer, ByRef r2 As Integer, ByRef c1 As Integer, ByRef c2 As Integer)
        Try
            Using g As System.Drawing.Graphics = Me.CreateGraphics
            Dim rect As Rectangle
            Dim bExist As Boolean = False

            ' get column
            For i As Integer = Me._owner.ColSel To Me._owner.RightCol - 1
                rect = Me.GetRect(Me._owner.RowSel, Me._owner.RowSel, Me._owner.ColSel, i)

                Dim dim1 As Drawing.SizeF = g.MeasureString(text, Me.Font)

                If dim1.Width < rect.Width Then
                    bExist = True
                    c1 = Me._owner.ColSel : c2 = i
                    Exit For
                End If
            Next

            ' if string does not fit, use col(s) selected by user
            If Not bExist Then
                If Me._owner.RightCol = 1 Then
                    rect = Me.GetRect(Me._owner.RowSel, Me._owner.RowSel, Me._owner.ColSel, Me._owner.ColSel)
                    c1 = Me._owner.ColSel : c2 = Me._owner.ColSel
                Else
                    ' Text wider than every column up to RightCol - 1 spans all of them and wraps
                    ' onto extra rows.
                    rect = Me.GetRect(Me._owner.RowSel, Me._owner.RowSel, Me._owner.ColSel, Me._owner.RightCol - 1)
                    c1 = Me._owner.ColSel : c2 = Me._owner.RightCol - 1
                End If
            End If

            ' get rows
            r1 = Me._owner.RowSel
            Dim sizeA As Drawing.SizeF = g.MeasureString(text, Me.Font)
            Dim r22 As Decimal = sizeA.Width / rect.Width
            Dim i2 As Integer = Convert.ToInt32(Decimal.Truncate(r22))
            i2 += 1
            r2 = r1 + i2 - 1
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Private Sub InsertText(ByVal text As String)
        Try
            Dim p1 As String = Me.SelectionStart

            Me.Text = Me.Text.Insert(p1, text)

            Me.SelectionStart = p1 + text.Length
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rectangle from the top-left of cell (r1, c1) to the bottom-right of (i, c2). i starts at r2
    ''' and steps upward until the editor, measured from its own Top, fits in the grid's client
    ''' height. If no row fits, the r1 rectangle is returned.
    ''' </summary>
    Private Function GetRect(ByVal r1 As Integer, ByVal r2 As Integer, ByVal c1 As Integer, ByVal c2 As Integer) As Rectangle
        Try
            Dim bScroll As Boolean = False
            Dim rEdit, rAux1, rAux2 As Rectangle

            ' rectangle
            rEdit = Me._owner.GetCellRect(r1, c1)

            ' end points
            For i As Integer = r2 To r1 Step -1
                ' Rows past the last grid row are stacked under the first cell using its height.
                If i > Me._owner.Rows.Count - 1 Then
                    ' row is empty
                    rAux2 = Me._owner.GetCellRect(r1, c2, False)
                    rAux2 = New Rectangle(rAux2.X, rEdit.Y + (i - r1) * rEdit.Height, rAux2.Width, rEdit.Height)
                Else
                    rAux2 = Me._owner.GetCellRect(i, c2)
                End If

                ' Width and height run from the first cell's origin to the far corner of the end
                ' cell.
                rAux1 = New Rectangle(rEdit.X, rEdit.Y, _
                    rAux2.X + rAux2.Width - rEdit.X, _
                    rAux2.Y + rAux2.Height - rEdit.Y)

                Dim h As Integer = Me.Top + rAux1.Height
                If h < Me._owner.ClientRectangle.Height Then
                    Me._ir2 = i
                    ' A taller range overflowed earlier, so this shorter range is kept and
                    ' vertical scrollbars stay on. For example, if r1+2 overflows and r1+1 fits,
                    ' _ir2 becomes r1+1.
                    If bScroll Then Exit For
                    Me.ScrollBars = RichTextBoxScrollBars.None
                    ' The requested range fits outright, so no scrollbar is shown.
                    GoTo next_
                Else
                    bScroll = True
                    Me.ScrollBars = RichTextBoxScrollBars.Vertical
                    Me._ir2 = i
                End If
            Next
next_:
            Return rAux1

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

#End Region

#Region " Public Methods "

    Public Sub EndEdit(ByVal cancel As Boolean)
        Try
            If Not cancel Then
                Dim formula As String
                Dim name As String

                ' length 
                If Me.Text.Length <= 1 Then
                    MessageBox.Show("A formula has not been entered!", "Claudia", System.Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' Stores the formula without its leading "=".
                formula = Me.Text.Substring(1)
                Me._owner._FormulaEdit.FormulaName = name
                Me._owner._FormulaEdit.Formula = formula

                RaiseEvent EndEditing(Me, New EventArgs)
            End If

            ' Cancel skips straight to here and only hides the editor.
            Me.Visible = False
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Sub StartEdit()
        Try
            Dim rect As Rectangle

            ' Without a selected cell there is nothing to anchor the editor to.
            If Me._owner.RowSel < 0 Or Me._owner.ColSel < 0 Then Exit Sub

            ' Each edit session gets a fresh Formula; EndEdit fills it in.
            Me._owner._FormulaEdit = New Brinolin.OLAP.Data.Formula()

            ' Pulls the selection back to the last column before RightCol, unless it is the
            ' Cols.Fixed column.
            If Me._owner.ColSel > Me._owner.RightCol - 1 AndAlso Me._owner.ColSel <> Me._owner.Cols.Fixed Then Me._owner.ColSel = Me._owner.RightCol - 1

            ' get bounding rectangle
            Me._ir1 = Me._owner.RowSel : Me._ir2 = Me._owner.RowSel
            Me._ic1 = Me._owner.ColSel : Me._ic2 = Me._owner.ColSel

            rect = Me.GetRect(Me._ir1, Me._ir2, Me._ic1, Me._ic2)
            rect.Width -= 1
            rect.Height -= 1
            Me._iWidth = rect.Width : Me._iHeight = rect.Height

            ' starting rectangle
            Dim newRect As New Rectangle(rect.Left, rect.Top, 1, 1)
            Me.Bounds = newRect

            ' set text
            Me.Text = String.Empty
            ' Setting Text fires TextChanged, which lays the editor out again for the "=" text.
            Me.Text = "="
            ' Puts the caret after "=".
            Me.SelectionStart = 1

            Me.Visible = True

            ' start grow
            Me._tmr.Enabled = True


            ' set focus
            Me.Select()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#End Region

#Region " Overrides "

    ''' <summary>
    ''' Enter commits and Escape cancels; other keys reach the RichTextBox unchanged.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
                Me.EndEdit(False)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Cancel Or e.KeyCode = Keys.Escape Then
                Me.EndEdit(True)
                e.Handled = True
            Else
                e.Handled = False
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region " Event Handlers "

    Private Sub GridEditor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        Try
            Dim n1 As Integer = Me.SelectionStart
            ' These locals shadow the fields; the fields are reached only through Me.
            Dim _ir1, _ir2, _ic1, _ic2 As Integer

            ' Keeps the leading "=". Setting Text here re-enters this handler, and that second
            ' pass finds "=" already in place.
            If Me.Text.Length = 0 Then
                Me.Text = "="
                Me.SelectionStart = 1
            Else
                If Me.Text.Substring(0, 1) = "=" Then
                Else
                    Me.Text = Me.Text.Insert(0, "=")
                    ' Moves the caret one place right to make up for the inserted "=".
                    Me.SelectionStart = n1 + 1
                End If
            End If

            ' GetEditorLocation overwrites Me._ir2 through GetRect, so the old value is put back
            ' to compare against.
            Dim ir2Old As Integer = Me._ir2
            GetEditorLocation(Me.Text, _ir1, _ir2, _ic1, _ic2)
            Me._ir2 = ir2Old


            ' The target size is recomputed and growth restarted only when the covered range
            ' changed.
            If _ir1 <> Me._ir1 _
                Or _ir2 <> Me._ir2 _
                Or _ic1 <> Me._ic1 _
                Or _ic2 <> Me._ic2 Then
                'grow to segment
                Me._ir1 = _ir1 : Me._ir2 = _ir2
                Me._ic1 = _ic1 : Me._ic2 = _ic2
                Dim rect As Rectangle = Me.GetRect(_ir1, _ir2, _ic1, _ic2)
                rect.Width -= 1
                rect.Height -= 1
                Me._iWidth = rect.Width : Me._iHeight = rect.Height
                Me._tmr.Enabled = True
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _Owner_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _owner.KeyDown
        Try
            ' Enter pressed on the grid also commits an open edit.
            If e.KeyCode = Keys.Enter And Me.Visible = True Then
                Me.EndEdit(False)
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub _tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tmr.Tick
        Try
            ' Aspect ratio of the target. Width grows by Max(1, d) per tick while height grows by
            ' 1, so both finish at about the same tick. For 200x20, d = 10 and growth takes about
            ' 20 ticks.
            Dim d As Decimal = Me._iWidth / Me._iHeight

            If Me.Height < Me._iHeight Then
                Me.Height += 1
            End If

            If Me.Width < Me._iWidth Then
                Me.Width += Math.Max(1D, d)
            End If

            ' Stops the timer and snaps to the exact size, because the width step can overshoot.
            If Me.Height >= Me._iHeight And _
                Me.Width >= Me._iWidth Then
                Me._tmr.Enabled = False
                Me.Width = Me._iWidth : Me.Height = Me._iHeight
            End If
        Catch ex As Exception
            ' On any error growth stops and the editor keeps its current size.
            Me._tmr.Enabled = False
        End Try
    End Sub

    Private Sub GridEditor_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SelectionChanged
        Try
            ' Keeps the caret from moving in front of the "=".
            If Me.SelectionStart = 0 And Me.Text.Length <> 0 Then
                Me.SelectionStart = 1
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
End Namespace
