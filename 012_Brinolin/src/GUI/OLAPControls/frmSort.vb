' Edits the sort settings held by an OLAPData instance. SetDefault copies the stored sort
' direction and tuple into the combo box, checkbox and text box whenever the form loads or its
' visibility changes. Apply validates the input and writes the tuple and one of five directions
' back. It then runs the query through MDXBuilder as a check: a failure sets SortDir to NONE and
' keeps the form open, while success sets DirtyFlag and closes. Clicking the tuple picture
' switches between the full layout and a compact strip.
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Data

Namespace GUI.OLAPControls
Public Class frmSort
    ''' <summary>
    ''' Held by reference, so every change made by Apply lands on the caller's object.
    ''' </summary>
    Private _od As OLAPData
    Public Sub New(ByVal od As OLAPData)
        MyBase.New()

        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            _od = od
            ' Starts at None so the combo box has a selection before SetDefault runs on load.
            cmbOrderDirection.SelectedItem = "None"
            General.AddDesc(Me, "Sort data")
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub SetDefault()
        Try
            Dim dir As OLAPData.SortDirection = _od.GetSortDirection
            ' Each direction maps to a combo item plus the checkbox. ASC and DESC check keep
            ' ordering, while BASC and BDESC leave it clear, so BDESC shows as Descending,
            ' unchecked.
            Select Case dir
                Case OLAPData.SortDirection.ASC
                    cmbOrderDirection.SelectedItem = "Ascending"
                    chkKeepOrdering.Checked = True
                Case OLAPData.SortDirection.BASC
                    cmbOrderDirection.SelectedItem = "Ascending"
                    chkKeepOrdering.Checked = False
                Case OLAPData.SortDirection.DESC
                    cmbOrderDirection.SelectedItem = "Descending"
                    chkKeepOrdering.Checked = True
                Case OLAPData.SortDirection.BDESC
                    cmbOrderDirection.SelectedItem = "Descending"
                    chkKeepOrdering.Checked = False
                Case OLAPData.SortDirection.NONE
                    cmbOrderDirection.SelectedItem = "None"
                    chkKeepOrdering.Checked = False
            End Select
            ' A leftover tuple is not shown when no sort is active.
            If _od.GetSortDirection <> OLAPData.SortDirection.NONE Then
                txtTuple.Text = _od.SortTuple
            Else
                txtTuple.Text = String.Empty
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub picSelectTuple_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picSelectTuple.Click
        Try
            Me.SuspendLayout()
            ' Left serves as the layout state. A nonzero value means the full layout is showing,
            ' so this branch switches to the compact one.
            If txtTuple.Left <> 0 Then
                HideControls(False)
                txtTuple.Left = 0
                txtTuple.Top = 0
                ' Leaves 26 pixels at the right edge for the picture, which is moved there just
                ' below.
                txtTuple.Width = Me.Width - 26
                picSelectTuple.Top = 0
                picSelectTuple.Left = Me.Width - 26
                ' Shrinks the form to about two text box heights so only the tuple strip remains.
                Me.Height = (txtTuple.Height * 2) + 6
            Else
                ' Restores the full layout using its fixed positions and a height of 224.
                HideControls(True)
                txtTuple.Left = 10
                txtTuple.Top = 80
                txtTuple.Width = 212
                picSelectTuple.Top = 81
                picSelectTuple.Left = 226
                Me.Height = 224
            End If
            Me.ResumeLayout(True)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    Private Sub HideControls(ByVal Visible As Boolean)
        Try
            Dim c As Control
            For Each c In Me.Controls
                c.Visible = Visible
            Next
            ' The loop sets every control, so the tuple box and the picture are forced back to
            ' visible after it.
            txtTuple.Visible = True
            picSelectTuple.Visible = True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Private Function IsValid() As Boolean
        Try
            IsValid = True
            ' Fails only when the tuple is empty and a direction other than None is chosen. For
            ' example, Ascending with blank text gives False.
            If txtTuple.Text.Length = 0 And cmbOrderDirection.SelectedItem <> "None" Then IsValid = False
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdApply.Click
        Try
            If Not IsValid() Then
                MessageBox.Show("You have not specified which member to sort on.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The tuple is stored before the direction and stays stored even if the test query
            ' below fails.
            _od.SortTuple = txtTuple.Text
            ' A checked box keeps ordering (ASC or DESC), an unchecked box gives BASC or BDESC,
            ' and None ignores the checkbox.
            If cmbOrderDirection.SelectedItem = "Ascending" And chkKeepOrdering.Checked = True Then
                _od.SetSortDirection(OLAPData.SortDirection.ASC)
            ElseIf cmbOrderDirection.SelectedItem = "Descending" And chkKeepOrdering.Checked = True Then
                _od.SetSortDirection(OLAPData.SortDirection.DESC)
            ElseIf cmbOrderDirection.SelectedItem = "Ascending" And chkKeepOrdering.Checked = False Then
                _od.SetSortDirection(OLAPData.SortDirection.BASC)
            ElseIf cmbOrderDirection.SelectedItem = "Descending" And chkKeepOrdering.Checked = False Then
                _od.SetSortDirection(OLAPData.SortDirection.BDESC)
            ElseIf cmbOrderDirection.SelectedItem = "None" Then
                _od.SetSortDirection(OLAPData.SortDirection.NONE)
            End If

            Try
                ' The cellset is not used afterwards. Running the query only checks that the new
                ' settings produce a working query.
                Dim cs As ADOMD.Cellset = Brinolin.OLAP.Data.MDXBuilder.GETOLAPData(_od, False)
            Catch ex As Exception
                MessageBox.Show("There is an error in the query:" & ControlChars.NewLine & ControlChars.NewLine & ex.GetBaseException().Message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Clears the sort and leaves the form open so the user can correct the input.
                ' DirtyFlag is not touched on this path.
                _od.SortDir = OLAPData.SortDirection.NONE
                Exit Sub
            End Try

            ' Reached only after the test query succeeds.
            _od.DirtyFlag = True
            Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Try
            Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    Private Sub frmSort_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            SetDefault()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Because settings are re-read on every visibility change, unapplied edits are replaced by the
    ''' stored values when the form shows again.
    ''' </summary>
    Private Sub frmSort_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Try
            SetDefault()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub cmbOrderDirection_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbOrderDirection.SelectedIndexChanged
        Try
            If cmbOrderDirection.SelectedItem = "None" Then
                ' With None no tuple is needed, which matches IsValid accepting an empty tuple in
                ' that case.
                txtTuple.Enabled = False
            Else
                txtTuple.Enabled = True
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
End Class
End Namespace
