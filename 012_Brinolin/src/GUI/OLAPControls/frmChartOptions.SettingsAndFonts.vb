' Moves settings between this form's option controls and the chart in _OLAPChart, and lets the
' user pick fonts for the chart's legend, axes and title. LoadSettings rebuilds the series grid
' through LoadSeriesSettings, fills combo boxes from Dundas enum names and then selects the
' chart's current values. The save helpers read the grid back into each series. SaveFormat keeps
' the chart's serialized XML in _docChart, and ResetChart reloads the chart from that snapshot, so
' SaveFormat must have run first; ResetChart then refreshes the controls and takes a new snapshot.
' Private helpers wrap and rethrow errors, while event handlers pass them to
' ClientHelper.HandleException.
Imports Brinolin.OLAP.Helper
Imports Brinolin.GUI.Controls.ClientHelper
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Constants
Imports System.IO
Imports System.Xml
Imports Brinolin.GUI.Controls
Imports Dundas.Charting.WinControl
Imports Brinolin.GUI

Namespace GUI.OLAPControls
Partial Public Class frmChartOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills every control from the chart when the form opens; an exception is reported through
    ''' ClientHelper.HandleException instead of leaving the Load event.
    ''' </summary>
    Private Sub frmChartOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadSettings()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Try
            ' The wait cursor is restored in Finally, so it resets whether Save succeeds or
            ' throws.
            Me.Cursor = Cursors.WaitCursor
            Save()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


#Region "LoadSettings"
    ''' <summary>
    ''' Called from the Load handler and again from ResetChart, so every list it fills has to be
    ''' cleared before it is refilled.
    ''' </summary>
    Public Sub LoadSettings()
        Try
            'Load First Tab

            LoadSeriesSettings()

            ' Length serves as the condition: a nonzero length counts as True, so an empty
            ' BackImage leaves the text box unchanged.
            If _OLAPChart.BackImage.Length Then
                Me.txtBackgroundImage.Text = _OLAPChart.BackImage
            End If


            ' Clearing first keeps repeated calls from adding the BorderSkinStyle names twice.
            Me.cmbChartAppearance.Items.Clear()
            Me.cmbChartAppearance.Items.AddRange(System.Enum.GetNames(GetType(Dundas.Charting.WinControl.BorderSkinStyle)))
            ' Selection works by matching the enum value's ToString against the names that
            ' GetNames added.
            Me.cmbChartAppearance.SelectedItem = _OLAPChart.BorderSkin.SkinStyle.ToString

            ' These color combos are not filled here, so they must already hold color names that
            ' match Color.Name, such as "Red", for a selection to take.
            Me.cmbChartAppearanceColor1.SelectedItem = _OLAPChart.BackColor.Name
            Me.cmbChartAppearanceColor2.SelectedItem = _OLAPChart.BackGradientEndColor.Name

            Me.cmbChartAppearanceGradient.Items.AddRange(System.Enum.GetNames(GetType(Dundas.Charting.WinControl.GradientType)))
            Me.cmbChartAppearanceGradient.SelectedItem = _OLAPChart.BackGradientType.ToString

            Me.cmbChartAreaAppearanceColor1.SelectedItem = _OLAPChart.GetChartArea.BackColor.Name
            Me.cmbChartAreaAppearanceColor2.SelectedItem = _OLAPChart.GetChartArea.BackGradientEndColor.Name

            Me.cmbChartAreaAppearanceGradient.Items.Clear()
            Me.cmbChartAreaAppearanceGradient.Items.AddRange(System.Enum.GetNames(GetType(Dundas.Charting.WinControl.GradientType)))
            Me.cmbChartAreaAppearanceGradient.SelectedItem = _OLAPChart.GetChartArea.BackGradientType.ToString

            ''defaut axis formats 
            Me.cmbXAxisFormat.SelectedIndex = 1
            Me.cmbYAxisFormat.SelectedIndex = 1

            'Load Second Tab
            Me.chkShowSum.Checked = _OLAPChart.ShowSum
            ' The axis is cast to AxisLabels to reach LabelStyle, and the angle is shown as text,
            ' so -45 becomes "-45".
            Me.txtXAxisFontangle.Text = CType(_OLAPChart.GetChartArea.AxisX, Dundas.Charting.WinControl.AxisLabels).LabelStyle.FontAngle.ToString
            Me.txtYAxisFontangle.Text = CType(_OLAPChart.GetChartArea.AxisY, Dundas.Charting.WinControl.AxisLabels).LabelStyle.FontAngle.ToString

            ' Clearing the selection lets the typed text take the chart's current
            ' LabelStyle.Format in place of the default item chosen above.
            Me.cmbXAxisFormat.SelectedItem = Nothing
            Me.cmbYAxisFormat.SelectedItem = Nothing

            Me.cmbXAxisFormat.Text = CType(_OLAPChart.GetChartArea.AxisX, Dundas.Charting.WinControl.AxisLabels).LabelStyle.Format
            Me.cmbYAxisFormat.Text = CType(_OLAPChart.GetChartArea.AxisY, Dundas.Charting.WinControl.AxisLabels).LabelStyle.Format

            Me.chkXAxisGridLines.Checked = _OLAPChart.GetChartArea.AxisX.MajorGrid.Enabled
            Me.chkYAxisGridLines.Checked = _OLAPChart.GetChartArea.AxisY.MajorGrid.Enabled
            ' The cursor options come from the area named ChartArea1, which must exist in
            ' ChartAreas for this lookup to work.
            Me.chkCursorOnXAxis.Checked = _OLAPChart.ChartAreas("ChartArea1").CursorX.UserSelection
            Me.chkEnableCursorOnYAxis.Checked = _OLAPChart.ChartAreas("ChartArea1").CursorY.UserSelection

            ''Axis formatting
            Me.cmbXAxisFormat.SelectedItem = Nothing
            Me.cmbYAxisFormat.SelectedItem = Nothing

            Me.cmbXAxisFormat.Text = CType(_OLAPChart.GetChartArea.AxisX, Dundas.Charting.WinControl.AxisLabels).LabelStyle.Format
            Me.cmbYAxisFormat.Text = CType(_OLAPChart.GetChartArea.AxisY, Dundas.Charting.WinControl.AxisLabels).LabelStyle.Format

            ' When the secondary Y axis is enabled, its format replaces the primary axis format,
            ' so the single Y format box shows Y2's format.
            If CType(_OLAPChart.GetChartArea.AxisY2, Dundas.Charting.WinControl.AxisScale).Enabled = Dundas.Charting.WinControl.AxisEnabled.True Then
                Me.cmbYAxisFormat.Text = CType(_OLAPChart.GetChartArea.AxisY2, Dundas.Charting.WinControl.AxisLabels).LabelStyle.Format
            End If

            ' Count serves as a condition: with no series, chkShowData keeps its value; otherwise
            ' the first series decides the checkbox for the whole chart.
            If _OLAPChart.Series.Count Then
                If CType(_OLAPChart.Series(0), Dundas.Charting.WinControl.DataPointAttributes).ShowLabelAsValue Then
                    Me.chkShowData.Checked = True
                Else
                    Me.chkShowData.Checked = False
                End If
            End If

            Me.cmbLegendPlacement.Items.Clear()
            Me.cmbLegendPlacement.Items.AddRange(System.Enum.GetNames(GetType(Dundas.Charting.WinControl.LegendDocking)))
            ' These legend and title defaults are overwritten below by the chart's own values once
            ' the lookups succeed.
            Me.cmbLegendPlacement.SelectedIndex = 0

            Me.chkLegendVisible.Checked = True
            Me.chkTitleEnabled.Checked = False

            ' The list is cleared and refilled, so the gradient combo ends up with one copy of
            ' each GradientType name however many times this method runs.
            Me.cmbChartAppearanceGradient.Items.Clear()
            Me.cmbChartAppearanceGradient.Items.AddRange(System.Enum.GetNames(GetType(Dundas.Charting.WinControl.GradientType)))

            Me.cmbChartAppearanceGradient.SelectedItem = _OLAPChart.BackGradientType.ToString
            ' The 3D flag is read from the area named Default, cast to ChartArea3D.
            Me.chk3D.Checked = CType(_OLAPChart.ChartAreas("Default"), Dundas.Charting.WinControl.ChartArea3D).Area3DStyle.Enable3D
            ' The Double intervals are turned into text by VB's implicit conversion, so an
            ' interval of 5 shows as "5".
            Me.txtXAxisInterval.Text = _OLAPChart.GetChartArea.AxisX.Interval
            Me.txtInterval.Text = _OLAPChart.GetChartArea.AxisY.Interval

            ' NaN means no fixed limit is set, so the box keeps its earlier text.
            If Not Double.IsNaN(_OLAPChart.GetChartArea.AxisY.Minimum) Then
                Me.txtYAxisMin.Text = _OLAPChart.ChartAreas("Default").AxisY.Minimum
            End If

            If Not Double.IsNaN(_OLAPChart.GetChartArea.AxisY.Maximum) Then
                Me.txtYAxisMax.Text = _OLAPChart.ChartAreas("Default").AxisY.Maximum
            End If

            ' Only Minimum decides autoscale; ticking the box runs chkAutoscale_CheckedChanged,
            ' which disables both limit boxes.
            If Double.IsNaN(_OLAPChart.GetChartArea.AxisY.Minimum) Then
                Me.chkAutoscale.Checked = True
            End If


            ' Titles(0) needs at least one title; with none, the index throws and the handler
            ' below catches it.
            Me.chkTitleEnabled.Checked = _OLAPChart.Titles(0).Visible
            Me.txtTitle.Text = _OLAPChart.Titles(0).Text

            Me.cmbLegendPlacement.SelectedItem = _OLAPChart.Legends("Default").Docking.ToString()
            Me.chkLegendVisible.Checked = _OLAPChart.Legends("Default").Enabled

        Catch ex As Exception
            ' The exception is reported and not rethrown, so a failure partway through leaves the
            ' remaining controls at their earlier values.
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the series grid with a new one holding one row per chart series.
    ''' </summary>
    Private Sub LoadSeriesSettings()
        Try
            ' The old grid is removed first, so repeated loads do not stack grids inside the group
            ' box.
            If Not _chartSettingsGrid Is Nothing Then
                Me.grpSeriesAppearance.Controls.Remove(_chartSettingsGrid)
            End If

            _chartSettingsGrid = New OLAPChartSeriesSettings
            Me.grpSeriesAppearance.Controls.Add(_chartSettingsGrid)
            _chartSettingsGrid.Left = 16
            _chartSettingsGrid.Top = 24
            ' The grid keeps a 16 px margin on each side, plus 48 px of vertical space in total; a
            ' 400×300 group box gives a 368×252 grid.
            _chartSettingsGrid.Size = New Size(Me.grpSeriesAppearance.Width - 32, Me.grpSeriesAppearance.Height - 48)
            For Each s As Dundas.Charting.WinControl.Series In _OLAPChart.Series
                ' The PixelPointWidth custom attribute is a string, and Convert.ToInt32 turns it
                ' into the width shown in the row.
                _chartSettingsGrid.AddSeries(s.Name, s.Type, s.XAxisType, s.YAxisType, s.Color, s.BackGradientType, Convert.ToInt32(_OLAPChart.Series.Item(s.Name)("PixelPointWidth")))
            Next
            _chartSettingsGrid.SizeCols()

            ' A cell is selected only when the grid has a row beyond row 0.
            If _chartSettingsGrid.Rows.Count > 1 Then
                _chartSettingsGrid.Select(1, 1)
            End If

        Catch ex As Exception
            ' The exception is wrapped with the same message and the original kept as
            ' InnerException, so LoadSettings' handler reports it.
            Throw New Exception(ex.Message, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Applies the grid's "All Series" row to every series on the chart.
    ''' </summary>
    Private Sub SaveSeriesSettingsAll()
        Try
            ' Commits the grid's pending edit, so the row read next holds the latest values.
            _chartSettingsGrid.SaveCurrentSetting()
            Dim ssAll As ChartSeriesSettings = _chartSettingsGrid.GetSeriesSettings("All Series")
            ' The chart type is applied once, chart-wide, through SetChartType instead of per
            ' series.
            _OLAPChart.SetChartType(ssAll.chartType)

            For Each ser As Dundas.Charting.WinControl.Series In _OLAPChart.Series

                ser.XAxisType = ssAll.XAxis
                ser.YAxisType = ssAll.YAxis
                ' A color named "Automatic" leaves the series' current color in place.
                If ssAll.SeriesColor.Name <> "Automatic" Then
                    ser.Color = ssAll.SeriesColor
                End If
                ser.BackGradientType = ssAll.Gradient 'type
                ' A width of 0 or less leaves the existing PixelPointWidth alone; a width of 20 is
                ' stored as "20".
                If ssAll.PointWidth > 0 Then
                    _OLAPChart.Series.Item(ser.Name)("PixelPointWidth") = ssAll.PointWidth.ToString
                End If
            Next

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#End Region

#Region "Save"

    ''' <summary>
    ''' Takes a snapshot of the chart's format by serializing it to memory, decoding the bytes as
    ''' UTF-8 and parsing the text into a new _docChart, which ResetChart later reloads.
    ''' </summary>
    Private Sub SaveFormat()
        Try
            Dim ms As MemoryStream = New MemoryStream()
            _docChart = New XmlDocument
            _OLAPChart.Serializer.Save(ms)

            ' ToArray returns the whole written buffer whatever the stream's position is.
            Dim chartDef As String = System.Text.Encoding.UTF8.GetString(ms.ToArray)

            _docChart.LoadXml(chartDef)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub ResetChart()
        Try
            ' The OLAP data is copied before the serializer replaces the chart's state, so it can
            ' be attached again afterwards.
            Dim od As Brinolin.OLAP.Data.OLAPData = _OLAPChart.OLAPData.GetOLAPDataCopy(), _
              ocNode, _
             nOdNode As XmlNode

            ' The OLAPData node is removed from the snapshot, so loading restores formatting only;
            ' if no OLAPChart node exists, ocNode is Nothing and the next call throws.
            ocNode = _docChart.SelectSingleNode(".//OLAPChart")
            nOdNode = ocNode.SelectSingleNode(".//OLAPData")
            If Not nOdNode Is Nothing Then
                ocNode.RemoveChild(nOdNode)
            End If

            Dim reader As StringReader = New StringReader(_docChart.OuterXml)
            ' Unknown attributes in the snapshot are skipped so they do not stop the load.
            _OLAPChart.Serializer.IgnoreUnknownXmlAttributes = True
            _OLAPChart.Serializer.Load(reader)
            _OLAPChart.DrillDownEnabled = True
            ' Drill-down is turned on and the saved data reattached before the reset event fires
            ' and the data is fetched again.
            _OLAPChart.OLAPData = od
            _OLAPChart.FireFormatResetEvent()
            _OLAPChart.GetOLAPData()
            ' The controls now reflect the reset chart, and a new snapshot is taken of that state.
            LoadSettings()
            SaveFormat()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pie and Polar form one group and every other type forms the other. Mixing the
    ''' groups returns False, so 2 Pie series plus 1 Line series gives False. No series, or all
    ''' series in one group, gives True.
    ''' </summary>
    Private Function IsChartCombinationAllowed() As Boolean
        Dim combinationAllowed As Boolean = True
        Try
            Dim countAxis1 As Integer = 0
            Dim countAxis2 As Integer = 0
            combinationAllowed = True
            For Each ser As Dundas.Charting.WinControl.Series In _OLAPChart.Series
                ' The types come from the grid's rows, matched by series name, not from each
                ' series' current Type.
                Dim ss As ChartSeriesSettings = _chartSettingsGrid.GetSeriesSettings(ser.Name)
                Select Case ss.chartType
                    Case SeriesChartType.Pie, SeriesChartType.Polar
                        countAxis1 = countAxis1 + 1
                    Case Else
                        countAxis2 = countAxis2 + 1
                End Select
            Next
            If countAxis1 <> 0 And countAxis2 <> 0 Then
                combinationAllowed = False
            End If
            Return combinationAllowed
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Applies each series' own grid row to that series, in Series order.
    ''' </summary>
    Private Sub SaveSeriesSettings()
        Try
            _chartSettingsGrid.SaveCurrentSetting()
            For i As Integer = 0 To _OLAPChart.Series.Count - 1
                Dim ser As Dundas.Charting.WinControl.Series = _OLAPChart.Series.Item(i)
                Dim ss As ChartSeriesSettings = _chartSettingsGrid.GetSeriesSettings(ser.Name)

                ' The first series' type goes through the chart-wide SetChartType, and each series
                ' then gets its own type from its row.
                If i = 0 Then
                    _OLAPChart.SetChartType(ss.chartType)
                Else
                    ser.Type = ss.chartType
                End If
                ser.Type = ss.chartType
                ser.XAxisType = ss.XAxis
                ser.YAxisType = ss.YAxis
                If ss.SeriesColor.Name <> "Automatic" Then
                    ser.Color = ss.SeriesColor
                End If
                ser.BackGradientType = ss.Gradient 'type
                If ss.PointWidth > 0 Then
                    _OLAPChart.Series.Item(ser.Name)("PixelPointWidth") = ss.PointWidth.ToString
                End If

            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Closes without saving grid or option changes, but fonts picked in the font dialogs were
    ''' already written to the chart.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The title text can be edited only while the title is enabled; LoadSettings also triggers
    ''' this when it sets the checkbox.
    ''' </summary>
    Private Sub chkTitleEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTitleEnabled.CheckedChanged
        Me.txtTitle.Enabled = Me.chkTitleEnabled.Checked
    End Sub

#Region "Fonts"

    ''' <summary>
    ''' Opens a font dialog with the legend's current font; only OK replaces the font on the Default
    ''' legend.
    ''' </summary>
    Private Sub cmdLegendFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Dim fntDialog As New FontDialog
            fntDialog.Font = _OLAPChart.Legends("Default").Font
            Dim returnValue As DialogResult = fntDialog.ShowDialog()
            If returnValue = Windows.Forms.DialogResult.OK Then

                Dim Selectedfont As Font = CType(fntDialog.Font, Font)
                _OLAPChart.Legends("Default").Font = Selectedfont
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Puts the chosen font on AxisX, and also on AxisX2 if any series uses the secondary X axis.
    ''' </summary>
    Private Sub cmdXAxisFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdXAxisFont.Click
        Try
            Dim fntDialog As New FontDialog
            fntDialog.Font = CType(_OLAPChart.ChartAreas("Default").AxisX, AxisLabels).LabelStyle.Font
            Dim returnValue As DialogResult = fntDialog.ShowDialog()
            If returnValue = Windows.Forms.DialogResult.OK Then
                Dim Selectedfont As Font = CType(fntDialog.Font, Font)
                CType(_OLAPChart.ChartAreas("Default").AxisX, AxisLabels).LabelStyle.Font = Selectedfont
                For Each ser As Dundas.Charting.WinControl.Series In _OLAPChart.Series
                    If ser.XAxisType = AxisType.Secondary Then
                        CType(_OLAPChart.ChartAreas("Default").AxisX2, AxisLabels).LabelStyle.Font = Selectedfont
                        ' One assignment is enough, so the loop stops at the first secondary-axis
                        ' series.
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub cmdYAxisFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYAxisFont.Click
        Try
            Dim fntDialog As New FontDialog
            fntDialog.Font = CType(_OLAPChart.ChartAreas("Default").AxisY, AxisLabels).LabelStyle.Font
            Dim returnValue As DialogResult = fntDialog.ShowDialog()
            If returnValue = Windows.Forms.DialogResult.OK Then
                Dim Selectedfont As Font = CType(fntDialog.Font, Font)
                CType(_OLAPChart.ChartAreas("Default").AxisY, AxisLabels).LabelStyle.Font = Selectedfont
                ' Y2 gets the font when it is enabled; the loop below also sets it whenever any
                ' series is on the secondary Y axis.
                If CType(_OLAPChart.GetChartArea.AxisY2, Dundas.Charting.WinControl.AxisScale).Enabled = Dundas.Charting.WinControl.AxisEnabled.True Then
                    CType(_OLAPChart.ChartAreas("Default").AxisY2, AxisLabels).LabelStyle.Font = Selectedfont
                End If

                For Each ser As Dundas.Charting.WinControl.Series In _OLAPChart.Series
                    If ser.YAxisType = AxisType.Secondary Then

                        CType(_OLAPChart.ChartAreas("Default").AxisY2, AxisLabels).LabelStyle.Font = Selectedfont
                        Exit Sub
                    End If
                Next

            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Autoscale and manual limits exclude each other, so the minimum and maximum boxes are enabled
    ''' only when autoscale is off.
    ''' </summary>
    Private Sub chkAutoscale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoscale.CheckedChanged
        Me.txtYAxisMin.Enabled = Not Me.chkAutoscale.Checked
        Me.txtYAxisMax.Enabled = Not Me.chkAutoscale.Checked
    End Sub

    ''' <summary>
    ''' Opens a font dialog with the first title's font; Titles(0) must exist, or the exception goes
    ''' to ClientHelper.HandleException.
    ''' </summary>
    Private Sub cmdTitleFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTitleFont.Click
        Try

            Dim fntDialog As New FontDialog
            fntDialog.Font = _OLAPChart.Titles(0).Font
            Dim returnValue As DialogResult = fntDialog.ShowDialog()
            If returnValue = Windows.Forms.DialogResult.OK Then
                Dim Selectedfont As Font = CType(fntDialog.Font, Font)
                _OLAPChart.Titles(0).Font = Selectedfont
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region


End Class
End Namespace
