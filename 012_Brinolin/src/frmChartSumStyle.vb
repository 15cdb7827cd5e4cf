' Shows the styles of a ChartSumStyleList in a one-column grid and edits them. Grid row n,
' counting from 1 after the header, stands for list item n-1, and every add or delete changes both
' together so the two stay in step. Selecting a row copies its colors into the combo boxes.
' Changing a combo, the font dialog or an in-cell rename writes back to the style under the
' selected row. Renames pass through ValidateEdit first, which rejects empty and duplicate names.
Imports C1.Win.C1FlexGrid
Public Class frmChartSumStyle

    Private _styles As ChartSumStyleList

    Sub New(ByVal styleList As ChartSumStyleList)
        MyBase.New()
        ' InitializeComponent must run before Initialize, because Initialize sets up the grid and
        ' combo controls that it creates.
        Me.InitializeComponent()
        _styles = styleList
        Me.Initialize()
    End Sub

#Region " Initializers "

    Private Sub Initialize()
        Try
            ' The grid is cut back to just the header row, and Cols.Fixed is 0 so the one column
            ' can be edited for renaming.
            Me.flxStyles.Rows.Count = 1
            Me.flxStyles.Cols.Count = 1
            Me.flxStyles.Rows.Fixed = 1
            Me.flxStyles.Cols.Fixed = 0
            Me.flxStyles.ExtendLastCol = True
            Me.flxStyles.Styles.Focus.BackColor = Color.LightSteelBlue
            Me.flxStyles.SetData(0, 0, "Style")
            Me.flxStyles.FocusRect = FocusRectEnum.None

            ' The color and font controls stay disabled until Loadstyles finds at least one style
            ' to edit.
            Me.EnableStyleControls(False)

            Me.Loadstyles()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub EnableStyleControls(ByVal enabled As Boolean)
        Try
            Me.cmbBackColor.Enabled = enabled
            Me.cmbBorderColor.Enabled = enabled
            Me.cmdFont.Enabled = enabled
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Sub Loadstyles()
        Try
            Dim style As ChartSumStyle
            Dim rowidx As Integer
            ' Rows are added in list order, so with three styles, list index 2 lands in grid row
            ' 3.
            For Each style In _styles
                Me.flxStyles.Rows.Add()
                rowidx = Me.flxStyles.Rows.Count - 1
                Me.flxStyles.SetData(rowidx, 0, style.StyleName)
            Next

            If Me.flxStyles.Rows.Count > 1 Then
                ' Selecting the first data row gives the style controls a target once they are
                ' enabled.
                Me.flxStyles.Select(1, 0)
                Me.EnableStyleControls(True)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
#End Region

    Sub AddStyle()
        Try
            ' The new style takes its colors from the current combo selections and its font from
            ' the form.
            Dim colSum As New ChartSumStyle
            colSum.BackColor = Color.FromName(Me.cmbBackColor.SelectedItem)
            colSum.BorderColor = Color.FromName(Me.cmbBorderColor.SelectedItem)
            colSum.Font = Me.Font
            ' The style is added to the list and a row is added to the grid together, which keeps
            ' row = index + 1 for the new entry.
            _styles.Add(colSum)

            Me.flxStyles.Rows.Add()
            Me.flxStyles.RowSel = Me.flxStyles.Rows.Count - 1

            ' Editing opens on the new row so the user types the name; ValidateEdit and AfterEdit
            ' then store it as StyleName.
            Me.flxStyles.StartEditing(Me.flxStyles.RowSel, 0)

            Me.EnableStyleControls(True)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Function GetSelectedStyle() As ChartSumStyle
        Try
            ' Gives Nothing for the header row, for no selection, or for a row past the end.
            ' Otherwise grid row 3 maps to _styles(2). Each caller checks for Nothing.
            If flxStyles.RowSel > 0 And flxStyles.RowSel < flxStyles.Rows.Count Then
                Dim style As ChartSumStyle
                style = _styles(flxStyles.RowSel - 1)
                Return style
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Sub DeleteStyle(ByVal style As String)
        Try
            Dim chartSum As ChartSumStyle
            Dim row As Integer
            Dim idx As Integer

            'row 0 is the header row, so everything starts from 1
            For idx = 0 To _styles.Count - 1
                chartSum = _styles(idx)

                ' Matching is an exact, case-sensitive string comparison, and only the first match
                ' is removed. A name not in the list leaves both grid and list unchanged.
                If chartSum.StyleName.Equals(style) Then
                    row = idx + 1
                    ' The grid row is removed using the index found before the list item is
                    ' removed, so both drop the same position.
                    Me.flxStyles.Rows.Remove(row)
                    _styles.Remove(chartSum)
                    Exit Sub
                End If
            Next idx
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#Region " Event Handlers "
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub cmdAddStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddStyle.Click
        Try
            Me.AddStyle()
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub cmdDeleteStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteStyle.Click
        Try
            If Me.flxStyles.RowSel > 0 And Me.flxStyles.RowSel < Me.flxStyles.Rows.Count Then
                Dim style As String
                ' The style is found by the name in the cell, not by row index; DeleteStyle then
                ' searches the list for it.
                style = Me.flxStyles.GetData(Me.flxStyles.RowSel, 0)
                Me.DeleteStyle(style)

                If Me.flxStyles.Rows.Count > 1 Then
                    ' After a delete the last remaining row is selected; with three styles,
                    ' deleting any one leaves rows 1 and 2, and row 2 is selected.
                    Me.flxStyles.Select(Me.flxStyles.Rows.Count - 1, 0, True)
                Else
                    Me.EnableStyleControls(False)
                End If
            End If
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub flxStyles_AfterSelChange(ByVal sender As Object, ByVal e As RangeEventArgs) Handles flxStyles.AfterSelChange
        Try
            Dim style As ChartSumStyle

            style = Me.GetSelectedStyle
            If style Is Nothing Then Exit Sub

            ' The combo items are color names, so Color.Name is used to pick the matching entry;
            ' this raises SelectedIndexChanged, which writes the same color back.
            Me.cmbBackColor.SelectedItem = style.BackColor.Name
            Me.cmbBorderColor.SelectedItem = style.BorderColor.Name
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub cmdFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFont.Click
        Try
            Dim style As ChartSumStyle

            style = Me.GetSelectedStyle
            If style Is Nothing Then Exit Sub

            Using dlg As New FontDialog
            ' The dialog opens on the style's current font, and the style changes only when the
            ' user confirms with OK.
            dlg.Font = style.Font
            Dim res As DialogResult = dlg.ShowDialog

            If res = DialogResult.OK Then
                style.Font = dlg.Font
            End If
            End Using
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub cmbBorderColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBorderColor.SelectedIndexChanged
        Try
            Dim style As ChartSumStyle
            style = Me.GetSelectedStyle
            If style Is Nothing Then Exit Sub

            style.BorderColor = Color.FromName(Me.cmbBorderColor.SelectedItem)
        Catch ex As Exception
            ' These color handlers rethrow instead of showing the error the way the other handlers
            ' do.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub cmbBackColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBackColor.SelectedIndexChanged
        Try
            Dim style As ChartSumStyle
            style = Me.GetSelectedStyle
            If style Is Nothing Then Exit Sub

            style.BackColor = Color.FromName(Me.cmbBackColor.SelectedItem)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub flxStyles_AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles flxStyles.AfterEdit
        Try
            Dim style As ChartSumStyle
            Dim name As String

            style = Me.GetSelectedStyle
            If style Is Nothing Then Exit Sub

            ' This runs after ValidateEdit has accepted the text, so the cell now holds the
            ' committed name.
            name = Me.flxStyles.GetData(Me.flxStyles.RowSel, 0)
            style.StyleName = name
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub flxStyles_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flxStyles.ValidateEdit
        Try
            If flxStyles.Editor.Text.Length = 0 Then
                MessageBox.Show("You have not specified a name for the style.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Cancelling keeps the editor open so the user can enter a name.
                e.Cancel = True
            Else
                Dim name As String
                name = Me.flxStyles.Editor.Text
                ' A name already in the list is accepted only when it equals the cell's current
                ' value, so committing an unchanged name passes.
                If _styles.Exists(name) And name <> Me.flxStyles.GetData(e.Row, 0) Then
                    MessageBox.Show("There already exists a style by this name.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                Else
                    e.Cancel = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
