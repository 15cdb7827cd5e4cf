' A dialog that edits the colors and font of an OLAPGrid. The constructor builds six color combo
' boxes in code, positions them and loads the "Data" colors into them. Picking a target in
' cmbColorObject makes SetColor reload the combos from that target's grid properties. Apply and OK
' hand the selected color names to ApplyFormatting, which writes them back to the grid and
' repaints it. The font and reset buttons change the grid at once, and every handler works through
' the _olapGrid reference passed to the constructor.
Imports Brinolin.GUI.Controls

Namespace GUI.OLAPControls
Friend Class frmFormatting

    Public Sub New(ByVal grid As OLAPGrid)
        MyBase.New()

        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            _olapGrid = grid

            ' The combos must exist before SelectedIndex is set below, because that raises
            ' cmbColorObject_SelectedIndexChanged, which enables, disables and fills these
            ' controls.
            m_cmbBGColor1 = New Brinolin.GUI.Controls.ColorComboBox
            m_cmbBGColor2 = New Brinolin.GUI.Controls.ColorComboBox
            m_cmbShadingBGColor1 = New Brinolin.GUI.Controls.ColorComboBox
            m_cmbShadingBGColor2 = New Brinolin.GUI.Controls.ColorComboBox
            m_cmbFG1Color = New Brinolin.GUI.Controls.ColorComboBox
            m_cmbFG2Color = New Brinolin.GUI.Controls.ColorComboBox

            Me.Controls.AddRange(New System.Windows.Forms.Control() {m_cmbBGColor1, m_cmbBGColor2, m_cmbFG1Color, m_cmbFG2Color, m_cmbShadingBGColor1, m_cmbShadingBGColor2})

            m_cmbBGColor1.Left = 16 : m_cmbBGColor1.Top = 107
            m_cmbBGColor2.Left = 160 : m_cmbBGColor2.Top = 107
            m_cmbShadingBGColor1.Left = 16 : m_cmbShadingBGColor1.Top = 195
            m_cmbShadingBGColor2.Left = 160 : m_cmbShadingBGColor2.Top = 195
            m_cmbFG1Color.Left = 314 : m_cmbFG1Color.Top = 107
            m_cmbFG2Color.Left = 314 : m_cmbFG2Color.Top = 195

            cmbColorObject.SelectedIndex = 0
            m_cmbShadingBGColor1.Enabled = False
            m_cmbShadingBGColor2.Enabled = False
            m_cmbFG2Color.Enabled = False
            chkShading.Checked = False
            ' chkShading is cleared first and SetColor then checks it again if the grid has
            ' ColorUnevenRows set, so the check box starts from the grid's state.
            SetColor("Data")

            General.AddDesc(Me, "Spreadsheet Options")
        Catch ex As System.Exception
            ' The exception is wrapped with the same message and the original kept as the inner
            ' exception, so a failed build reaches the caller instead of a half-built form.
            Throw New System.Exception(ex.Message, ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Fills the combo boxes by selecting each grid color's Name. Only "Data" loads the second,
    ''' shading set. The other targets clear chkShading and leave the shading combos as they were.
    ''' For an unknown string no combo changes, but the selector is still set to it.
    ''' </summary>
    Private Sub SetColor(ByVal sObject As String)


        With _olapGrid

            Select Case sObject
                Case "Data"
                    m_cmbBGColor1.SelectedItem = .ColorAlternate1Color1.Name
                    m_cmbBGColor2.SelectedItem = .ColorAlternate1Color2.Name
                    m_cmbFG1Color.SelectedItem = .ColorAlternate1FG.Name
                    ' Changing Checked raises chkShading_CheckedChanged, which enables or disables
                    ' the three shading combos to match.
                    If .ColorUnevenRows Then
                        chkShading.Checked = True
                    Else
                        chkShading.Checked = False
                    End If
                    ' The shading colors load even when shading is off, so they already show the
                    ' grid's values once the check box is ticked.
                    m_cmbShadingBGColor1.SelectedItem = .ColorAlternate2Color1.Name
                    m_cmbShadingBGColor2.SelectedItem = .ColorAlternate2Color2.Name
                    m_cmbFG2Color.SelectedItem = .ColorAlternate2FG.Name
                Case "Member"
                    m_cmbBGColor1.SelectedItem = .ColorMember1.Name
                    m_cmbBGColor2.SelectedItem = .ColorMember2.Name
                    m_cmbFG1Color.SelectedItem = .ColorMemberFG.Name
                    chkShading.Checked = False
                Case "Selected Member"
                    m_cmbBGColor1.SelectedItem = .ColorSelectedMember1.Name
                    m_cmbBGColor2.SelectedItem = .ColorSelectedMember2.Name
                    m_cmbFG1Color.SelectedItem = .ColorSelectedMemberFG.Name
                    chkShading.Checked = False
                Case "Bar Chart"
                    m_cmbBGColor1.SelectedItem = .ColorBar1.Name
                    m_cmbBGColor2.SelectedItem = .ColorBar2.Name
                    m_cmbFG1Color.SelectedItem = .ColorBarFG.Name
                    chkShading.Checked = False
                Case "Selection"
                    m_cmbBGColor1.SelectedItem = .ColorSelection1.Name
                    m_cmbBGColor2.SelectedItem = .ColorSelection2.Name
                    m_cmbFG1Color.SelectedItem = .ColorSelectionFG.Name
                    chkShading.Checked = False
            End Select

            ' If this changes the selection, the change handler calls SetColor again with the same
            ' value. That second call sets the same item, so no further event follows.
            cmbColorObject.SelectedItem = sObject

        End With

    End Sub

    ''' <summary>
    ''' Declared here rather than by the designer because the constructor creates, adds and
    ''' positions these six controls.
    ''' </summary>
    Friend WithEvents m_cmbBGColor1 As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents m_cmbBGColor2 As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents m_cmbShadingBGColor1 As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents m_cmbShadingBGColor2 As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents m_cmbFG1Color As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents m_cmbFG2Color As Brinolin.GUI.Controls.ColorComboBox

    ''' <summary>
    ''' Set once in the constructor and read by every handler. All edits go straight to this grid
    ''' instance.
    ''' </summary>
    Private _olapGrid As OLAPGrid

    ''' <summary>
    ''' Closes without writing the combos, so only changes already sent through Apply, Font or Reset
    ''' stay on the grid.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            Me.Close()
        Catch ex As System.Exception
            ClientHelper.HandleException(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Wired to cmdApply. The dialog stays open, and the wait cursor is restored in Finally even if
    ''' applying throws.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click

        Try
            Me.Cursor = Cursors.WaitCursor
            ApplyFormatting()
        Catch ex As System.Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Writes only the colors of the target now chosen in cmbColorObject. Edits to another target
    ''' are lost once the selector changes, because SetColor reloads the combos from the grid.
    ''' </summary>
    Private Sub ApplyFormatting()

        Try
            With _olapGrid
                Select Case CStr(cmbColorObject.SelectedItem)
                    Case "Member"
                        .ColorMember1 = Color.FromName(m_cmbBGColor1.SelectedItem)
                        .ColorMember2 = Color.FromName(m_cmbBGColor2.SelectedItem)
                        .ColorMemberFG = Color.FromName(m_cmbFG1Color.SelectedItem)
                    Case "Selected Member"
                        .ColorSelectedMember1 = Color.FromName(m_cmbBGColor1.SelectedItem)
                        .ColorSelectedMember2 = Color.FromName(m_cmbBGColor2.SelectedItem)
                        .ColorSelectedMemberFG = Color.FromName(m_cmbFG1Color.SelectedItem)
                    Case "Data"
                        .ColorAlternate1Color1 = Color.FromName(m_cmbBGColor1.SelectedItem)
                        .ColorAlternate1Color2 = Color.FromName(m_cmbBGColor2.SelectedItem)
                        .ColorAlternate1FG = Color.FromName(m_cmbFG1Color.SelectedItem)
                        ' With shading on, the second row set takes its own combos. With shading
                        ' off it copies the first set, so both row sets look alike and
                        ' ColorUnevenRows is cleared.
                        If chkShading.Checked Then
                            .ColorAlternate2Color1 = Color.FromName(m_cmbShadingBGColor1.SelectedItem)
                            .ColorAlternate2Color2 = Color.FromName(m_cmbShadingBGColor2.SelectedItem)
                            .ColorAlternate2FG = Color.FromName(m_cmbFG2Color.SelectedItem)
                            .ColorUnevenRows = True
                        Else
                            .ColorAlternate2Color1 = Color.FromName(m_cmbBGColor1.SelectedItem)
                            .ColorAlternate2Color2 = Color.FromName(m_cmbBGColor2.SelectedItem)
                            .ColorAlternate2FG = Color.FromName(m_cmbFG1Color.SelectedItem)
                            .ColorUnevenRows = False
                        End If
                    Case "Bar Chart"
                        .ColorBar1 = Color.FromName(m_cmbBGColor1.SelectedItem)
                        .ColorBar2 = Color.FromName(m_cmbBGColor2.SelectedItem)
                        .ColorBarFG = Color.FromName(m_cmbFG1Color.SelectedItem)
                    Case "Selection"
                        .ColorSelection1 = Color.FromName(m_cmbBGColor1.SelectedItem)
                        .ColorSelection2 = Color.FromName(m_cmbBGColor2.SelectedItem)
                        .ColorSelectionFG = Color.FromName(m_cmbFG1Color.SelectedItem)
                End Select

            End With

            ' Repaints so the new colors show at once.
            _olapGrid.Refresh()

        Catch ex As System.Exception
            ' Errors are handled here and not rethrown, so callers such as cmdOK_Click_1 carry on
            ' and close even after a failed apply.
            ClientHelper.HandleException(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Takes effect at once, without Apply. The dialog opens on the grid's current font, and any
    ''' result other than Cancel is applied.
    ''' </summary>
    Private Sub cmdFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFont.Click

        Try
            With _olapGrid
                Dim dlgFont As New FontDialog
                dlgFont.Font = .Font
                If dlgFont.ShowDialog <> DialogResult.Cancel Then
                    .Font = dlgFont.Font
                    ' Redraws the cells in the visible range from TopRow/LeftCol to
                    ' BottomRow/RightCol so they pick up the new font before the repaint.
                    .DisplayData(.GetCellRange(.TopRow, .LeftCol, .BottomRow, .RightCol))
                    .Refresh()
                End If
            End With
        Catch ex As System.Exception
            ClientHelper.HandleException(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Keeps the three shading-set combos enabled only while the check box is ticked. It is also
    ''' called directly with Nothing arguments to resync them.
    ''' </summary>
    Private Sub chkShading_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShading.CheckedChanged
        Try
            If chkShading.Checked Then
                m_cmbShadingBGColor1.Enabled = True
                m_cmbShadingBGColor2.Enabled = True
                m_cmbFG2Color.Enabled = True
            Else
                m_cmbShadingBGColor1.Enabled = False
                m_cmbShadingBGColor2.Enabled = False
                m_cmbFG2Color.Enabled = False
            End If
        Catch ex As System.Exception
            ClientHelper.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The target order matters: the enable states are set first and then the colors are loaded.
    ''' </summary>
    Private Sub cmbColorObject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbColorObject.SelectedIndexChanged
        Try
            ' Only "Data" supports a second shading set, so the check box is usable just for that
            ' target.
            If Not cmbColorObject.SelectedItem = "Data" Then
                chkShading.Enabled = False
                m_cmbShadingBGColor1.Enabled = False
                m_cmbShadingBGColor2.Enabled = False
            Else
                chkShading.Enabled = True
                m_cmbShadingBGColor1.Enabled = True
                m_cmbShadingBGColor2.Enabled = True
            End If
            ' This call sets the final enabled state of all three shading combos from
            ' chkShading.Checked, so it overrides the two shading backgrounds set just above. It
            ' also covers m_cmbFG2Color, which the branches leave alone.
            chkShading_CheckedChanged(Nothing, Nothing)
            ' SetColor may then change chkShading.Checked. For non-Data targets it clears it,
            ' which raises CheckedChanged and disables the shading combos again.
            SetColor(cmbColorObject.SelectedItem)
        Catch ex As System.Exception
            ClientHelper.HandleException(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Unapplied combo edits are discarded. The grid's default formatting is reloaded into the
    ''' combos for the current target, then the grid repaints.
    ''' </summary>
    Private Sub cmdResetToDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            _olapGrid.SetDefaultFormatting()
            SetColor(cmbColorObject.SelectedItem)
            _olapGrid.Refresh()
        Catch ex As System.Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Applies the current target's colors and closes. ApplyFormatting handles its own errors, so
    ''' Close still runs when applying fails.
    ''' </summary>
    Private Sub cmdOK_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ApplyFormatting()
            Close()
        Catch ex As System.Exception
            ClientHelper.HandleException(ex)
        End Try


    End Sub

End Class
End Namespace
