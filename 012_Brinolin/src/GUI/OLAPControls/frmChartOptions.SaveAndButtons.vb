' Holds the chart options dialog's code for saving and its buttons: Save moves every control value
' onto the shared _OLAPChart, and the button handlers call it, reset the chart, or fill the text
' boxes Save reads later. Save first stores the grid's current series and checks whether the
' chart-type mix is allowed. Only then does it apply the chart, axes and legend tabs in order.
' Typed values are parsed and range-checked; a value that fails keeps the chart's previous
' setting. Any exception goes to ClientHelper.HandleException, and the cursor is reset in Finally
' blocks.
#Region " Imports "

Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Controls
Imports Dundas.Charting.WinControl

#End Region

Namespace GUI.OLAPControls

Partial Public Class frmChartOptions
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Save "

    ''' <summary>
    ''' Applies all dialog settings to _OLAPChart. It returns early, with nothing applied, when the
    ''' chart-type combination is refused. Exceptions are caught here and not rethrown, so callers
    ''' cannot tell that a save failed partway: settings before the failing line stay applied and
    ''' later ones do not.
    ''' </summary>
    Public Sub Save()

        Try

            '.. Save the settings from the current series
            _chartSettingsGrid.SaveCurrentSetting()

            ' The grid has just saved its current series, so edits still open on screen are
            ' included in this check.
            If IsChartCombinationAllowed() = False Then

                MessageBox.Show( _
                    "This combination of chart types is not allowed." & ControlChars.NewLine & _
                    ControlChars.NewLine & _
                    "You cannot for example mix a bar chart and a column chart in the same chart.", _
                    "Claudia 2005", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information)

                Exit Sub

            End If

            Me.Cursor = Cursors.WaitCursor

            ' Records the selected tab on the chart object. TabControl1_SelectedIndexChanged does
            ' the same whenever the tab changes.
            _OLAPChart.ChartOptionsTabpage = CType(TabControl1.SelectedIndex, Byte)

            Dim area As String = "ChartArea1"

            '.. Save settings for all series in the current object to the object itself
            SaveSeriesSettings()

            '.. Update the chart with the settings
            '.. Chart tab

            _OLAPChart.BorderSkin.SkinStyle = [Enum].Parse(GetType(BorderSkinStyle), cmbChartAppearance.SelectedItem.ToString())

            _OLAPChart.BackColor = Color.FromName(cmbChartAppearanceColor1.SelectedItem)
            _OLAPChart.BackGradientEndColor = Color.FromName(cmbChartAppearanceColor2.SelectedItem)
            ' Enum.Parse throws if the selected text is not a member name. The outer Catch then
            ' stops Save here, leaving the remaining settings unapplied.
            _OLAPChart.BackGradientType = [Enum].Parse(GetType(GradientType), cmbChartAppearanceGradient.SelectedItem)

            _OLAPChart.GetChartArea.BackColor = Color.FromName(cmbChartAreaAppearanceColor1.SelectedItem)
            _OLAPChart.GetChartArea.BackGradientEndColor = Color.FromName(cmbChartAreaAppearanceColor2.SelectedItem)
            _OLAPChart.GetChartArea.BackGradientType = [Enum].Parse(GetType(GradientType), cmbChartAreaAppearanceGradient.SelectedItem)

            _OLAPChart.ShowSum = chkShowSum.Checked

            Dim davNumber As Double
            Dim bValid As Boolean

            ' The Integer style plus surrounding whitespace allows text such as " -45 " but no
            ' decimal point.
            bValid = ClientHelper.IsNumberValid( _
                    Globalization.NumberStyles.Integer Or Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite, _
                    txtXAxisFontangle.Text, _
                    davNumber)

            If bValid = True Then
                ' Angles outside -90..90 are ignored without a message. For example 45 is applied,
                ' while 120 leaves the current X label angle as it was.
                If davNumber >= CType(-90, Double) And davNumber <= CType(90, Double) Then
                    _OLAPChart.GetChartArea.AxisX.LabelStyle.FontAngle = CShort(davNumber)
                End If
            End If

            bValid = ClientHelper.IsNumberValid( _
                        Globalization.NumberStyles.Integer Or Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite, _
                        txtYAxisFontangle.Text, _
                        davNumber)

            If bValid = True Then
                If davNumber >= CType(-90, Double) And davNumber <= CType(90, Double) Then
                    _OLAPChart.GetChartArea.AxisY.LabelStyle.FontAngle = CShort(davNumber)
                End If
            End If

            ' Float style, so fractional intervals such as "2.5" are accepted for the Y axis.
            bValid = ClientHelper.IsNumberValid( _
                        Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite, _
                        txtInterval.Text, _
                        davNumber)

            If bValid = True Then
                If davNumber >= CType(-7.922816251426434E+28, Double) And davNumber <= CType(7.922816251426434E+28, Double) Then
                    _OLAPChart.ChartAreas("ChartArea1").AxisY.Interval = davNumber
                End If
            End If

            _OLAPChart.ChartAreas("Default").CursorX.UserEnabled = chkCursorOnXAxis.Checked
            _OLAPChart.ChartAreas("Default").CursorY.UserEnabled = chkEnableCursorOnYAxis.Checked

            _OLAPChart.ChartAreas("Default").AxisX.MajorGrid.Enabled = chkXAxisGridLines.Checked
            _OLAPChart.ChartAreas("Default").AxisY.MajorGrid.Enabled = chkYAxisGridLines.Checked

            ' NaN for both limits clears any fixed range so the chart scales the Y axis itself.
            ' _bAutoscale keeps the checkbox state below.
            If chkAutoscale.Checked = True Then
                _OLAPChart.ChartAreas("Default").AxisY.Minimum = System.Double.NaN
                _OLAPChart.ChartAreas("Default").AxisY.Maximum = System.Double.NaN
            Else
                Dim minNumber As Double
                Dim maxNumber As Double
                Dim bValidMin As Boolean
                Dim bValidMax As Boolean

                bValidMin = ClientHelper.IsNumberValid( _
                            Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite, _
                            txtYAxisMin.Text, _
                            minNumber)

                bValidMax = ClientHelper.IsNumberValid( _
                            Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite, _
                            txtYAxisMax.Text, _
                            maxNumber)

                ' Both limits must parse and min must be below max. With min 10 and max 5 nothing
                ' is set and the axis keeps its previous limits.
                If bValidMin = True And bValidMax = True And minNumber < maxNumber Then
                    If minNumber >= CType(-7.922816251426434E+28, Double) And maxNumber <= CType(7.922816251426434E+28, Double) Then
                        _OLAPChart.ChartAreas("Default").AxisY.Minimum = minNumber
                        _OLAPChart.ChartAreas("Default").AxisY.Maximum = maxNumber
                    End If
                End If
            End If


            _bAutoscale = chkAutoscale.Checked

            If txtBackgroundImage.Text.Length <> 0 Then

                ' Loading the file with Image.FromFile checks that it is a readable image.
                ' Disposing it at once releases the file before the chart is given the path. Any
                ' failure clears the background image instead.
                If System.IO.File.Exists(txtBackgroundImage.Text) = True Then
                    Try
                        Dim bmp As Image
                        bmp = Image.FromFile(txtBackgroundImage.Text)
                        bmp.Dispose()
                        _OLAPChart.BackImage = txtBackgroundImage.Text
                    Catch ex As Exception
                        _OLAPChart.BackImage = String.Empty
                    End Try
                Else
                    _OLAPChart.BackImage = String.Empty
                End If

            Else
                _OLAPChart.BackImage = String.Empty
            End If

            _OLAPChart.ChartAreas("Default").Area3DStyle.Enable3D = chk3D.Checked
            _OLAPChart.ChartAreas("Default").Area3DStyle.Light = LightStyle.Realistic
            ' These 3D depth, light and angle values are set on every save whether or not 3D is
            ' enabled.
            _OLAPChart.ChartAreas("Default").Area3DStyle.PointDepth = 150
            _OLAPChart.ChartAreas("Default").Area3DStyle.PointGapDepth = 250
            _OLAPChart.ChartAreas("Default").Area3DStyle.RightAngleAxes = False

            '.. Legend tab
            If chkTitleEnabled.Checked = True Then
                ' Titles(0) and Legends(0) below assume the chart already has at least one title
                ' and one legend.
                _OLAPChart.Titles(0).Visible = True
                _OLAPChart.Titles(0).Text = txtTitle.Text
            Else
                _OLAPChart.Titles(0).Visible = False
            End If

            If chkLegendVisible.Checked = True Then
                _OLAPChart.Legends(0).Enabled = True
            Else
                _OLAPChart.Legends(0).Enabled = False
            End If

            _OLAPChart.Legends(0).Docking = [Enum].Parse(GetType(LegendDocking), cmbLegendPlacement.SelectedItem)


            '.. Axes tab
            _OLAPChart.ChartAreas(area).CursorX.UserSelection = chkCursorOnXAxis.Checked
            _OLAPChart.ChartAreas(area).CursorY.UserSelection = chkEnableCursorOnYAxis.Checked

            _OLAPChart.GetChartArea.CursorX.UserEnabled = chkCursorOnXAxis.Checked
            _OLAPChart.GetChartArea.CursorY.UserEnabled = chkEnableCursorOnYAxis.Checked

            ' A line width of 0 hides the cursor line when the cursor is disabled; 1 shows it.
            If chkCursorOnXAxis.Checked = True Then
                _OLAPChart.GetChartArea.CursorX.LineWidth = 1
            Else
                _OLAPChart.GetChartArea.CursorX.LineWidth = 0
            End If

            If chkEnableCursorOnYAxis.Checked = True Then
                _OLAPChart.GetChartArea.CursorY.LineWidth = 1
            Else
                _OLAPChart.GetChartArea.CursorY.LineWidth = 0
            End If

            Dim sAxisLabelFormat As String

            '.. X-axis Label format
            sAxisLabelFormat = IIf(cmbXAxisFormat.Text = "Percent", "P", cmbXAxisFormat.Text)
            sAxisLabelFormat = sAxisLabelFormat.Replace("'", String.Empty)

            If sAxisLabelFormat.Length <> 0 Then

                _OLAPChart.GetChartArea.AxisX.LabelStyle.Format = sAxisLabelFormat

                '.. Also for 2nd X-axis
                Dim dcoSerie As Dundas.Charting.WinControl.Series
                ' The secondary X axis only gets the format when at least one series is plotted
                ' against it.
                For Each dcoSerie In _OLAPChart.Series
                    If dcoSerie.XAxisType = AxisType.Secondary Then
                        _OLAPChart.GetChartArea.AxisX2.LabelStyle.Format = sAxisLabelFormat
                    End If
                Next

            End If

            '.. Y-axis Label format
            sAxisLabelFormat = IIf(cmbYAxisFormat.Text = "Percent", "P", cmbYAxisFormat.Text)
            sAxisLabelFormat = sAxisLabelFormat.Replace("'", String.Empty)

            If sAxisLabelFormat.Length <> 0 Then

                _OLAPChart.GetChartArea.AxisY.LabelStyle.Format = sAxisLabelFormat

                '.. Also for 2nd Y-axis
                Dim dcoSerie As Dundas.Charting.WinControl.Series
                For Each dcoSerie In _OLAPChart.Series
                    If dcoSerie.YAxisType = AxisType.Secondary Then
                        _OLAPChart.GetChartArea.AxisY2.LabelStyle.Format = sAxisLabelFormat
                    End If
                Next

            End If

            Dim serie As Dundas.Charting.WinControl.Series

            ' Value labels take the Y axis format set just above, so this loop must run after the
            ' Y format step.
            For Each serie In _OLAPChart.Series
                If chkShowData.Checked Then

                    _OLAPChart.Series(serie.Name).ShowLabelAsValue = True
                    _OLAPChart.Series(serie.Name).LabelFormat = _OLAPChart.GetChartArea.AxisY.LabelStyle.Format

                Else

                    _OLAPChart.Series(serie.Name).ShowLabelAsValue = False

                End If
            Next

            If txtXAxisInterval.Text.Length <> 0 Then

                Dim bValidIntervalNumber As Boolean

                bValidIntervalNumber = ClientHelper.IsNumberValid( _
                    Globalization.NumberStyles.Integer Or Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite, _
                    txtXAxisInterval.Text, _
                    davNumber)

                If bValidIntervalNumber = True Then
                    ' Unlike the Y interval, the X interval must be strictly positive. 0 or a
                    ' negative value is ignored.
                    If davNumber > CType(0, Double) And davNumber <= CType(7.922816251426434E+28, Double) Then
                        _OLAPChart.ChartAreas("ChartArea1").AxisX.Interval = davNumber
                    End If
                End If

            End If

            ' Copies the primary axes' label font, angle, interval and format onto the secondary
            ' axes, so X2 and Y2 always end up matching X and Y.
            _OLAPChart.GetChartArea.AxisY2.LabelStyle.Font = _OLAPChart.GetChartArea.AxisY.LabelStyle.Font
            _OLAPChart.GetChartArea.AxisY2.LabelStyle.FontAngle = _OLAPChart.GetChartArea.AxisY.LabelStyle.FontAngle
            _OLAPChart.GetChartArea.AxisY2.LabelStyle.Interval = _OLAPChart.GetChartArea.AxisY.LabelStyle.Interval
            _OLAPChart.GetChartArea.AxisY2.LabelStyle.Format = _OLAPChart.GetChartArea.AxisY.LabelStyle.Format

            _OLAPChart.GetChartArea.AxisX2.LabelStyle.Font = _OLAPChart.GetChartArea.AxisX.LabelStyle.Font
            _OLAPChart.GetChartArea.AxisX2.LabelStyle.FontAngle = _OLAPChart.GetChartArea.AxisX.LabelStyle.FontAngle
            _OLAPChart.GetChartArea.AxisX2.LabelStyle.Interval = _OLAPChart.GetChartArea.AxisX.LabelStyle.Interval
            _OLAPChart.GetChartArea.AxisX2.LabelStyle.Format = _OLAPChart.GetChartArea.AxisX.LabelStyle.Format

            '.. Format the X/Y axis labels
            _OLAPChart.FormatDatapointLabels()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region " cmdFont_Click "

    ''' <summary>
    ''' Opens the font dialog seeded with the current legend font. The legend changes only on OK;
    ''' Cancel leaves it as it was.
    ''' </summary>
    Private Sub cmbLegendFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLegendFont.Click

        Try

            '.. Create the new font dialog 
            Dim dlgFont As New FontDialog()

            '.. Get the currently selected font
            dlgFont.Font = _OLAPChart.Legends("Default").Font

            '.. Display font dialog
            Dim dlgResult As DialogResult = dlgFont.ShowDialog()

            '.. Make sure they clicked "OK" before loading the dialog's 
            '   results into the application
            If dlgResult = DialogResult.OK Then

                '.. Load the value for the dialog's font into a local font object:
                Dim newFont As System.Drawing.Font = dlgFont.Font

                _OLAPChart.Legends("Default").Font = newFont

            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub

#End Region

#Region " cmdViewChart_Click "

    Private Sub cmdViewChart_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Toggles the form between fully opaque and 60% opacity. Any opacity other than exactly 1
        ' goes back to 1.
        Me.Opacity = CType(IIf(Me.Opacity = 1, 0.6, 1), Double)

    End Sub

#End Region

#Region " cmdOK_Click "

    ''' <summary>
    ''' Save handles its own exceptions and returns normally, so Close runs in that case too.
    ''' After the combination message the dialog stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try

            ' Save resets the cursor to Default in its own Finally, so the wait cursor shows only
            ' until Save returns.
            Me.Cursor = Cursors.WaitCursor
            Save()
            ' The combination check runs a second time here, after Save, to decide whether the
            ' form closes.
            If IsChartCombinationAllowed() = True Then
                Me.Close()
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region " cmdReset_Click "

    Private Sub cmdReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReset.Click

        Try

            Me.Cursor = Cursors.WaitCursor
            ResetChart()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region " TabControl_SelectedIndexChanged "

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        Try

            ' Recording is skipped while either reference is Nothing.
            If Not _OLAPChart Is Nothing And Not TabControl1 Is Nothing Then
                _OLAPChart.ChartOptionsTabpage = CType(TabControl1.SelectedIndex, Byte)
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub

#End Region

#Region " cmdImageBrowse_Click "

    Private Sub cmdImageBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImageBrowse.Click

        Try

            ' Each entry is a description and a pattern separated by "|". The last entry combines
            ' all the listed image types.
            Dim filter As String = "Jpeg files (*.jpg;*.jpeg)|*.jpg;*.jpeg|Gif files (*.gif)|*.gif|Metafiles (*.emf)|*.emf|Bmp files (*.bmp)|*.bmp|Png files (*.png)|*.png|All graphic files (*.emf;*.bmp;*.gif;*.jpg;*.jpeg;*.png)|*.emf;*.bmp;*.gif;*.jpg;*.jpeg;*.png"

            '.. Get path and file name of image
            Dim UserDialog As New OpenFileDialog()
            UserDialog.Title = "Select Image"
            UserDialog.Multiselect = False
            UserDialog.Filter = filter
            Dim result As DialogResult = UserDialog.ShowDialog()

            If result = DialogResult.OK Then
                ' Only the text box is filled here. The path is checked and applied to the chart
                ' when Save runs.
                txtBackgroundImage.Text = UserDialog.FileName
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub

#End Region

End Class
End Namespace
