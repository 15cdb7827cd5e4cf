' Provides a dialog for editing the minimum and maximum bounds and the lock flags of an
' OLAPFilterSlider. The constructor stores the slider before Initialize copies its current bounds
' and lock states into the controls and disables lock check boxes according to the filter type. On
' OK, IsValid checks the typed bounds; if they pass, the new values are written to the slider, it
' is refreshed, the locks are re-applied from the check boxes and the dialog closes. Cancel closes
' without touching the slider.
Imports System
Imports System.Globalization
Imports System.Windows.Forms
Imports Brinolin.GUI.Controls.ClientHelper

Namespace GUI.OLAPControls

Public Class frmOLAPSlider
    Inherits System.Windows.Forms.Form

	Private _slider As OLAPFilterSlider

    ''' <summary>
    ''' Checks run in stages (presence and numeric format, then range and ordering, then the
    ''' slider's own per-filter rules), and each later stage runs only if the earlier ones passed;
    ''' message returns the reason for the failure.
    ''' </summary>
    Private Function IsValid(ByRef message As String) As Boolean
        Dim valid As Boolean = True
        ' Only the minimum text is compared against this bound, as ±50,000,000.
        Dim MaxVal As Integer = 50000000
        Dim dblMin As Double
        Dim dblMax As Double
        Dim clSliderMin As Double
        Dim clSliderMax As Double

        Try
            If txtMinimum.Text.Length <> 0 Then
                If Not IsNumberValid(NumberStyles.Float, txtMinimum.Text, dblMin) Then
                    valid = False
                    message = "You must enter a numeric value."
                Else
                    clSliderMin = dblMin
                End If
            Else
                valid = False
                message = "You have not entered a minimum value."
            End If
            ' The maximum is checked only when the minimum has already passed.
            If valid Then
                If txtMaximum.Text.Length <> 0 Then
                    If Not IsNumberValid(NumberStyles.Float, txtMaximum.Text, dblMin) Then
                        valid = False
                        message = "You must enter a numeric value."
                    Else
                        clSliderMax = dblMin
                    End If
                Else
                    valid = False
                    message = "You have not entered a maximum value."
                End If
            End If
            If valid Then
                If ParseDouble(txtMinimum.Text, NumberStyles.Float) < -1 * MaxVal Then
                    valid = False
                    message = "The value you have entered is too low."
                End If
                If ParseDouble(txtMinimum.Text, NumberStyles.Float) > MaxVal And valid Then
                    valid = False
                    message = "The value you have entered is too high."
                End If
                ' These two checks do not test valid, so their message overwrites an earlier one:
                ' min "60000000", max "1" first sets "too high", then ends with "higher than
                ' maximum".
                If ParseDouble(txtMinimum.Text, NumberStyles.Float) > ParseDouble(txtMaximum.Text, NumberStyles.Float) Then
                    valid = False
                    message = "Minimum value cannot be higher than maximum value."
                End If
                If ParseDouble(txtMinimum.Text, NumberStyles.Float) = ParseDouble(txtMaximum.Text, NumberStyles.Float) Then
                    valid = False
                    message = "Minimum value cannot equal maximum value."
                End If
            End If
            ' The filter-specific checks receive the values parsed by IsNumberValid above.
            If valid Then
                valid = _slider.IsMinValueValid(clSliderMin)
                If Not valid Then message = "Minimum value is not valid for this filtertype."
            End If
            If valid Then
                valid = _slider.IsMaxValueValid(clSliderMax)
                If Not valid Then message = "Maximum value is not valid for this filtertype."
            End If
            Return valid
        Catch ex As Exception
            ' Any error is rethrown with the same message, keeping the original as the inner
            ' exception.
            Throw New Exception(ex.Message, ex)
        End Try
    End Function


	Public Sub New(ByVal slider As OLAPFilterSlider)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

		Me._slider = slider
		' Initialize reads from _slider, so it must run after the field is assigned.
		Me.Initialize()
	End Sub

	Private Sub Initialize()
		Try
			txtMinimum.Text = CStr(_slider.clSlider.GetMinValue)
			txtMaximum.Text = CStr(_slider.clSlider.GetMaxValue)
			chkLockMin.Checked = _slider.MinLocked
			chkLockMax.Checked = _slider.MaxLocked
			' TopCount/BottomCount disable only the minimum lock, TopPercent/BottomPercent disable
			' both, and other filter types leave both enabled; the checked state still mirrors the
			' slider.
			Select Case _slider.GetFilter
				Case OLAPFilterSlider.FilterType.TopCount, OLAPFilterSlider.FilterType.BottomCount
					chkLockMin.Enabled = False
				Case OLAPFilterSlider.FilterType.TopPercent, OLAPFilterSlider.FilterType.BottomPercent
					chkLockMin.Enabled = False
					chkLockMax.Enabled = False
			End Select
		Catch ex As Exception
			Throw New ApplicationException(ex.Message, ex)
		End Try
	End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		' Set filters on the Slidercontrol
		Try
            Dim message As String = Nothing
            If IsValid(message) Then
                ' Both locks are released before the new bounds are set, and the user's chosen
                ' lock states are applied only after Refresh.
                _slider.MinLocked = False
                _slider.MaxLocked = False
                Dim dblMin As Double = ParseDouble(txtMinimum.Text, NumberStyles.Float)
                _slider.clSlider.SetMinValue(dblMin)
                Dim dblMax As Double = ParseDouble(txtMaximum.Text, NumberStyles.Float)
                _slider.clSlider.SetMaxValue(dblMax)
                _slider.Refresh()
                _slider.MinLocked = chkLockMin.Checked
                _slider.MaxLocked = chkLockMax.Checked
                Me.Close()
            Else
                ' The dialog stays open so the user can correct the entry.
                MessageBox.Show(message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
		Catch ex As Exception
            ' Errors are passed to HandleException, and the form is not closed.
            HandleException(ex)
		End Try
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

End Class

End Namespace
