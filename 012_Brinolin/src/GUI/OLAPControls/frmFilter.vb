' A dialog for editing the filter settings held on an OLAPData object: removal of empty rows and
' columns, a filter mode with its numeric bounds, a tuple to filter on and a measure. The
' constructor fills the mode list and loads the cube's measures. On Load, and each time the form
' becomes visible, SetDefault copies the current settings into the controls. Apply runs IsValid,
' writes the controls back to the OLAPData object and test-runs the query through
' MDXBuilder.GETOLAPData. Only if that query succeeds does it set DirtyFlag, raise Changed and
' close. The tuple button switches between the normal layout and a compact one that shows only the
' tuple box and its button.
Imports Brinolin.GUI.Controls

Namespace GUI.OLAPControls
Public Class frmFilter

#Region "Global Declarations"

    ''' <summary>
    ''' Raised only by the Apply handler, after the new settings have produced a working query and
    ''' DirtyFlag has been set, so a handler can reread the OLAPData object.
    ''' </summary>
    Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)
    'constants
    Private Const MIN As Integer = -50000000
    Private Const MAX As Integer = 50000000
    '------------------------------------------------------------------------------------
    Private _od As Brinolin.OLAP.Data.OLAPData

#End Region

#Region "Initialize controls"

    ''' <summary>
    ''' These texts are the only link between the combo box and OLAPData.FilterMode; SetDefault,
    ''' IsValid, the Apply handler and cmbFilterTypes_SelectedIndexChanged all compare against the
    ''' same strings, so a renamed entry must be changed in every one of them.
    ''' </summary>
    Private Sub FillFilterTypes()
        Try
            cmbFilterTypes.Items.Add("None")
            cmbFilterTypes.Items.Add("Top Count")
            cmbFilterTypes.Items.Add("Bottom Count")
            cmbFilterTypes.Items.Add("Top Percent")
            cmbFilterTypes.Items.Add("Bottom Percent")
            cmbFilterTypes.Items.Add("Top Sum")
            cmbFilterTypes.Items.Add("Bottom Sum")
            cmbFilterTypes.Items.Add("Above")
            cmbFilterTypes.Items.Add("Below")
            cmbFilterTypes.Items.Add("Between")
            ' Selecting index 0 ("None") raises SelectedIndexChanged, which hides the value,
            ' measure and tuple controls.
            cmbFilterTypes.SelectedIndex = 0
        Catch ex As Exception
            ' Rethrows with the same message and keeps the caught exception as the inner
            ' exception, so the caller sees the original cause.
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub

#End Region

#Region "Public methods"

    ''' <summary>
    ''' The order matters: InitializeComponent must create the controls before they are filled, and
    ''' _od must be set before the measure query uses it.
    ''' </summary>
    Public Sub New(ByVal od As Brinolin.OLAP.Data.OLAPData)
        Try
            InitializeComponent()
            'new 17/01/2008
            Me._od = od
            FillFilterTypes()
            'fill measure illegal on 18/01/2008
            Dim cs As ADOMD.Cellset
            Dim i As Integer 'positions on measures dime
            Dim memb As ADOMD.Member
            Dim pos As ADOMD.Position
            ' Queries the members of the Measures dimension at level 0; each position on axis 0
            ' supplies the unique name of its first member, and SetDefault later selects
            ' FilterMeasure by matching one of these names.
            cs = Brinolin.OLAP.Data.MDXBuilder.GetMembersInLevel(_od, "Measures", String.Empty, 0)
            For i = 0 To cs.Axes.Item(0).Positions.Count - 1
                pos = cs.Axes.Item(0).Positions.Item(i)
                memb = pos.Members.Item(0)
                cmbMeasures.Items.Add(memb.UniqueName)
            Next i
            ' Resets the mode to "None" after the measure list is loaded, so the form opens with
            ' the value controls hidden until SetDefault applies the stored mode.
            cmbFilterTypes.SelectedIndex = 0
            General.AddDesc(Me, "Filter data")
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub

#End Region

#Region "Private methods"

    'finds out what are the current settings and sets the interface accordingly
    Private Sub SetDefault()

        ' Runs on Load and whenever the form becomes visible, so the controls always start from
        ' what _od holds now and not from edits that were never applied.
        Try
            'set filter types
            If _od.RemoveEmptyCols Then
                chkRemoveEmptyCols.Checked = True
            Else
                chkRemoveEmptyCols.Checked = False
            End If

            If _od.RemoveEmptyRows Then
                chkRemoveEmptyRows.Checked = True
            Else
                chkRemoveEmptyRows.Checked = False
            End If
            'check filter modes
            Select Case _od.GetFilterMode
                ' Each FilterMode maps to the same text that FillFilterTypes added; setting
                ' SelectedItem raises SelectedIndexChanged, which shows or hides the value boxes
                ' to match.
                Case Brinolin.OLAP.Data.OLAPData.FilterMode.Above
                    cmbFilterTypes.SelectedItem = "Above"
                Case Brinolin.OLAP.Data.OLAPData.FilterMode.Below
                    cmbFilterTypes.SelectedItem = "Below"
                Case Brinolin.OLAP.Data.OLAPData.FilterMode.Between
                    cmbFilterTypes.SelectedItem = "Between"
                Case Brinolin.OLAP.Data.OLAPData.FilterMode.BottomCount
                    cmbFilterTypes.SelectedItem = "Bottom Count"
                Case Brinolin.OLAP.Data.OLAPData.FilterMode.BottomPercent
                    cmbFilterTypes.SelectedItem = "Bottom Percent"
                Case Brinolin.OLAP.Data.OLAPData.FilterMode.BottomSum
                    cmbFilterTypes.SelectedItem = "Bottom Sum"
                Case Brinolin.OLAP.Data.OLAPData.FilterMode.None
                    cmbFilterTypes.SelectedItem = "None"
                Case Brinolin.OLAP.Data.OLAPData.FilterMode.TopCount
                    cmbFilterTypes.SelectedItem = "Top Count"
                Case Brinolin.OLAP.Data.OLAPData.FilterMode.TopPercent
                    cmbFilterTypes.SelectedItem = "Top Percent"
                Case Brinolin.OLAP.Data.OLAPData.FilterMode.TopSum
                    cmbFilterTypes.SelectedItem = "Top Sum"
            End Select
            'if a filter mode is selected
            If _od.GetFilterMode <> Brinolin.OLAP.Data.OLAPData.FilterMode.None Then
                'set lower and higher values
                txtLowerValue.Text = _od.FilterLowerValue
                ' Only Between uses an upper bound, so for any other mode the upper box keeps
                ' whatever text it already had.
                If _od.GetFilterMode = Brinolin.OLAP.Data.OLAPData.FilterMode.Between Then
                    txtUpperValue.Text = _od.FilterUpperValue
                End If
                'set tuple and measure if able
                txtTuple.Text = _od.FilterTuple
                ' If "Measures" appears in the tuple text after its first character, the measure
                ' combo is disabled; otherwise the stored measure is selected by its unique name.
                If txtTuple.Text.IndexOf("Measures") > 0 Then
                    cmbMeasures.Enabled = False 'illegal
                Else
                    cmbMeasures.SelectedItem = Me._od.FilterMeasure 'legal
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try

    End Sub

    'checks if filter type and lower and upper values are right
    Private Function IsValid() As Boolean

        ' Checks run in order, and each one is guarded by "And valid", so only the first failure
        ' shows a message box and later checks are skipped; the result is False after any failure.
        Try
            Dim valid As Boolean = True
            Dim tmp As Double
            Dim tmp2 As Double
            Dim filterType As String
            filterType = CStr(Me.cmbFilterTypes.SelectedItem)
            ' "None" skips every check, including the tuple check, so it is always valid.
            If filterType <> "None" Then
                Select Case filterType
                    ' Above and Below accept negative values within MIN..MAX, but Top Sum and
                    ' Bottom Sum also reject values below zero; for example "-5" passes the MIN
                    ' check and then fails as a sum.
                    Case "Top Sum", "Bottom Sum", "Above", "Below"
                        'check lower value
                        If ClientHelper.IsNumberValid(System.Globalization.NumberStyles.Float, Me.txtLowerValue.Text, tmp) And valid Then
                            If tmp < MIN And valid Then
                                MessageBox.Show("The number you have entered is too small.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                valid = False
                            End If
                            If tmp > MAX And valid Then
                                MessageBox.Show("The number you have entered is too large.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                valid = False
                            End If
                            If (filterType = "Top Sum" Or filterType = "Bottom Sum") And valid Then
                                If tmp < 0 Then
                                    MessageBox.Show("Value cannot be less than zero.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    valid = False
                                End If
                            End If
                        Else
                            MessageBox.Show("The number you have entered is not numeric.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            valid = False
                        End If
                    ' Counts are checked with NumberStyles.Integer, which is why the failure
                    ' message also mentions decimals; a value such as "-3" passes MIN and then
                    ' fails the check below zero.
                    Case "Top Count", "Bottom Count"
                        If ClientHelper.IsNumberValid(System.Globalization.NumberStyles.Integer, Me.txtLowerValue.Text, tmp) And valid Then
                            If tmp < MIN And valid Then
                                MessageBox.Show("The number you have entered is too small.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                valid = False
                            End If
                            If tmp > MAX And valid Then
                                MessageBox.Show("The number you have entered is too large.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                valid = False
                            End If
                            'check if lower value is zero
                            If valid Then
                                If tmp < 0 Then
                                    MessageBox.Show("Value cannot be less than zero.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    valid = False
                                End If
                            End If
                        Else
                            MessageBox.Show("The number you have entered is not numeric or it is numeric and contain decimals.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            valid = False
                        End If
                    ' Percentages must lie between 0 and 100 inclusive, so "100" passes and "150"
                    ' gives "too large"; MIN and MAX are not used here.
                    Case "Top Percent", "Bottom Percent"
                        If ClientHelper.IsNumberValid(System.Globalization.NumberStyles.Float, Me.txtLowerValue.Text, tmp) And valid Then
                            If tmp < 0 And valid Then
                                MessageBox.Show("The number you have entered is too small.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                valid = False
                            End If
                            If tmp > 100 And valid Then
                                MessageBox.Show("The number you have entered is too large.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                valid = False
                            End If
                        Else
                            MessageBox.Show("The number you have entered is not numeric.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            valid = False
                        End If
                    ' Between checks both bounds and then their order; tmp holds the lower value
                    ' and tmp2 the upper value.
                    Case "Between"
                        'check lower value
                        If ClientHelper.IsNumberValid(System.Globalization.NumberStyles.Float, Me.txtLowerValue.Text, tmp) And valid Then
                            If tmp < MIN And valid Then
                                MessageBox.Show("The number you have entered is too small.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                valid = False
                            End If
                            If tmp > MAX And valid Then
                                MessageBox.Show("The number you have entered is too large.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                valid = False
                            End If
                        Else
                            MessageBox.Show("The number you have entered is not numeric.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            valid = False
                        End If
                        'check upper value
                        If ClientHelper.IsNumberValid(System.Globalization.NumberStyles.Float, Me.txtUpperValue.Text, tmp2) And valid Then
                            If tmp2 < MIN And valid Then
                                MessageBox.Show("The number you have entered is too small.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                valid = False
                            End If
                            If tmp2 > MAX And valid Then
                                MessageBox.Show("The number you have entered is too large.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                valid = False
                            End If
                        Else
                            If valid Then
                                MessageBox.Show("The number you have entered is not numeric.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                valid = False
                            End If
                        End If
                        'check you are not comparing a value higher than the higher value
                        If tmp > tmp2 And valid Then
                            MessageBox.Show("Lower value cannot be higher than upper value.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            valid = False
                        End If
                End Select
                ' Every mode other than None needs a non-empty tuple; the measure selection is not
                ' checked.
                If Me.txtTuple.Text.Length = 0 And valid Then
                    MessageBox.Show("You have not entered a member or members to filter on.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    valid = False
                End If
            End If
            Return valid
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try

    End Function

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Handles cmdClose and closes without writing anything to _od, so unapplied edits are lost and
    ''' SetDefault restores the stored state when the form is shown again.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles cmdApply; the steps run in this order: validate, write the settings to _od, test the
    ''' query, then commit and close.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Try
            'check if parameters are valid
            If Not IsValid() Then Exit Sub
            ' Holds the result of the test query only; the cellset is not used after the query
            ' succeeds.
            Dim cs As ADOMD.Cellset
            'set filtering
            If chkRemoveEmptyCols.Checked Then
                _od.RemoveEmptyCols = True
            Else
                _od.RemoveEmptyCols = False
            End If

            If chkRemoveEmptyRows.Checked Then
                _od.RemoveEmptyRows = True
            Else
                _od.RemoveEmptyRows = False
            End If
            'set filtering mode
            Dim tmp As Object
            ' The selected text is mapped back to FilterMode with the same strings that
            ' FillFilterTypes added.
            tmp = Me.cmbFilterTypes.SelectedItem
            Select Case tmp
                Case "None"
                    _od.SetFilterMode(Brinolin.OLAP.Data.OLAPData.FilterMode.None)
                Case "Top Count"
                    _od.SetFilterMode(Brinolin.OLAP.Data.OLAPData.FilterMode.TopCount)
                Case "Bottom Count"
                    _od.SetFilterMode(Brinolin.OLAP.Data.OLAPData.FilterMode.BottomCount)
                Case "Top Percent"
                    _od.SetFilterMode(Brinolin.OLAP.Data.OLAPData.FilterMode.TopPercent)
                Case "Bottom Percent"
                    _od.SetFilterMode(Brinolin.OLAP.Data.OLAPData.FilterMode.BottomPercent)
                Case "Top Sum"
                    _od.SetFilterMode(Brinolin.OLAP.Data.OLAPData.FilterMode.TopSum)
                Case "Bottom Sum"
                    _od.SetFilterMode(Brinolin.OLAP.Data.OLAPData.FilterMode.BottomSum)
                Case "Above"
                    _od.SetFilterMode(Brinolin.OLAP.Data.OLAPData.FilterMode.Above)
                Case "Below"
                    _od.SetFilterMode(Brinolin.OLAP.Data.OLAPData.FilterMode.Below)
                Case "Between"
                    _od.SetFilterMode(Brinolin.OLAP.Data.OLAPData.FilterMode.Between)
            End Select

            'set tuple
            If _od.FilterType <> Brinolin.OLAP.Data.OLAPData.FilterMode.None Then
                _od.FilterTuple = Me.txtTuple.Text
                ' If no measure is selected, SelectedItem is Nothing and that value is stored as
                ' it is.
                _od.FilterMeasure = Me.cmbMeasures.SelectedItem
                Dim num As Double
                Dim num2 As Double
                Select Case _od.FilterType
                    Case Brinolin.OLAP.Data.OLAPData.FilterMode.TopCount, Brinolin.OLAP.Data.OLAPData.FilterMode.BottomCount
                        ' Count values are rounded to a whole number with Math.Round before they
                        ' are stored, so a parsed 3 is stored as 3.
                        num = ClientHelper.ParseDouble(Me.txtLowerValue.Text, System.Globalization.NumberStyles.Integer)
                        _od.FilterLowerValue = Math.Round(num, 0)
                    ' These modes store the lower value exactly as parsed, for example 12.5 for a
                    ' percentage; FilterUpperValue is left unchanged.
                    Case Brinolin.OLAP.Data.OLAPData.FilterMode.TopSum, Brinolin.OLAP.Data.OLAPData.FilterMode.BottomSum, Brinolin.OLAP.Data.OLAPData.FilterMode.TopPercent, Brinolin.OLAP.Data.OLAPData.FilterMode.BottomPercent, Brinolin.OLAP.Data.OLAPData.FilterMode.Above, Brinolin.OLAP.Data.OLAPData.FilterMode.Below
                        num = ClientHelper.ParseDouble(txtLowerValue.Text, System.Globalization.NumberStyles.Float)
                        _od.FilterLowerValue = num
                    ' Only Between writes both bounds.
                    Case Brinolin.OLAP.Data.OLAPData.FilterMode.Between
                        num = ClientHelper.ParseDouble(txtLowerValue.Text, System.Globalization.NumberStyles.Float)
                        num2 = ClientHelper.ParseDouble(txtUpperValue.Text, System.Globalization.NumberStyles.Float)
                        _od.FilterLowerValue = num
                        _od.FilterUpperValue = num2
                End Select
            End If
            Try
                ' Runs the query with the new settings before they are committed; on failure the
                ' base exception's message is shown, FilterType is reset to None and the form
                ' stays open, while the empty-row and empty-column flags, the tuple, the measure
                ' and the values already written stay on _od.
                cs = Brinolin.OLAP.Data.MDXBuilder.GETOLAPData(Me._od, False)
            Catch ex As Exception
                MessageBox.Show("There is an error in the query:" & vbCrLf & vbCrLf & ex.GetBaseException.Message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _od.FilterType = Brinolin.OLAP.Data.OLAPData.FilterMode.None
                Exit Sub
            End Try
            ' DirtyFlag is set and Changed is raised before Close, so event handlers see the
            ' updated _od while the form still exists.
            _od.DirtyFlag = True
            RaiseEvent Changed(Me, New System.EventArgs)
            Me.Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the controls from _od each time the form is shown again, for example after a
    ''' hidden form is reopened; on the first show, Load also calls SetDefault.
    ''' </summary>
    Private Sub frmFilter_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Try
            If Me.Visible Then
                SetDefault()
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub frmFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SetDefault()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the value, measure and tuple controls for every mode except None, then shows the upper
    ''' box only for Between. It is also called directly with Nothing arguments, so it must not use
    ''' sender or e.
    ''' </summary>
    Private Sub cmbFilterTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFilterTypes.SelectedIndexChanged
        Try
            'First establish whether any filtering is instances
            If Me.cmbFilterTypes.SelectedItem = "None" Then
                Me.txtUpperValue.Visible = False
                Me.txtLowerValue.Visible = False
                cmbMeasures.Visible = False
                Me.txtTuple.Visible = False
                Me.picSelectTuple.Visible = False
                Me.lblMeasure.Visible = False
                Me.lblTuple.Visible = False
            Else
                Me.txtUpperValue.Visible = True
                Me.txtLowerValue.Visible = True
                cmbMeasures.Visible = True
                Me.txtTuple.Visible = True
                Me.picSelectTuple.Visible = True
                Me.lblMeasure.Visible = True
                Me.lblTuple.Visible = True
            End If
            'Now if Between is the selected option, instantiate the top value of the filter
            If Me.cmbFilterTypes.SelectedItem = "Between" Then
                Me.txtUpperValue.Visible = True
            Else
                Me.txtUpperValue.Visible = False
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Tuple selection"

    ''' <summary>
    ''' Sets Visible on every control directly in the form's Controls collection, then always keeps
    ''' the tuple box and its button visible, whatever the argument.
    ''' </summary>
    Private Sub HideControls(ByVal Visible As Boolean)
        Dim c As Control
        'Guard
        Try
            For Each c In Me.Controls
                c.Visible = Visible
            Next
            'now set some exceptions
            Me.txtTuple.Visible = True
            Me.picSelectTuple.Visible = True

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the layout based on txtTuple.Left: a non-zero Left means the normal layout, so the
    ''' form switches to the compact one; a Left of 0 means the compact layout, so it switches back.
    ''' </summary>
    Private Sub PicSelectTuple_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSelectTuple.Click
        Try
            ' Layout is suspended so that all the position and size changes below are applied
            ' together by ResumeLayout.
            Me.SuspendLayout()
            If Me.txtTuple.Left <> 0 Then
                Me.HideControls(False)
                Me.txtTuple.Left = 0
                Me.txtTuple.Top = 0
                ' In the compact layout the tuple box spans the form width minus 26 pixels, and
                ' the button sits in that 26-pixel strip at the right.
                Me.txtTuple.Width = Me.Width - 26
                Me.picSelectTuple.Top = 0
                Me.picSelectTuple.Left = Me.Width - 26
                ' The height is two tuple-box heights plus 6 pixels, which leaves room for only
                ' the one row of controls.
                Me.Height = Me.txtTuple.Height * 2 + 6
            Else
                HideControls(True)
                'now make sure the filter criteria have priority
                cmbFilterTypes_SelectedIndexChanged(Nothing, Nothing)
                ' These fixed positions and sizes restore the normal layout (tuple at 8,144, width
                ' 256, button at 268, form height 320), so they must match the designer layout if
                ' it changes.
                Me.txtTuple.Left = 8
                Me.txtTuple.Top = 144
                Me.txtTuple.Width = 256
                Me.picSelectTuple.Top = 144
                Me.picSelectTuple.Left = 268
                Me.Height = 320
            End If
            Me.ResumeLayout(True)
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
