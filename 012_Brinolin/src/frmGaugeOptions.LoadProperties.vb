' Fills and reads the gauge options dialog for the OLAPGauge held in _og. Initialize fills the
' combo boxes with the names of the matching gauge library enumerations and widens the numeric
' boxes to the full Decimal range. LoadProperties then selects those names and sets values from
' the first gauge, pointer and scale of the circular or linear collection chosen by
' _og.GaugeControl, so _og must be set and Initialize must run first. IsValid checks the edited
' values, and GetSelectedGauge finds the circular gauge marked as selected. Errors in the load
' steps are rethrown as a plain Exception wrapping the original, while IsValid and
' GetSelectedGauge pass them to HandleException.
Imports System
Imports System.Windows.Forms

Imports Brinolin.XML.Helper
Imports Brinolin.GUI.Controls.ControlHelper
Imports Brinolin.GUI.Controls.ClientHelper
Imports Brinolin.OLAP.Constants
Imports Brinolin.GUI.OLAPControls

Partial Public Class frmGaugeOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The lists hold enum member names as strings, and LoadProperties selects entries by calling
    ''' ToString on the gauge's enum values, so both methods must use the same enumerations. Each
    ''' list starts at its first entry as a default.
    ''' </summary>
    Private Sub Initialize()
        '
        '  Initializes form by filling controls
        '
        Try
            ' NumericUpDown throws when Value is set outside Minimum..Maximum, so each numeric box
            ' that later receives a gauge value is opened to the whole Decimal range first. With a
            ' narrower range, LoadProperties would fail on ordinary values such as a negative
            ' offset.
            numInterval.Maximum = Decimal.MaxValue
            numInterval.Minimum = Decimal.MinValue
            numIntervalOffset.Maximum = Decimal.MaxValue
            numIntervalOffset.Minimum = Decimal.MinValue
            numScaleLabelInterval.Maximum = Decimal.MaxValue
            numScaleLabelInterval.Minimum = Decimal.MinValue
            numScaleLabelOffset.Maximum = Decimal.MaxValue
            numScaleLabelOffset.Minimum = Decimal.MinValue
            numScaleMax.Maximum = Decimal.MaxValue
            numScaleMin.Minimum = Decimal.MinValue
            numScaleMin.Maximum = Decimal.MaxValue
            numScaleMax.Minimum = Decimal.MinValue

            cmbGaugeType.Items.Clear()
            ' The gauge type list offers every OLAPGauge.GaugeType name, whatever the current
            ' gauge is.
            cmbGaugeType.Items.AddRange([Enum].GetNames(GetType(OLAPGauge.GaugeType)))
            cmbGaugeType.SelectedIndex = 0

            cmbPointerType.Items.Clear()
            ' Pointer types differ between circular and linear gauges, so this list follows
            ' _og.GaugeControl. If GaugeControl is neither value, the pointer lists stay empty and
            ' the SelectedIndex = 0 assignments below raise an exception, which is rethrown.
            If _og.GaugeControl = OLAPGauge.GaugeType.Circular Then
                cmbPointerType.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.CircularPointerType)))
            ElseIf _og.GaugeControl = OLAPGauge.GaugeType.Linear Then
                cmbPointerType.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.LinearPointerType)))
            End If

            cmbPointerStyle.Items.Clear()
            ' Both branches fill the style list with NeedleStyle names. LoadProperties disables
            ' this list when the gauge is linear.
            If _og.GaugeControl = OLAPGauge.GaugeType.Circular Then
                cmbPointerStyle.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.NeedleStyle)))
            ElseIf _og.GaugeControl = OLAPGauge.GaugeType.Linear Then
                cmbPointerStyle.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.NeedleStyle)))
            End If
            ' The selection is made only after both pointer lists are filled, because setting
            ' SelectedIndex on an empty list throws.
            cmbPointerType.SelectedIndex = 0
            cmbPointerStyle.SelectedIndex = 0

            cmbFrameStyle.Items.Clear()
            cmbFrameStyle.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.BackFrameStyle)))
            cmbFrameStyle.SelectedIndex = 0

            cmbFrameShape.Items.Clear()
            cmbFrameShape.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.BackFrameShape)))
            cmbFrameShape.SelectedIndex = 0

            ' Background, frame and scale gradients share the GradientType names through one
            ' helper.
            AddGradientType(cmbBackColorGradientType)
            AddGradientType(cmbFrameBackColorGradientType)
            AddGradientType(cmbScaleGradientType)

            cmbLinearScaleOrientation.Items.Clear()
            cmbLinearScaleOrientation.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.GaugeOrientation)))
            cmbLinearScaleOrientation.SelectedIndex = 0

            cmbMinorTickmarkPlacement.Items.Clear()
            cmbMinorTickmarkPlacement.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.Placement)))
            cmbMinorTickmarkPlacement.SelectedIndex = 0

            cmbMajorTickmarkPlacement.Items.Clear()
            cmbMajorTickmarkPlacement.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.Placement)))
            cmbMajorTickmarkPlacement.SelectedIndex = 0

            cmbMinorTickmarkShape.Items.Clear()
            cmbMinorTickmarkShape.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.MarkerStyle)))
            cmbMinorTickmarkShape.SelectedIndex = 0

            cmbMajorTickmarkShape.Items.Clear()
            cmbMajorTickmarkShape.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.MarkerStyle)))
            cmbMajorTickmarkShape.SelectedIndex = 0

            cmbScaleLabelPlacement.Items.Clear()
            cmbScaleLabelPlacement.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.Placement)))
            cmbScaleLabelPlacement.SelectedIndex = 0

        Catch ex As Exception
            ' The original error is kept as InnerException with the same message, but callers see
            ' only the base Exception type and cannot catch by the original type.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing first means that calling this again on the same combo does not duplicate the names.
    ''' </summary>
    Private Sub AddGradientType(ByVal cmb As System.Windows.Forms.ComboBox)
        '
        '  Adds gradient type (value from GradientType enumeration) to passed combobox
        '
        Try
            cmb.Items.Clear()
            cmb.Items.AddRange([Enum].GetNames(GetType(Dundas.Gauges.WinControl.GradientType)))
            cmb.SelectedIndex = 0
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only index 0 is read: the first gauge of the matching collection and its first pointer and
    ''' scale. If any of those collections is empty, the indexer throws and the error is rethrown
    ''' wrapped. Selections are made by enum name or color Name, so they only take effect when the
    ''' combos already contain those strings.
    ''' </summary>
    Private Sub LoadProperties()
        '
        '  Loads propertes of OLAPGauge into form controls
        '
        Try

            ' Defaults to False, so a GaugeControl that is neither Circular nor Linear leaves the
            ' needle controls disabled and skips both loading branches below.
            Dim circ As Boolean


            If _og.GaugeControl = OLAPGauge.GaugeType.Circular Then
                circ = True
            ElseIf _og.GaugeControl = OLAPGauge.GaugeType.Linear Then
                circ = False
            End If

            ' Needle style and needle cap settings are read only from circular pointers, so these
            ' controls are usable only for circular gauges.
            cmbPointerStyle.Enabled = circ
            chkCapOnTopOfNeedle.Enabled = circ
            chkShowNeedleCap.Enabled = circ
            numCapSize.Enabled = circ

            ' Repeats the widening from Initialize so the scale limit assignments below stay in
            ' range even if these bounds were changed after Initialize ran.
            numScaleMin.Minimum = Decimal.MinValue
            numScaleMin.Maximum = Decimal.MaxValue
            numScaleMax.Minimum = Decimal.MinValue
            numScaleMax.Maximum = Decimal.MaxValue

            ' The container back color and the custom-limits flag are loaded for either gauge
            ' type, before the type-specific branches.
            cmbBackColorContainer.SelectedItem = _og.BackColor.Name
            chkScaleCustomMinMax.Checked = _og.ScaleCustomMinMax

            If _og.GaugeControl = OLAPGauge.GaugeType.Circular Then
                Dim dblScaleInterval As Double

                cmbGaugeType.SelectedItem = OLAPGauge.GaugeType.Circular.ToString()

                ' Load pointer properties
                cmbPointerType.SelectedItem = (_og.CircularGauges(0).Pointers.Item(0).Type).ToString
                ' Reads the first pointer of the first circular gauge.
                cmbPointerStyle.SelectedItem = (_og.CircularGauges(0).Pointers.Item(0).NeedleStyle).ToString
                chkShowNeedleCap.Checked = _og.CircularGauges(0).Pointers.Item(0).NeedleCapVisible
                chkCapOnTopOfNeedle.Checked = _og.CircularGauges(0).Pointers.Item(0).NeedleCapOnTop
                numCapSize.Value = _og.CircularGauges(0).Pointers.Item(0).NeedleCapWidth
                numPointerWidth.Value = _og.CircularGauges(0).Pointers.Item(0).Width

                ' Load frame properties
                cmbFrameStyle.SelectedItem = (_og.CircularGauges(0).BackFrame.Style).ToString
                cmbFrameShape.SelectedItem = (_og.CircularGauges(0).BackFrame.Shape).ToString
                cmbBackColor.SelectedItem = _og.CircularGauges(0).BackFrame.BackColor.Name
                cmbBackColorGradient.SelectedItem = _og.CircularGauges(0).BackFrame.BackGradientEndColor.Name
                cmbBackColorGradientType.SelectedItem = (_og.CircularGauges(0).BackFrame.BackGradientType).ToString
                cmbFrameBackColor.SelectedItem = _og.CircularGauges(0).BackFrame.FrameColor.Name
                cmbFrameBackColorGradient.SelectedItem = _og.CircularGauges(0).BackFrame.FrameGradientEndColor.Name
                cmbFrameBackColorGradientType.SelectedItem = (_og.CircularGauges(0).BackFrame.FrameGradientType).ToString

                ' Load scale properties
                cmbMinorTickmarkPlacement.SelectedItem = (_og.CircularGauges(0).Scales.Item(0).MinorTickMark.Placement).ToString
                cmbMajorTickmarkPlacement.SelectedItem = (_og.CircularGauges(0).Scales.Item(0).MajorTickMark.Placement).ToString
                cmbMinorTickmarkShape.SelectedItem = (_og.CircularGauges(0).Scales.Item(0).MinorTickMark.Shape).ToString
                cmbMajorTickmarkShape.SelectedItem = (_og.CircularGauges(0).Scales.Item(0).MajorTickMark.Shape).ToString
                cmbMinorTickmarksFillColor.SelectedItem = _og.CircularGauges(0).Scales.Item(0).MinorTickMark.FillColor.Name
                cmbMajorTickmarkFillColor.SelectedItem = _og.CircularGauges(0).Scales.Item(0).MajorTickMark.FillColor.Name

                ' The scale bar size box takes the scale's Width.
                numScaleBarSize.Value = _og.CircularGauges(0).Scales.Item(0).Width
                cmbScaleFillColor.SelectedItem = _og.CircularGauges(0).Scales.Item(0).FillColor.Name
                cmbScaleFillColorGradient.SelectedItem = _og.CircularGauges(0).Scales.Item(0).FillGradientEndColor.Name
                cmbScaleGradientType.SelectedItem = (_og.CircularGauges(0).Scales.Item(0).FillGradientType).ToString
                numScaleShadowOffset.Value = _og.CircularGauges(0).Scales.Item(0).ShadowOffset
                chkScaleReversed.Checked = _og.CircularGauges(0).Scales.Item(0).Reversed


                'Dundas.Gauges.WinControl.CircularGauge angle
                numStartAngle.Value = _og.CircularGauges(0).Scales.Item(0).StartAngle
                numSweepAngle.Value = _og.CircularGauges(0).Scales.Item(0).SweepAngle
                numRadius.Value = _og.CircularGauges(0).Scales.Item(0).Radius

                ' The circular label style is read once into a local and reused for placement,
                ' text angle, end labels and interval.
                Dim circularStyle As Dundas.Gauges.WinControl.CircularLabelStyle = _og.CircularGauges(0).Scales.Item(0).LabelStyle

                cmbScaleLabelPlacement.SelectedItem = (circularStyle.Placement).ToString
                numScaleLabelTextAngle.Value = circularStyle.FontAngle
                chkShowEndLabels.Checked = circularStyle.ShowEndLabels

                dblScaleInterval = circularStyle.Interval


                ' A NaN label interval means the gauge picks the label spacing itself. The custom
                ' checkbox is cleared, both boxes are disabled, and their earlier values are left
                ' unchanged.
                If Double.IsNaN(dblScaleInterval) Then
                    chkScaleLabelCustomInterval.Checked = False
                    numScaleLabelInterval.Enabled = False
                    numScaleLabelOffset.Enabled = False
                Else
                    chkScaleLabelCustomInterval.Checked = True
                    numScaleLabelInterval.Enabled = True
                    numScaleLabelOffset.Enabled = True
                    numScaleLabelInterval.Value = circularStyle.Interval
                    numScaleLabelOffset.Value = circularStyle.IntervalOffset
                End If

                ' With custom limits the min/max boxes are enabled; otherwise they are disabled
                ' and keep whatever values they already hold.
                If _og.ScaleCustomMinMax Then
                    numScaleMin.Enabled = True
                    numScaleMax.Enabled = True
                    ' A limit is copied only if it fits the box's Decimal range. Example: a scale
                    ' Minimum of -1E30 lies below Decimal.MinValue (about -7.9E28), so the
                    ' assignment is skipped and numScaleMin keeps its old value instead of failing
                    ' the conversion.
                    If Not _og.CircularGauges.Item(0).Scales.Item(0).Minimum _
                    < Convert.ToDouble(numScaleMin.Minimum) Then
                        numScaleMin.Value() = _og.CircularGauges.Item(0).Scales.Item(0).Minimum
                    End If
                    ' Maximum is compared only against the upper bound, just as Minimum was
                    ' compared only against the lower bound.
                    If Not _og.CircularGauges.Item(0).Scales.Item(0).Maximum _
                    > Convert.ToDouble(numScaleMax.Maximum) Then
                        numScaleMax.Value() = _og.CircularGauges.Item(0).Scales.Item(0).Maximum
                    End If
                Else
                    numScaleMin.Enabled = False
                    numScaleMax.Enabled = False
                End If

                ' The same local is reused for the scale's tick interval, and the same NaN rule
                ' decides between automatic and custom intervals.
                dblScaleInterval = _og.CircularGauges.Item(0).Scales.Item(0).Interval

                If Double.IsNaN(dblScaleInterval) Then
                    chkScaleCustomInterval.Checked = False
                    numInterval.Enabled = False
                    numIntervalOffset.Enabled = False
                Else
                    chkScaleCustomInterval.Checked = True
                    numInterval.Enabled = True
                    numIntervalOffset.Enabled = True
                    numInterval.Value = _og.CircularGauges.Item(0).Scales.Item(0).Interval
                    numIntervalOffset.Value = _og.CircularGauges.Item(0).Scales.Item(0).IntervalOffset
                End If

            ElseIf _og.GaugeControl = OLAPGauge.GaugeType.Linear Then
                Dim dblScaleInterval As Double

                ' The linear branch mirrors the circular one but has no needle settings. It adds
                ' orientation, start and end margins, and scale position.
                cmbGaugeType.SelectedItem = OLAPGauge.GaugeType.Linear.ToString()

                ' Load pointer properties
                cmbPointerType.SelectedItem = _og.LinearGauges.Item(0).Pointers.Item(0).Type.ToString
                ' Linear pointers supply only their type and width here.
                numPointerWidth.Value = _og.LinearGauges.Item(0).Pointers.Item(0).Width

                ' Load frame properties
                cmbFrameStyle.SelectedItem = (_og.LinearGauges.Item(0).BackFrame.Style).ToString
                cmbFrameShape.SelectedItem = (_og.LinearGauges.Item(0).BackFrame.Shape).ToString
                cmbBackColor.SelectedItem = _og.LinearGauges.Item(0).BackFrame.BackColor.Name
                cmbBackColorGradient.SelectedItem = _og.LinearGauges.Item(0).BackFrame.BackGradientEndColor.Name
                cmbBackColorGradientType.SelectedItem = (_og.LinearGauges.Item(0).BackFrame.BackGradientType).ToString
                cmbFrameBackColor.SelectedItem = _og.LinearGauges.Item(0).BackFrame.FrameColor.Name
                cmbFrameBackColorGradient.SelectedItem = _og.LinearGauges.Item(0).BackFrame.FrameGradientEndColor.Name
                cmbFrameBackColorGradientType.SelectedItem = (_og.LinearGauges.Item(0).BackFrame.FrameGradientType).ToString

                ' Load scale properties
                cmbScaleFillColor.SelectedItem = _og.LinearGauges.Item(0).Scales.Item(0).FillColor.Name
                cmbScaleFillColorGradient.SelectedItem = _og.LinearGauges.Item(0).Scales.Item(0).FillGradientEndColor.Name
                cmbScaleGradientType.SelectedItem = (_og.LinearGauges.Item(0).Scales.Item(0).FillGradientType).ToString
                cmbMinorTickmarkPlacement.SelectedItem = (_og.LinearGauges.Item(0).Scales.Item(0).MinorTickMark.Placement).ToString
                cmbMajorTickmarkPlacement.SelectedItem = (_og.LinearGauges.Item(0).Scales.Item(0).MajorTickMark.Placement).ToString
                cmbMinorTickmarkShape.SelectedItem = (_og.LinearGauges.Item(0).Scales.Item(0).MinorTickMark.Shape).ToString
                cmbMajorTickmarkShape.SelectedItem = (_og.LinearGauges.Item(0).Scales.Item(0).MajorTickMark.Shape).ToString
                cmbMinorTickmarksFillColor.SelectedItem = _og.LinearGauges.Item(0).Scales.Item(0).MinorTickMark.FillColor.Name
                cmbMajorTickmarkFillColor.SelectedItem = _og.LinearGauges.Item(0).Scales.Item(0).MajorTickMark.FillColor.Name
                numScaleShadowOffset.Value = _og.LinearGauges.Item(0).Scales.Item(0).ShadowOffset
                chkScaleReversed.Checked = _og.LinearGauges.Item(0).Scales.Item(0).Reversed
                ' Orientation comes from the gauge itself, not from its scale.
                cmbLinearScaleOrientation.SelectedItem = _og.LinearGauges.Item(0).Orientation.ToString
                numLinearScaleStartMargin.Value = _og.LinearGauges.Item(0).Scales.Item(0).StartMargin
                numLinearScaleEndMargin.Value = _og.LinearGauges.Item(0).Scales.Item(0).EndMargin
                numLinearScalePosition.Value = _og.LinearGauges.Item(0).Scales.Item(0).Position

                Dim linearStyle As Dundas.Gauges.WinControl.LinearLabelStyle = _og.LinearGauges.Item(0).Scales.Item(0).LabelStyle

                cmbScaleLabelPlacement.SelectedItem = linearStyle.Placement.ToString
                numScaleLabelTextAngle.Value = linearStyle.FontAngle
                chkShowEndLabels.Checked = linearStyle.ShowEndLabels

                dblScaleInterval = linearStyle.Interval


                If Double.IsNaN(dblScaleInterval) Then
                    chkScaleLabelCustomInterval.Checked = False
                    numScaleLabelInterval.Enabled = False
                    numScaleLabelOffset.Enabled = False
                Else
                    chkScaleLabelCustomInterval.Checked = True
                    numScaleLabelInterval.Enabled = True
                    numScaleLabelOffset.Enabled = True
                    numScaleLabelInterval.Value = linearStyle.Interval
                    numScaleLabelOffset.Value = linearStyle.IntervalOffset
                End If

                ' Unlike the circular branch, the limits are assigned here without a range check,
                ' and the Enabled state of numScaleMin and numScaleMax is not changed.
                If _og.ScaleCustomMinMax Then
                    numScaleMin.Value() = _og.LinearGauges.Item(0).Scales.Item(0).Minimum
                    numScaleMax.Value() = _og.LinearGauges.Item(0).Scales.Item(0).Maximum
                End If


                dblScaleInterval = _og.LinearGauges.Item(0).Scales.Item(0).Interval

                If Double.IsNaN(dblScaleInterval) Then
                    chkScaleCustomInterval.Checked = False
                    numInterval.Enabled = False
                    numIntervalOffset.Enabled = False
                Else
                    chkScaleCustomInterval.Checked = True
                    numInterval.Enabled = True
                    numIntervalOffset.Enabled = True
                    numInterval.Value = _og.LinearGauges.Item(0).Scales.Item(0).Interval
                    numIntervalOffset.Value = _og.LinearGauges.Item(0).Scales.Item(0).IntervalOffset
                End If

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Checks run in a fixed order, and each later check requires bValid to still be True. So
    ''' message holds only the first failure and is left untouched when everything passes. Example:
    ''' min 5 and max 5 with custom limits checked fails the first check, and a negative interval
    ''' entered as well is not reported. The interval and offset checks apply even when their custom
    ''' checkboxes are cleared and the boxes disabled.
    ''' </summary>
    Private Function IsValid(ByRef message As String) As Boolean
        '
        '  Returns whether or not controls contain valid values for OLAPGauge
        '
        Dim bValid As Boolean = True

        Try

            '1. check if the Minimum value is higher or equal to the Maximum value

            If numScaleMin.Value >= numScaleMax.Value And chkScaleCustomMinMax.Checked = True Then
                bValid = False
                message = "Minimum value of scale cannot be higher than or equal to maximum value."
            End If


            ' VB's And does not short-circuit, but both operands are plain reads here, so only the
            ' combined result matters.
            If numInterval.Value < 0 _
            And bValid Then
                bValid = False
                message = "Interval cannot be less than zero."
            End If

            If numIntervalOffset.Value < 0 _
            And bValid Then
                bValid = False
                message = "Interval offset cannot be less than zero."
            End If

            If numScaleLabelInterval.Value < 0 _
            And bValid Then
                bValid = False
                message = "Interval for scale label cannot be less than zero."
            End If

            If numScaleLabelOffset.Value < 0 _
            And bValid Then
                bValid = False
                message = "Interval offset for scale label cannot be less than zero."
            End If

            Return bValid
        Catch ex As Exception
            ' After HandleException the function ends without Return, so it yields False, the
            ' Boolean default, and callers treat the form as invalid.
            HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Searches CircularGauges only, so a linear gauge is never returned. The first gauge with
    ''' Selected set wins.
    ''' </summary>
    Public Function GetSelectedGauge() As Dundas.Gauges.WinControl.CircularGauge
        '
        ' Function  returns selected gauge
        '
        Dim tst As Dundas.Gauges.WinControl.CircularGauge
        ' The flag is needed because after a loop that finds nothing, tst still refers to the last
        ' gauge visited, so tst alone cannot tell a match from the end of the list.
        Dim selectedGaugeFound As Boolean = False

        Try
            ' Search for gauges and check if is selected
            For Each tst In _og.CircularGauges
                If tst.Selected = True Then
                    selectedGaugeFound = True
                    Exit For
                End If
            Next

            If selectedGaugeFound Then
                GetSelectedGauge = tst
            Else
                GetSelectedGauge = Nothing
            End If

        Catch ex As Exception
            ' On error the function returns Nothing, the same result as when no gauge is selected,
            ' so callers cannot tell the two cases apart.
            HandleException(ex)
        End Try
    End Function

End Class
