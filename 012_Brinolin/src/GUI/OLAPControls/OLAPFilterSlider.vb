' Pairs a combo box of filter kinds with a ColorSlider, and shapes the slider's range, locks and
' handle visibility to fit the chosen kind. A change of selection in the combo box runs SetFilter,
' which resets locks and handles, pins bounds for percent and count kinds, then raises Changed.
' Slider moves also raise Changed, so listeners hear both through one event. FilterTuple keeps a
' text shown in a label only while a kind other than None is selected. Color requests and color
' changes are passed through from the slider, and the picture box opens an options dialog bound to
' this control.
Imports System.Data.SqlClient
Imports System.windows.forms
Imports System.xml
Imports System.text
Imports C1.Win.C1FlexGrid

Namespace GUI.OLAPControls
Public Class OLAPFilterSlider
    Implements IConditionalColoring

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Init()
    End Sub

    ''' <summary>
    ''' Combo item strings in Init match these names exactly and are added in the same order, so an
    ''' item's index equals its enum value, e.g. index 3 is TopPercent = 3.
    ''' </summary>
    Public Enum FilterType
        None = 0
        TopCount = 1
        BottomCount = 2
        TopPercent = 3
        BottomPercent = 4
        TopSum = 5
        BottomSum = 6
        Above = 7
        Below = 8
        Between = 9
    End Enum

    ''' <summary>
    ''' Setting SelectedIndex to 0 fires SelectedIndexChanged, so SetFilter("None") runs during
    ''' construction and leaves the slider disabled.
    ''' </summary>
    Private Sub Init()
        Try
            Me.cmbFilterTypes.Items.Add("None")
            Me.cmbFilterTypes.Items.Add("TopCount")
            Me.cmbFilterTypes.Items.Add("BottomCount")
            Me.cmbFilterTypes.Items.Add("TopPercent")
            Me.cmbFilterTypes.Items.Add("BottomPercent")
            Me.cmbFilterTypes.Items.Add("TopSum")
            Me.cmbFilterTypes.Items.Add("BottomSum")
            Me.cmbFilterTypes.Items.Add("Above")
            Me.cmbFilterTypes.Items.Add("Below")
            Me.cmbFilterTypes.Items.Add("Between")
            Me.cmbFilterTypes.SelectedIndex = 0
        Catch Ex As Exception
            Throw New Exception(Ex.Message, Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Going to None disables the slider and clears FilterTuple, then the slider range is widened
    ''' to 0 through 100000.
    ''' </summary>
    Public Sub Reset()
        Try
            SetFilter("None")
            Me.Slider.SetMinValue(0)
            Me.Slider.SetMaxValue(100000)
        Catch Ex As Exception
            Throw New Exception(Ex.Message, Ex)
        End Try

    End Sub

    ''' <summary>
    ''' Only count and percent kinds reject negatives, e.g. -1 gives False under TopCount but True
    ''' under Above; any other kind accepts every value.
    ''' </summary>
    Public Function IsMinValueValid(ByVal value As Double) As Boolean
        IsMinValueValid = True
        Try
            Dim Str As String = Me.cmbFilterTypes.SelectedItem
            Dim eFilterType As OLAPFilterSlider.FilterType = GetFilterTypeEnum(Str)
            Select Case eFilterType
                Case FilterType.TopCount, FilterType.BottomCount, FilterType.TopPercent, FilterType.BottomPercent
                    If value < 0 Then
                        IsMinValueValid = False
                    End If
            End Select
        Catch Ex As Exception
            Throw New Exception(Ex.Message, Ex)
        End Try
    End Function

    ''' <summary>
    ''' Only percent kinds cap at 100, e.g. 150 gives False under TopPercent but True under
    ''' TopCount.
    ''' </summary>
    Public Function IsMaxValueValid(ByVal value As Double) As Boolean
        IsMaxValueValid = True
        Try
            Dim Str As String = Me.cmbFilterTypes.SelectedItem
            Dim eFilterType As OLAPFilterSlider.FilterType = GetFilterTypeEnum(Str)
            Select Case eFilterType
                Case FilterType.TopPercent, FilterType.BottomPercent
                    If value > 100 Then
                        IsMaxValueValid = False
                    End If
            End Select
        Catch Ex As Exception
            Throw New Exception(Ex.Message, Ex)
        End Try
    End Function

    ''' <summary>
    ''' Spaces are removed before parsing, so "Top Count" would still give TopCount; Enum.Parse with
    ''' this overload is case-sensitive and throws on a name it does not know.
    ''' </summary>
    Private Function GetFilterTypeEnum(ByVal filter As String) As OLAPFilterSlider.FilterType
        filter = filter.Replace(" ", String.Empty)
        Return System.Enum.Parse(GetType(OLAPFilterSlider.FilterType), filter)
    End Function
    ''' <summary>
    ''' Unlike GetFilterTypeEnum, no spaces are removed, which works only because the item strings
    ''' contain none.
    ''' </summary>
    Public Function GetFilter() As OLAPFilterSlider.FilterType
        Try
            Return System.Enum.Parse(GetType(OLAPFilterSlider.FilterType), Me.cmbFilterTypes.SelectedItem)
        Catch Ex As Exception
            Throw New Exception(Ex.Message, Ex)
        End Try
    End Function

    ''' <summary>
    ''' Both locks and both handles are cleared first, so every kind starts from the same state
    ''' before its own rules apply.
    ''' </summary>
    Public Sub SetFilter(ByVal filter As String)
        Try
            Me.MinLocked = False
            Me.MaxLocked = False
            Me.clSlider.SetSliderMaxVisibility(False)
            Me.clSlider.SetSliderMinVisibility(False)

            Dim sFilter As String = filter
            Dim eFilterType As OLAPFilterSlider.FilterType = GetFilterTypeEnum(filter)
            ' The FilterTuple setter reads the combo box, which may still hold the previous kind
            ' here, but the value is empty, so the label ends up empty either way.
            If eFilterType = FilterType.None Then
                Me.FilterTuple = String.Empty
            End If
            ' When called from outside with a different item, this assignment fires
            ' SelectedIndexChanged, which runs SetFilter again with the same string before this
            ' call continues.
            If Not Me.cmbFilterTypes.SelectedItem = filter Then
                Me.cmbFilterTypes.SelectedItem = filter
            End If
            ' Percent kinds pin the range to 0 through 100 and lock both ends; count kinds pin the
            ' minimum to 0 and keep the current maximum unless it is not above 0, e.g. a maximum
            ' of 0 becomes 100.
            Select Case eFilterType
                Case FilterType.TopPercent, FilterType.BottomPercent
                    clSlider._dblMinValue = 0
                    clSlider._dblMaxValue = 100
                    Me.MaxLocked = True
                    Me.MinLocked = True
                Case FilterType.TopCount, FilterType.BottomCount
                    clSlider._dblMinValue = 0
                    If clSlider._dblMaxValue <= clSlider._dblMinValue Then
                        clSlider._dblMaxValue = 100
                    End If
                    Me.MinLocked = True
                Case Else
                    Me.MaxLocked = False
                    Me.MinLocked = False
            End Select
            ' None hides both handles; Between shows both to mark a range; every other kind shows
            ' only the minimum handle.
            If eFilterType = FilterType.None Then
                Me.clSlider.Enabled = False
                Me.clSlider.SetSliderMaxVisibility(False)
                Me.clSlider.SetSliderMinVisibility(False)
            Else
                Me.clSlider.Enabled = True
                Select Case eFilterType
                    Case FilterType.Between
                        Me.clSlider.SetSliderMinVisibility(True)
                        Me.clSlider.SetSliderMaxVisibility(True)
                    Case Else
                        Me.clSlider.SetSliderMinVisibility(True)
                End Select
            End If
            ' Changed is raised on each call, even when the kind did not change.
            RaiseEvent Changed(Me, New System.EventArgs)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Errors here are handed to ClientHelper instead of being rethrown.
    ''' </summary>
    Public Sub cmbFilterTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFilterTypes.SelectedIndexChanged
        Try
            SetFilter(cmbFilterTypes.SelectedItem)
        Catch Ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(Ex)
        End Try
    End Sub
    Public Event Changed As OLAPFilterSlider.ChangedEventHandler
    Public Delegate Sub ChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Despite its name, this field holds the FilterTuple text, not the filter kind.
    ''' </summary>
    Private _sFilterType As String = String.Empty
    Public Property FilterTuple() As String
        Get
            Return _sFilterType
        End Get
        Set(ByVal Value As String)
            _sFilterType = Value
            ' The tooltip always gets the value, but the label shows it only while a kind other
            ' than None is selected.
            If GetFilterTypeEnum(Me.cmbFilterTypes.SelectedItem) <> FilterType.None Then
                Me.lblFilterTuple.Text = _sFilterType
            Else
                Me.lblFilterTuple.Text = String.Empty
            End If
            Me.ToolTip.SetToolTip(Me.lblFilterTuple, _sFilterType)
        End Set
    End Property

    ''' <summary>
    ''' MaxLocked and MinLocked keep no state of their own; they read and write the slider's
    ''' LockedMax and LockedMin.
    ''' </summary>
    Public Property MaxLocked() As Boolean
        Get
            Return clSlider.LockedMax
        End Get
        Set(ByVal Value As Boolean)
            clSlider.LockedMax = Value
        End Set
    End Property
    Public Property MinLocked() As Boolean
        Get
            Return clSlider.LockedMin
        End Get
        Set(ByVal Value As Boolean)
            clSlider.LockedMin = Value
        End Set
    End Property
    ''' <summary>
    ''' The dialog receives this control; Using disposes it once ShowDialog returns, and any error
    ''' is rewrapped as an ApplicationException.
    ''' </summary>
    Public Sub SetOptions()
        Try
            Using frmOptions As New frmOLAPSlider(Me)
                frmOptions.ShowDialog()
            End Using
        Catch ex As Exception
            Throw New System.ApplicationException(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' FilterTypes and Slider hand out the inner controls, so callers can change them directly
    ''' without going through SetFilter's rules.
    ''' </summary>
    Public ReadOnly Property FilterTypes() As System.Windows.Forms.ComboBox
        Get
            Return cmbFilterTypes
        End Get
    End Property

    Public ReadOnly Property Slider() As Brinolin.GUI.OLAPControls.ColorSlider
        Get
            Return clSlider
        End Get
    End Property
    Public Event ColorChanged As OLAPFilterSlider.ColorChangedEventHandler
    Public Delegate Sub ColorChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub clSlider_ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clSlider.ColorChanged
        Try
            ' With Or, ColorChanged is raised when at least one of the two colors is not
            ' Transparent; if both are Transparent nothing is raised.
            If Not clSlider.MinColor.Name = "Transparent" Or Not clSlider.MaxColor.Name = "Transparent" Then
                RaiseEvent ColorChanged(Me, New System.EventArgs)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Slider moves raise the same Changed event as a change of kind, so a listener cannot tell the
    ''' two apart.
    ''' </summary>
    Private Sub clSlider_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clSlider.ValueChanged
        Try
            RaiseEvent Changed(Me, New System.EventArgs)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Function GetColor(ByVal value As Single) As System.Drawing.Color Implements IConditionalColoring.GetColor
        ' Coloring is done entirely by the slider, so the result follows its current range and
        ' colors.
        Return clSlider.GetColor(value)
    End Function

    Private Sub picBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBox.Click
        Try
            SetOptions()
        Catch ex As Exception
            ' An error from the options dialog is not rethrown; it is handed to ClientHelper.
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hover highlight only; MouseLeave restores the system control color.
    ''' </summary>
    Private Sub picBox_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBox.MouseEnter
        Me.picBox.BackColor = Color.LightSteelBlue
    End Sub
    Private Sub picBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBox.MouseLeave
        Me.picBox.BackColor = SystemColors.Control
    End Sub
End Class
End Namespace
