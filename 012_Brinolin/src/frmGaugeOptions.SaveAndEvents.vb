' Copies the settings chosen on the gauge options form into the OLAP gauge held in _og, and wires
' the form's buttons and check boxes. SaveProperties is the only method here that writes to the
' gauges. It parses each combo box's text back into the matching gauge enum, then applies pointer,
' frame, scale, tick mark and label settings to every circular or linear gauge of the selected
' type. Apply and OK first validate through IsValid, then run SaveProperties, Initialize,
' LoadProperties and _og.RetrieveData in that order; OK then closes the form. Reset drops form
' edits by resetting the gauge and reloading, and Cancel only closes.
Imports Brinolin.GUI.Controls
Imports System.Windows.Forms
Imports System.Enum
Imports Brinolin.GUI.OLAPControls.OLAPGauge
Imports Dundas.Gauges.WinControl
Imports System.Windows.Forms.BaseCollection

Partial Public Class frmGaugeOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the form's controls and writes them onto _og, reporting failure by throwing. Combo
    ''' boxes hold enum member names as text, so each setting is recovered with Enum.Parse; for
    ''' example, the item "Circular" in cmbGaugeType becomes GaugeType.Circular. A combo box with no
    ''' selection passes Nothing to Enum.Parse, which throws, so every combo box used below needs a
    ''' selected item before this runs. Only the first pointer and the first scale of each gauge are
    ''' changed.
    ''' </summary>
    Public Sub SaveProperties()
        Try
            Dim blnHasGaugeTypeChanged As Boolean = False

            ' The type comes from the combo box rather than from _og, so the branch chosen below
            ' follows the user's pick even before it is stored.
            Dim gtNewGaugeType As GaugeType = CType([Enum].Parse(GetType(GaugeType), CType(cmbGaugeType.SelectedItem, String)), _
                                                             Brinolin.GUI.OLAPControls.OLAPGauge.GaugeType)

            ' Compares with the type the gauge currently has; an unchanged type skips both the
            ' switch and the reload.
            If gtNewGaugeType <> _og.GaugeControl Then
                blnHasGaugeTypeChanged = True
            End If

            If blnHasGaugeTypeChanged Then
                ' The type is stored on _og before LoadProperties runs, and the reload happens
                ' before any other control is read. Every value written below is therefore the one
                ' on the form after that call.
                _og.GaugeControl = gtNewGaugeType
                LoadProperties()
            End If

            Dim gCircularGauge As Dundas.Gauges.WinControl.CircularGauge
            Dim gLinearGauge As Dundas.Gauges.WinControl.LinearGauge

            ' At most one branch runs; a type that is neither Circular nor Linear leaves all
            ' gauges untouched, and only the container colour is set.
            If gtNewGaugeType = GaugeType.Circular Then
                ' Every gauge in the circular collection receives the same settings, so the form
                ' edits all of them as one. A gauge with no pointers or no scales makes Item(0)
                ' throw.
                For Each gCircularGauge In _og.CircularGauges
                    Dim pCircularPointer As CircularPointer = gCircularGauge.Pointers.Item(0)

                    ' cmbPointerType is filled from CircularPointerType names whenever Circular is
                    ' picked in cmbGaugeType, so its text parses against this enum here.
                    pCircularPointer.Type = CType([Enum].Parse(GetType(CircularPointerType), CType(cmbPointerType.SelectedItem, String)), _
                                                            Dundas.Gauges.WinControl.CircularPointerType)

                    pCircularPointer.NeedleStyle = CType([Enum].Parse(GetType(NeedleStyle), CType(cmbPointerStyle.SelectedItem, String)), _
                                                            Dundas.Gauges.WinControl.NeedleStyle)

                    ' Needle cap and needle style are set only on the circular pointer; the linear
                    ' branch sets only pointer type and width.
                    pCircularPointer.NeedleCapVisible = chkShowNeedleCap.Checked
                    pCircularPointer.NeedleCapOnTop = chkCapOnTopOfNeedle.Checked
                    ' NumericUpDown values are Decimal while the gauge properties take Single,
                    ' hence the Convert.ToSingle calls throughout.
                    pCircularPointer.NeedleCapWidth = Convert.ToSingle(numCapSize.Value)

                    pCircularPointer.Width = Convert.ToSingle(numPointerWidth.Value)

                    gCircularGauge.BackFrame.Style = CType([Enum].Parse(GetType(BackFrameStyle), CType(cmbFrameStyle.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.BackFrameStyle)

                    gCircularGauge.BackFrame.Shape = CType([Enum].Parse(GetType(BackFrameShape), CType(cmbFrameShape.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.BackFrameShape)

                    ' Colours are kept in the combo boxes as names and rebuilt with
                    ' Color.FromName, so each list entry's text is what becomes the colour.
                    gCircularGauge.BackFrame.BackColor = Color.FromName(CType(cmbBackColor, ComboBox).SelectedItem)
                    gCircularGauge.BackFrame.BackGradientEndColor = Color.FromName(CType(cmbBackColorGradient, ComboBox).SelectedItem)
                    gCircularGauge.BackFrame.BackGradientType = CType([Enum].Parse(GetType(GradientType), CType(cmbBackColorGradientType.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.GradientType)

                    gCircularGauge.BackFrame.FrameColor = Color.FromName(CType(cmbFrameBackColor, ComboBox).SelectedItem)
                    gCircularGauge.BackFrame.FrameGradientEndColor = Color.FromName(CType(cmbFrameBackColorGradient, ComboBox).SelectedItem)
                    gCircularGauge.BackFrame.FrameGradientType = CType([Enum].Parse(GetType(GradientType), CType(cmbFrameBackColorGradientType.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.GradientType)

                    ' All scale settings target only the first scale of the gauge.
                    gCircularGauge.Scales.Item(0).Width = Convert.ToSingle(numScaleBarSize.Value)
                    gCircularGauge.Scales.Item(0).FillColor = Color.FromName(CType(cmbScaleFillColor, ComboBox).SelectedItem)
                    gCircularGauge.Scales.Item(0).FillGradientEndColor = Color.FromName(CType(cmbScaleFillColorGradient, ComboBox).SelectedItem)
                    gCircularGauge.Scales.Item(0).FillGradientType = CType([Enum].Parse(GetType(GradientType), CType(cmbScaleGradientType.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.GradientType)
                    gCircularGauge.Scales.Item(0).ShadowOffset = Convert.ToSingle(numScaleShadowOffset.Value)
                    gCircularGauge.Scales.Item(0).Reversed = chkScaleReversed.Checked
                    ' StartAngle, SweepAngle and Radius are used only for circular scales; the
                    ' linear branch sets start and end margins and a position instead.
                    gCircularGauge.Scales.Item(0).StartAngle = Convert.ToSingle(numStartAngle.Value)
                    gCircularGauge.Scales.Item(0).SweepAngle = Convert.ToSingle(numSweepAngle.Value)
                    gCircularGauge.Scales.Item(0).Radius = Convert.ToSingle(numRadius.Value)

                    ' The tick marks are cast to CustomTickMark to reach Placement and FillColor.
                    CType(gCircularGauge.Scales.Item(0).MinorTickMark, CustomTickMark).Placement = CType([Enum].Parse(GetType(Placement), CType(cmbMinorTickmarkPlacement.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.Placement)
                    CType(gCircularGauge.Scales.Item(0).MajorTickMark, CustomTickMark).Placement = CType([Enum].Parse(GetType(Placement), CType(cmbMajorTickmarkPlacement.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.Placement)

                    gCircularGauge.Scales.Item(0).MinorTickMark.Shape = CType([Enum].Parse(GetType(MarkerStyle), CType(cmbMinorTickmarkShape.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.MarkerStyle)
                    gCircularGauge.Scales.Item(0).MajorTickMark.Shape = CType([Enum].Parse(GetType(MarkerStyle), CType(cmbMajorTickmarkShape.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.MarkerStyle)

                    ' These two lines call ToString on the selected item, so an empty selection
                    ' raises NullReferenceException here instead of failing inside Enum.Parse.
                    CType(gCircularGauge.Scales.Item(0).MinorTickMark, CustomTickMark).FillColor = Color.FromName(CType(cmbMinorTickmarksFillColor, ComboBox).SelectedItem.ToString)
                    CType(gCircularGauge.Scales.Item(0).MajorTickMark, CustomTickMark).FillColor = Color.FromName(CType(cmbMajorTickmarkFillColor, ComboBox).SelectedItem.ToString)

                    ' When the label interval box is unchecked, NaN and a zero offset overwrite
                    ' any earlier interval, so a value typed and then unchecked is not kept on the
                    ' gauge.
                    If chkScaleLabelCustomInterval.Checked Then
                        CType(gCircularGauge.Scales.Item(0).LabelStyle, LinearLabelStyle).Interval = Convert.ToDouble(numScaleLabelInterval.Value)
                        CType(gCircularGauge.Scales.Item(0).LabelStyle, LinearLabelStyle).IntervalOffset = Convert.ToDouble(numScaleLabelOffset.Value)
                    Else
                        CType(gCircularGauge.Scales.Item(0).LabelStyle, LinearLabelStyle).Interval = Double.NaN
                        CType(gCircularGauge.Scales.Item(0).LabelStyle, LinearLabelStyle).IntervalOffset = 0
                    End If

                    CType(gCircularGauge.Scales.Item(0).LabelStyle, LinearLabelStyle).Placement = CType([Enum].Parse(GetType(Placement), CType(cmbScaleLabelPlacement.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.Placement)
                    CType(gCircularGauge.Scales.Item(0).LabelStyle, LinearLabelStyle).FontAngle = Convert.ToSingle(numScaleLabelTextAngle.Value)
                    CType(gCircularGauge.Scales.Item(0).LabelStyle, LinearLabelStyle).ShowEndLabels = chkShowEndLabels.Checked

                    ' Logarithmic is read from the scale itself rather than from a form control,
                    ' so this branch depends on how the scale was set up elsewhere. Here the
                    ' minimum is fixed at 1, and neither chkScaleCustomMinMax nor
                    ' _og.ScaleCustomMinMax is consulted.
                    If gCircularGauge.Scales.Item(0).Logarithmic Then
                        ' The bounds are first set to 1 and the Decimal maximum, and only then to
                        ' the user's maximum, so the range is at its widest between the two steps.
                        gCircularGauge.Scales.Item(0).Minimum = 1
                        gCircularGauge.Scales.Item(0).Maximum = CDbl(Decimal.MaxValue)

                        gCircularGauge.Scales.Item(0).Minimum = 1
                        gCircularGauge.Scales.Item(0).Maximum = CType(numScaleMax.Value, Double)
                    Else
                        ' The flag on _og records that the user fixed the range. It is set True
                        ' here even when the range below is not applied.
                        If chkScaleCustomMinMax.Checked Then
                            _og.ScaleCustomMinMax = True

                            ' The user's range is applied only when the minimum is strictly below
                            ' the maximum. For example, min 10 with max 5, or both 5, leave the
                            ' scale's bounds as they were.
                            If numScaleMin.Value < numScaleMax.Value Then
                                ' Widening to the full Decimal range before writing the real
                                ' bounds means neither assignment is made against the old opposite
                                ' bound. With an old range of 0 to 100 and a new one of 200 to
                                ' 300, setting Minimum to 200 directly would briefly put it above
                                ' Maximum.
                                gCircularGauge.Scales.Item(0).Minimum = CDbl(Decimal.MinValue)
                                gCircularGauge.Scales.Item(0).Maximum = CDbl(Decimal.MaxValue)

                                gCircularGauge.Scales.Item(0).Minimum = CType(numScaleMin.Value, Double)
                                gCircularGauge.Scales.Item(0).Maximum = CType(numScaleMax.Value, Double)
                            End If
                        Else
                            ' When unchecked, only the flag is cleared and the bounds stay as they
                            ' are.
                            _og.ScaleCustomMinMax = False
                        End If
                    End If

                    ' The main scale interval follows the same rule as the label interval: NaN and
                    ' a zero offset unless the custom check box is ticked.
                    If Not chkScaleCustomInterval.Checked Then
                        gCircularGauge.Scales.Item(0).Interval = Double.NaN
                        gCircularGauge.Scales.Item(0).IntervalOffset = 0
                    Else
                        gCircularGauge.Scales.Item(0).Interval = Convert.ToDouble(numInterval.Value)
                        gCircularGauge.Scales.Item(0).IntervalOffset = Convert.ToDouble(numIntervalOffset.Value)
                    End If
                Next gCircularGauge

            ElseIf gtNewGaugeType = GaugeType.Linear Then
                ' Same pattern for linear gauges. Settings shared with the circular branch read
                ' the same controls, so one form state drives whichever type is active.
                For Each gLinearGauge In _og.LinearGauges
                    Dim pLinearPointer As LinearPointer = gLinearGauge.Pointers.Item(0)

                    ' Orientation applies only to linear gauges and comes from its own combo box.
                    gLinearGauge.Orientation = CType([Enum].Parse(GetType(GaugeOrientation), CType(cmbLinearScaleOrientation.SelectedItem, String)), _
                                                            Dundas.Gauges.WinControl.GaugeOrientation)


                    ' Parsed against LinearPointerType, matching the names
                    ' cmbGaugeType_SelectedIndexChanged loads when Linear is selected.
                    pLinearPointer.Type = CType([Enum].Parse(GetType(LinearPointerType), CType(cmbPointerType.SelectedItem, String)), _
                                                            Dundas.Gauges.WinControl.LinearPointerType)
                    pLinearPointer.Width = Convert.ToSingle(numPointerWidth.Value)


                    gLinearGauge.BackFrame.Style = CType([Enum].Parse(GetType(BackFrameStyle), CType(cmbFrameStyle.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.BackFrameStyle)

                    gLinearGauge.BackFrame.Shape = CType([Enum].Parse(GetType(BackFrameShape), CType(cmbFrameShape.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.BackFrameShape)

                    gLinearGauge.BackFrame.BackColor = Color.FromName(CType(cmbBackColor, ComboBox).SelectedItem)
                    gLinearGauge.BackFrame.BackGradientEndColor = Color.FromName(CType(cmbBackColorGradient, ComboBox).SelectedItem)
                    gLinearGauge.BackFrame.BackGradientType = CType([Enum].Parse(GetType(GradientType), CType(cmbBackColorGradientType.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.GradientType)

                    gLinearGauge.BackFrame.FrameColor = Color.FromName(CType(cmbFrameBackColor, ComboBox).SelectedItem)
                    gLinearGauge.BackFrame.FrameGradientEndColor = Color.FromName(CType(cmbFrameBackColorGradient, ComboBox).SelectedItem)
                    gLinearGauge.BackFrame.FrameGradientType = CType([Enum].Parse(GetType(GradientType), CType(cmbFrameBackColorGradientType.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.GradientType)

                    gLinearGauge.Scales.Item(0).Width = Convert.ToSingle(numScaleBarSize.Value)
                    gLinearGauge.Scales.Item(0).FillColor = Color.FromName(CType(cmbScaleFillColor, ComboBox).SelectedItem)
                    gLinearGauge.Scales.Item(0).FillGradientEndColor = Color.FromName(CType(cmbScaleFillColorGradient, ComboBox).SelectedItem)
                    gLinearGauge.Scales.Item(0).FillGradientType = CType([Enum].Parse(GetType(GradientType), CType(cmbScaleGradientType.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.GradientType)
                    gLinearGauge.Scales.Item(0).ShadowOffset = Convert.ToSingle(numScaleShadowOffset.Value)
                    gLinearGauge.Scales.Item(0).Reversed = chkScaleReversed.Checked

                    ' Margins and position take the place of the circular angle and radius
                    ' settings.
                    gLinearGauge.Scales.Item(0).StartMargin = Convert.ToSingle(numLinearScaleStartMargin.Value)
                    gLinearGauge.Scales.Item(0).EndMargin = Convert.ToSingle(numLinearScaleEndMargin.Value)
                    gLinearGauge.Scales.Item(0).Position = Convert.ToSingle(numLinearScalePosition.Value)

                    If chkScaleLabelCustomInterval.Checked Then
                        gLinearGauge.Scales.Item(0).LabelStyle.Interval = Convert.ToDouble(numScaleLabelInterval.Value)
                        gLinearGauge.Scales.Item(0).LabelStyle.IntervalOffset = Convert.ToDouble(numScaleLabelOffset.Value)
                    Else
                        gLinearGauge.Scales.Item(0).LabelStyle.Interval = Double.NaN
                        gLinearGauge.Scales.Item(0).LabelStyle.IntervalOffset = 0
                    End If

                    gLinearGauge.Scales.Item(0).LabelStyle.Placement = CType([Enum].Parse(GetType(Placement), CType(cmbScaleLabelPlacement.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.Placement)
                    gLinearGauge.Scales.Item(0).LabelStyle.FontAngle = Convert.ToSingle(numScaleLabelTextAngle.Value)
                    gLinearGauge.Scales.Item(0).LabelStyle.ShowEndLabels = chkShowEndLabels.Checked

                    CType(gLinearGauge.Scales.Item(0).MinorTickMark, CustomTickMark).Placement = CType([Enum].Parse(GetType(Placement), CType(cmbMinorTickmarkPlacement.SelectedItem, String)), _
                                         Dundas.Gauges.WinControl.Placement)
                    CType(gLinearGauge.Scales.Item(0).MajorTickMark, CustomTickMark).Placement = CType([Enum].Parse(GetType(Placement), CType(cmbMajorTickmarkPlacement.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.Placement)

                    gLinearGauge.Scales.Item(0).MinorTickMark.Shape = CType([Enum].Parse(GetType(MarkerStyle), CType(cmbMinorTickmarkShape.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.MarkerStyle)
                    gLinearGauge.Scales.Item(0).MajorTickMark.Shape = CType([Enum].Parse(GetType(MarkerStyle), CType(cmbMajorTickmarkShape.SelectedItem, String)), _
                                                         Dundas.Gauges.WinControl.MarkerStyle)

                    CType(gLinearGauge.Scales.Item(0).MinorTickMark, CustomTickMark).FillColor = Color.FromName(CType(cmbMinorTickmarksFillColor, ComboBox).SelectedItem.ToString)
                    CType(gLinearGauge.Scales.Item(0).MajorTickMark, CustomTickMark).FillColor = Color.FromName(CType(cmbMajorTickmarkFillColor, ComboBox).SelectedItem.ToString)

                    ' Same logarithmic handling as the circular branch: minimum 1, a widened
                    ' maximum, then the user's maximum.
                    If gLinearGauge.Scales.Item(0).Logarithmic Then
                        gLinearGauge.Scales.Item(0).Minimum = 1
                        gLinearGauge.Scales.Item(0).Maximum = CDbl(Decimal.MaxValue)

                        gLinearGauge.Scales.Item(0).Minimum = 1
                        gLinearGauge.Scales.Item(0).Maximum = CType(numScaleMax.Value, Double)
                    Else
                        If chkScaleCustomMinMax.Checked Then
                            _og.ScaleCustomMinMax = True

                            ' The bounds are widened to the full Decimal range and then set to the
                            ' user's minimum and maximum, the same two-step write as in the
                            ' circular branch.
                            gLinearGauge.Scales.Item(0).Minimum = CDbl(Decimal.MinValue)
                            gLinearGauge.Scales.Item(0).Maximum = CDbl(Decimal.MaxValue)

                            gLinearGauge.Scales.Item(0).Minimum = CType(numScaleMin.Value, Double)
                            gLinearGauge.Scales.Item(0).Maximum = CType(numScaleMax.Value, Double)
                        Else
                            _og.ScaleCustomMinMax = False
                        End If
                    End If

                    If Not chkScaleCustomInterval.Checked Then
                        gLinearGauge.Scales.Item(0).Interval = Double.NaN
                        gLinearGauge.Scales.Item(0).IntervalOffset = 0
                    Else
                        gLinearGauge.Scales.Item(0).Interval = Convert.ToDouble(numInterval.Value)
                        gLinearGauge.Scales.Item(0).IntervalOffset = Convert.ToDouble(numIntervalOffset.Value)
                    End If
                Next gLinearGauge

            End If

            ' The container background is set after either branch, whatever the gauge type.
            _og.BackColor = Color.FromName(CType(cmbBackColorContainer, ComboBox).SelectedItem)
        Catch ex As Exception
            ' Rewrapping keeps the message and holds the original exception as InnerException; the
            ' button handlers catch it and pass it to ClientHelper.HandleException.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the settings but keeps the form open. When IsValid returns False, the message it
    ''' fills in is shown and nothing is saved. Exit Sub inside Try still runs Finally, so the wait
    ''' cursor is always reset.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            Dim strErrMessage As String
            If Not IsValid(strErrMessage) Then
                MessageBox.Show(strErrMessage, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Initialize and LoadProperties run only after the save has finished. RetrieveData
            ' runs last, once the gauges carry the new settings.
            SaveProperties()
            Initialize()
            LoadProperties()

            _og.RetrieveData()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Cancel only closes the form. Settings already written by an earlier Apply stay on _og, since
    ''' nothing here undoes SaveProperties.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps cmbPointerType in step with the gauge type. Its items are replaced by the names of the
    ''' matching pointer enum, which is exactly what SaveProperties parses, and only the scale group
    ''' for that type is enabled.
    ''' </summary>
    Private Sub cmbGaugeType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbGaugeType.SelectedIndexChanged
        Try
            cmbPointerType.Items.Clear()

            ' Enum.Parse returns Object, so this comparison with GaugeType is resolved at run
            ' time. A missing selection makes ToString throw, which the Catch below handles.
            If [Enum].Parse(GetType(GaugeType), CType(cmbGaugeType.SelectedItem.ToString, String)) = GaugeType.Circular Then
                cmbPointerType.Items.AddRange([Enum].GetNames(GetType(CircularPointerType)))
                grpScaleCircularGauge.Enabled = True
                grpScaleLinearGauge.Enabled = False

            ElseIf [Enum].Parse(GetType(GaugeType), CType(cmbGaugeType.SelectedItem.ToString, String)) = GaugeType.Linear Then
                cmbPointerType.Items.AddRange([Enum].GetNames(GetType(LinearPointerType)))
                grpScaleCircularGauge.Enabled = False
                grpScaleLinearGauge.Enabled = True

            End If

            ' Selecting the first item means SaveProperties always finds a pointer type to parse.
            ' If neither branch ran, the list is empty and this throws
            ' ArgumentOutOfRangeException, which is caught.
            cmbPointerType.SelectedIndex = 0
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reset drops form edits, because SaveProperties is not called. The gauge is reset and its
    ''' OLAP data fetched again before the form is reinitialized and reloaded.
    ''' </summary>
    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            _og.ResetGauge()
            _og.GetOLAPData()
            Initialize()
            LoadProperties()

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Only enables or disables the min and max boxes. SaveProperties reads the check box itself,
    ''' so the boxes' values are ignored while it is unchecked.
    ''' </summary>
    Private Sub chkScaleCustomMinMax_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScaleCustomMinMax.CheckedChanged
        Try

            Me.numScaleMax.Enabled = chkScaleCustomMinMax.Checked
            Me.numScaleMin.Enabled = chkScaleCustomMinMax.Checked

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same enabling rule for the main interval and its offset, which SaveProperties reads only
    ''' when this box is checked.
    ''' </summary>
    Private Sub chkScaleCustomInterval_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScaleCustomInterval.CheckedChanged
        Try

            Me.numInterval.Enabled = chkScaleCustomInterval.Checked
            Me.numIntervalOffset.Enabled = chkScaleCustomInterval.Checked

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same enabling rule for the label interval and its offset.
    ''' </summary>
    Private Sub chkScaleLabelCustomInterval_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScaleLabelCustomInterval.CheckedChanged
        Try

            numScaleLabelInterval.Enabled = chkScaleLabelCustomInterval.Checked
            numScaleLabelOffset.Enabled = chkScaleLabelCustomInterval.Checked

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as Apply, followed by Close. If validation fails or any step throws, Close is
    ''' never reached and the form stays open for correction.
    ''' </summary>
    Private Sub cmdOK_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            Dim strErrMessage As String
            If Not IsValid(strErrMessage) Then
                MessageBox.Show(strErrMessage, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            SaveProperties()

            Initialize()
            LoadProperties()

            _og.RetrieveData()

            Me.Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
