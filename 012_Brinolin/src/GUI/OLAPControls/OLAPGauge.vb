' Shows values from an OLAP cellset as circular or linear gauges, each with a caption label, on a
' gauge container that also acts as an OLAP data consumer. GetOLAPData drives a refresh: it checks
' that both row and column dimensions exist, raises BeforeDataRetrieved, calls AddData, then
' either hides the control and posts a message to the parent OLAPDataContainer, or saves gauge
' options and positions the labels. The cached cellset _cs feeds both the lazily fetched Cellset
' property and the min/max scan that SetValue uses to size each scale. A change to the bound
' OLAPData sets its DirtyFlag, which shades the control and makes the next mouse move fetch again.
' Filter, sort and writeback first convert a hand-written MDX query before they go on.
Option Strict On
Option Explicit On

Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Helper
Imports System.Text
Imports Dundas.Gauges.WinControl
Imports System.Drawing

Namespace GUI.OLAPControls
Partial Public Class OLAPGauge : Inherits GaugeContainer
	Implements Brinolin.OLAP.Helper.IOLAPDataConsumer

    Public Event MemberSelected(ByVal sender As Object, ByVal e As MemberSelectedEventArgs)
	Public Event BeforeDataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs) Implements Brinolin.OLAP.Helper.IOLAPDataConsumer.BeforeDataRetrieved
	Public Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As Brinolin.GUI.Controls.CustomMenuItemEventArgs) Implements Brinolin.OLAP.Helper.IOLAPDataConsumer.BeforeContextMenuIsShown
	#Region "Fields"

	Public Event DataRetrieved(ByVal sender As Object, ByVal e As System.EventArgs) Implements Brinolin.OLAP.Helper.IOLAPDataConsumer.DataRetrieved
	''' <summary>
	''' Cleared whenever a fetch ends with no data or an error; nothing shown here sets it to True.
	''' </summary>
	Private _bDataFetched As Boolean
	Private _bAutoExecute As Boolean
	Private _linkedReports As ArrayList
	''' <summary>
	''' True between BeginWriteback and EndWriteback; exposed read-only through GetBeginWriteback.
	''' </summary>
	Private _bBeginWriteback As Boolean
	Private _writebackValueList As WritebackValueList
	''' <summary>
	''' Cache behind the Cellset property; set to Nothing after a failed fetch so the next Cellset
	''' read queries again.
	''' </summary>
	Private _cs As ADOMD.Cellset
	Private _enmGaugeType As GaugeType
    Private _bUpdateLinkedReports As Boolean
    Private _gauge As Object
    Private _bScaleCustomMinMax As Boolean
    Private _frmFilter As frmFilter
    Private _frmSort As frmSort
    ''' <summary>
    ''' Tab index handed to every frmGaugeOptions this control creates; Initialize resets it to 0.
    ''' </summary>
    Private _iGaugeOptionTabpage As Byte
	''' <summary>
	''' Built on the first right-click and reused afterwards.
	''' </summary>
	Private _ctxMenu As System.Windows.Forms.ContextMenu
	''' <summary>
	''' "Retrieving data" overlay, recreated by each Initialize call and kept centred by the Resize
	''' handler.
	''' </summary>
	Private _info As Information
	Private _sImagePath As String
    ''' <summary>
    ''' The "0.0000" part always shows four decimals in the pointer tooltips.
    ''' </summary>
    Private Const TOOLTIP_FORMAT As String = "# ### ##0.0000"

    Public Enum GaugeType
        Linear
        Circular
    End Enum
#End Region
    Public Event OLAPDataConsumerSelected(ByVal sender As Object, ByVal e As Brinolin.OLAP.Helper.OLAPDataConsumerEventArgs) Implements Brinolin.OLAP.Helper.IOLAPDataConsumer.OLAPDataConsumerSelected
	Public Event OLAPDataConsumerCreated(ByVal sender As Object, ByVal e As Brinolin.OLAP.Helper.OLAPDataConsumerEventArgs) Implements Brinolin.OLAP.Helper.IOLAPDataConsumer.OLAPDataConsumerCreated


	''' <summary>
	''' WithEvents, so assigning a new OLAPData through the property moves the OLAPDataChanged
	''' handler to the new object.
	''' </summary>
	Private WithEvents _od As OLAPData

	''' <summary>
	''' Initialize also calls ResetGauge, so the new control starts with no gauges, labels or
	''' indicators.
	''' </summary>
	Public Sub New()
		MyBase.BackColor = Color.Gainsboro		
		Initialize()
	End Sub

	''' <summary>
	''' The attribute lets this method appear as the first custom context-menu item; errors are
	''' shown to the user rather than thrown.
	''' </summary>
	<CustomMenuItem("Retrieve Data", 0, True)> Public Sub RetrieveData()
		Try
			GetOLAPData()
		Catch ex As Exception
            ClientHelper.HandleException(ex)
		End Try
	End Sub

	Public Sub Options()
		Try
            ' The dialog is opened on the tab stored in _iGaugeOptionTabpage.
            Dim go As New frmGaugeOptions(Me, _iGaugeOptionTabpage)
            go.ShowDialog()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
	End Sub
	
	''' <summary>
	''' Clears all labels together with both gauge kinds, which keeps label indexes aligned with
	''' gauge indexes for PositionLabel.
	''' </summary>
	Public Sub ResetGauge()
        Try
            CircularGauges.Clear()
            Labels.Clear()
            LinearGauges.Clear()
            NumericIndicators.Clear()
            BackColor = Color.Gainsboro
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub
	
	''' <summary>
	''' Builds a caption by joining the member names of position row on axis 0 and position col on
	''' axis 1 with commas; for members named A and B on axis 0 and C on axis 1 the result is
	''' "A,B,C".
	''' </summary>
	Private Function GetLabel(ByVal row As Integer, ByVal col As Integer) As String
		Try
			Dim m As ADOMD.Member
			Dim p As ADOMD.Position

			Dim sb As New StringBuilder

			p = Cellset.Axes(0).Positions(row)
			For Each m In p.Members
                sb.Append(OLAPData.MemberNameList.GetMemberName(m.Caption, m.UniqueName))
                sb.Append(",")
			Next

            p = Cellset.Axes(1).Positions(col)
			For Each m In p.Members
                sb.Append(OLAPData.MemberNameList.GetMemberName(m.Caption, m.UniqueName))
                sb.Append(",")
			Next

			' Drops the trailing comma left by the loops; an empty builder is returned unchanged
			' as an empty string.
			If sb.Length <> 0 Then sb = sb.Remove(sb.Length - 1, 1)			
			Return sb.ToString
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function	

	''' <summary>
	''' Reading this property runs the query through MDXBuilder on first access and caches the
	''' result in _cs.
	''' </summary>
	Public Property Cellset() As ADOMD.Cellset
		Get
			If _cs Is Nothing Then _cs = MDXBuilder.GETOLAPData(_od, True)
			Return _cs
		End Get
		Set(ByVal Value As ADOMD.Cellset)
			_cs = Value
		End Set
	End Property

    Public Property ScaleCustomMinMax() As Boolean
        Get
            Return _bScaleCustomMinMax
        End Get
        Set(ByVal Value As Boolean)
            _bScaleCustomMinMax = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the scale bounds and pointer for a linear gauge. Bounds are recomputed only when the
    ''' user has not fixed a custom range and the scale is not logarithmic.
    ''' </summary>
    Private Sub SetValue(ByVal value As Double, ByVal s As LinearScale, ByVal p As LinearPointer, ByVal isNumeric As Boolean)
        Try
            If Not _bScaleCustomMinMax AndAlso Not s.Logarithmic Then
                ' Opens the scale to the whole Double range before assigning the new bounds, so
                ' neither bound is set while the other still holds an older, narrower value.
                s.Minimum = Double.MinValue
                s.Maximum = Double.MaxValue

                s.MinimumPin.Enable = True

                If value = 0 Then
                    ' GetMinValue and GetMaxValue return their sentinels when no numeric cell
                    ' exists, so a zero value with no data gets the default range of -100 to 100.
                    If GetMinValue() = Double.MaxValue And GetMaxValue() = Double.MinValue Then
                        s.Minimum = -100
                        s.Maximum = 100
                    Else
                        ' Pads both ends by 110% of their magnitude; cells ranging from 5 to 20
                        ' give Minimum 5 - 5.5 = -0.5 and Maximum 20 + 22 = 42.
                        s.Minimum = GetMinValue() - Math.Abs(GetMinValue()) * 1.1
                        s.Maximum = GetMaxValue() + Math.Abs(GetMaxValue()) * 1.1
                    End If
                ElseIf Not Double.IsNaN(value) Then
                    ' With no recorded maximum, the pointer's own value is padded instead; a value
                    ' of 10 gives Maximum 21.
                    If GetMaxValue() = Double.MinValue Then
                        s.Maximum = value + Math.Abs(value) * 1.1
                    Else
                        s.Maximum = GetMaxValue() + Math.Abs(GetMaxValue()) * 1.1
                    End If

                    If GetMinValue() = Double.MaxValue Then
                        s.Minimum = value - Math.Abs(value) * 1.1
                    Else
                        s.Minimum = GetMinValue() - Math.Abs(GetMinValue()) * 1.1
                    End If
                Else
                    ' NaN values fall back to the fixed -100 to 100 range.
                    s.Minimum = -100
                    s.Maximum = 100
                End If
            End If

            ' A non-numeric cell sets the pointer to NaN, while the scale keeps the range computed
            ' above.
            If isNumeric Then
                p.Value = value
                ' Values within -1 and 1 get two decimals on the scale labels; larger ones are
                ' shown as whole numbers.
                If value <= 1 And value >= -1 Then
                    s.LabelStyle.FormatString = "### ### ##0.00"
                Else
                    s.LabelStyle.FormatString = "### ### ##0"
                End If
            Else
                p.Value = Double.NaN
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same range and format rules as the linear overload, applied to a circular scale and pointer.
    ''' </summary>
    Private Sub SetValue(ByVal value As Double, ByVal s As CircularScale, ByVal p As CircularPointer, ByVal isNumeric As Boolean)
        Try
            If Not _bScaleCustomMinMax AndAlso Not s.Logarithmic Then
                s.Minimum = Double.MinValue
                s.Maximum = Double.MaxValue

                s.MinimumPin.Enable = True

                If value = 0 Then
                    If GetMinValue() = Double.MaxValue And GetMaxValue() = Double.MinValue Then
                        s.Minimum = -100
                        s.Maximum = 100
                    Else
                        s.Minimum = GetMinValue() - Math.Abs(GetMinValue()) * 1.1
                        s.Maximum = GetMaxValue() + Math.Abs(GetMaxValue()) * 1.1
                    End If
                ElseIf Not Double.IsNaN(value) Then
                    If GetMaxValue() = Double.MinValue Then
                        s.Maximum = value + Math.Abs(value) * 1.1
                    Else
                        s.Maximum = GetMaxValue() + Math.Abs(GetMaxValue()) * 1.1
                    End If

                    If GetMinValue() = Double.MaxValue Then
                        s.Minimum = value - Math.Abs(value) * 1.1
                    Else
                        s.Minimum = GetMinValue() - Math.Abs(GetMinValue()) * 1.1
                    End If
                Else
                    s.Minimum = -100
                    s.Maximum = 100
                End If
            End If

            If isNumeric Then
                p.Value = value
                If value <= 1 And value >= -1 Then
                    s.LabelStyle.FormatString = "### ### ##0.00"
                Else
                    s.LabelStyle.FormatString = "### ### ##0"
                End If
            Else
                p.Value = Double.NaN
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one linear gauge and its caption label, then lets SetValue size the scale and place
    ''' the pointer.
    ''' </summary>
    Public Sub AddLinearGauge(ByVal value As Double, ByVal text As String, ByVal isNumeric As Boolean)
        Try
            Dim g As LinearGauge
            Dim l As GaugeLabel
            Dim s As LinearScale
            Dim p As LinearPointer

            ' Names run from 1, so with two gauges already present the new one is LinearGauge3.
            g = LinearGauges.Add("LinearGauge" & (LinearGauges.Count + 1).ToString)
            g.BackFrame.GlassEffect = GlassEffect.Simple
            g.Scales(0).LabelStyle.ShowEndLabels = False

            l = Labels.Add(Guid.NewGuid.ToString)
            ' After the Add, Count equals the new gauge's number, so the label is attached to the
            ' gauge just created.
            l.Parent = "LinearGauge" & LinearGauges.Count.ToString
            l.Text = text

            s = g.Scales(0)
            s.LabelStyle.Font = New Font("Arial", 12, FontStyle.Regular)
            If value <= 1 And value >= -1 Then
                s.LabelStyle.FormatString = "### ### ##0.00"
            Else
                s.LabelStyle.FormatString = "### ### ##0"
            End If

            p = g.Pointers(0)
            p.ScaleName = s.Name
            ' The tooltip always shows the raw value, even when isNumeric is False and the pointer
            ' ends up at NaN.
            p.ToolTip = value.ToString(TOOLTIP_FORMAT)

            SetValue(value, s, p, isNumeric)
            g.Ranges.Clear()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

	''' <summary>
	''' Only the gauge collection matching the current GaugeType is walked.
	''' </summary>
	Private Sub PositionLabels()
		Try
            If _enmGaugeType = GaugeType.Circular Then
                For Each g As CircularGauge In CircularGauges
                    PositionLabel(g)
                Next

            ElseIf _enmGaugeType = GaugeType.Linear Then
                For Each g As LinearGauge In LinearGauges
                    PositionLabel(g)
                Next
            End If
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub	

	''' <summary>
	''' Returns Nothing when a hand-written MDX query cannot be converted; otherwise the query is
	''' converted and refetched before the filter form opens.
	''' </summary>
	Public Function ShowFilter() As frmFilter
		Try
			If _od.UserMDX Then
				If General.ConvertManualQuery(_od) Then
					_od.UserMDX = False
					GetOLAPData()
				Else
                    Exit Function
				End If
			End If
		
			_frmFilter = New frmFilter(OLAPData)
			_frmFilter.Owner = FindForm()
			_frmFilter.Show()

            Return _frmFilter

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

	''' <summary>
	''' Same conversion step as ShowFilter, then shows the sort form owned by the containing form.
	''' </summary>
	Public Sub ShowSort()
		Try
			If _od.UserMDX Then
				If General.ConvertManualQuery(_od) Then
					_od.UserMDX = False
					GetOLAPData()
				Else
					Exit Sub
				End If
			End If
			_frmSort = New frmSort(OLAPData)
			_frmSort.Owner = FindForm()
			_frmSort.Show()
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub
		
	''' <summary>
	''' Restores defaults: gauge type Circular, no image path, custom scale range off and linked
	''' reports updating.
	''' </summary>
	Public Sub Reset()
		Try
			MyBase.BackColor = Color.Gainsboro
			Initialize()
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub

	''' <summary>
	''' Finds the label by the gauge's index in its own collection, which holds only while labels
	''' were added in the same order as gauges, one per gauge. An object of neither gauge type uses
	''' index 0.
	''' </summary>
	Private Sub PositionLabel(ByVal gauge As Object)
		Try
            Dim index As Integer

            If gauge.GetType Is GetType(LinearGauge) Then
                index = LinearGauges.IndexOf(gauge)
            ElseIf gauge.GetType Is GetType(CircularGauge) Then
                index = CircularGauges.IndexOf(gauge)
            End If

            ' Throws when no label exists at that index; the error is rethrown wrapped to the
            ' caller.
            Dim l As GaugeLabel = Labels.Item(index)

			If l Is Nothing Then
                Throw New Exception("Label cannot be null")
            End If

			l.ResizeMode = ResizeMode.None
            If _enmGaugeType = GaugeType.Circular Then
                l.Parent = CircularGauges.Item(index).Name
            ElseIf _enmGaugeType = GaugeType.Linear Then
                l.Parent = LinearGauges.Item(index).Name
            End If
			' The label is 40 by 10 and centred inside a frame that differs by gauge type.
			l.Size.Width = 40
			l.Size.Height = 10
			l.ToolTip = l.Text
			If _enmGaugeType = GaugeType.Circular Then
                ' Circular: X = (100 - 40) / 2 = 30 and Y = 13 + (50 - 10) / 2 = 33.
                l.Location.X = ((100 - l.Size.Width) / 2)
                l.Location.Y = 13 + ((50 - l.Size.Height) / 2)
            ElseIf _enmGaugeType = GaugeType.Linear Then
                ' Linear: X = (125 - 40) / 2 = 42.5 and Y = (35 - 10) / 2 = 12.5.
                l.Location.X = ((125 - l.Size.Width) / 2)
                l.Location.Y = ((35 - l.Size.Height) / 2)
            End If
            ' Int32.MinValue gives the label the lowest z-order.
            l.ZOrder = Int32.MinValue
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub

    Public Function GetMemberNameList() As MemberNameList
        Return _od.MemberNameList
    End Function

    ''' <summary>
    ''' Circular counterpart of AddLinearGauge, with the same naming and label pairing.
    ''' </summary>
    Public Sub AddCircularGauge(ByVal value As Double, ByVal text As String, ByVal isNumeric As Boolean)
        Try
            Dim p As CircularPointer
            Dim s As CircularScale
            Dim g As CircularGauge
            Dim l As GaugeLabel

            g = CircularGauges.Add("CircularGauge" & (CircularGauges.Count + 1).ToString)
            g.BackFrame.GlassEffect = GlassEffect.Simple
            g.Scales(0).LabelStyle.ShowEndLabels = False

            l = Labels.Add(Guid.NewGuid.ToString)
            l.Parent = "CircularGauge" & CircularGauges.Count.ToString
            l.Text = text

            s = g.Scales(0)
            ' Full Double range at first; SetValue narrows it afterwards unless a custom or
            ' logarithmic scale keeps it.
            s.Minimum = Double.MinValue
            s.Maximum = Double.MaxValue

            s.MinimumPin.Enable = True

            s.LabelStyle.Font = New Font("Arial", 12, FontStyle.Regular)
            If value <= 1 And value >= -1 Then
                s.LabelStyle.FormatString = "### ### ##0.00"
            Else
                s.LabelStyle.FormatString = "### ### ##0"
            End If

            p = g.Pointers(0)
            p.ScaleName = s.Name
            ' Set here already, but SetValue replaces it with NaN when isNumeric is False.
            p.Value = value
            p.ToolTip = value.ToString(TOOLTIP_FORMAT)

            g.Ranges.Clear()
            SetValue(value, s, p, isNumeric)

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the control as in writeback mode, after turning a manual MDX query into a designed
    ''' one; if that conversion is refused the flag stays unchanged.
    ''' </summary>
    Public Sub BeginWriteback()
        Try
            If _od.UserMDX Then
                If General.ConvertManualQuery(_od) Then
                    _od.UserMDX = False
                    GetOLAPData()
                Else
                    Exit Sub
                End If
            End If

            _bBeginWriteback = True

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Changing the type clears every gauge and label, then calls AddData.
    ''' </summary>
    Public Property GaugeControl() As GaugeType
        Get
            Return _enmGaugeType
        End Get
        Set(ByVal Value As GaugeType)
            _enmGaugeType = Value
            ResetGauge()
            AddData()
        End Set
    End Property


	Public ReadOnly Property GetBeginWriteback() As Boolean
		Get
			Return _bBeginWriteback
		End Get
	End Property

	''' <summary>
	''' Leaves writeback mode and always refetches; the Finally block empties the value list even
	''' when the refetch fails.
	''' </summary>
	Public Sub EndWriteback(ByVal writeback As Boolean)
		Try
			_bBeginWriteback = False
			If writeback Then
			End If
			GetOLAPData()
		Catch ex As Exception
            ClientHelper.HandleException(ex)
		Finally
			_writebackValueList.Clear()
		End Try
	End Sub

	Public Property ImagePath() As String
		Get
			Return _sImagePath
		End Get
		Set(ByVal Value As String)
			_sImagePath = Value
		End Set
	End Property

	''' <summary>
	''' Shared by the constructor and Reset; it must run before any member that uses _info or
	''' _writebackValueList.
	''' </summary>
	Private Sub Initialize()
		Try
			ResetGauge()
			_sImagePath = String.Empty
			_bDataFetched = False
			_linkedReports = New ArrayList
            _writebackValueList = New WritebackValueList
            _enmGaugeType = GaugeType.Circular

            _bUpdateLinkedReports = True
            _bScaleCustomMinMax = False
            _iGaugeOptionTabpage = CType(0, Byte)
            ' On a repeated call the old overlay is removed and disposed first so only one stays
            ' in Controls.
            If Not _info Is Nothing Then
                Controls.Remove(_info)
                _info.Dispose()
            End If
            _info = New Information("Retrieving Data...")
            Controls.Add(_info)
            _info.Visible = False

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub
	
	Public Function LinkedReports() As ArrayList
		Return _linkedReports
	End Function

    ''' <summary>
    ''' Smallest numeric cell value of the retrieved cellset, or Double.MaxValue (the "nothing
    ''' recorded" sentinel SetValue tests for) when there is none.
    ''' </summary>
    Public Function GetMinValue() As Double
        Dim dMin As Double = Double.MaxValue
        ' GetValues rescans every cell on each call, and SetValue calls these functions several
        ' times per gauge.
        For Each d As Double In GetValues()
            If d < dMin Then dMin = d
        Next
        Return dMin
    End Function

    ''' <summary>
    ''' Largest numeric cell value of the retrieved cellset, or Double.MinValue when there is none.
    ''' </summary>
    Public Function GetMaxValue() As Double
        Dim dMax As Double = Double.MinValue
        For Each d As Double In GetValues()
            If d > dMax Then dMax = d
        Next
        Return dMax
    End Function

    ''' <summary>
    ''' Collects every numeric cell value, walking axis 0 positions in the outer loop and axis 1
    ''' positions in the inner one. It reads _cs directly, so it returns an empty list before any
    ''' fetch.
    ''' </summary>
    Private Function GetValues() As List(Of Double)
        Dim values As New List(Of Double)
        Dim v As Object
        If _cs Is Nothing Then Return values
        For r As Integer = 0 To _cs.Axes(0).Positions.Count - 1
            For c As Integer = 0 To _cs.Axes(1).Positions.Count - 1
                v = _cs.Item(r, c).Value
                ' Cells holding empty or text values are skipped, so they never affect the min/max
                ' used for scales.
                If IsNumeric(v) Then values.Add(CDbl(v))
            Next
        Next
        Return values
    End Function
	''' <summary>
	''' Shadows the base member of the same name.
	''' </summary>
	Public Shadows Property OLAPData() As OLAPData Implements Brinolin.OLAP.Helper.IOLAPDataConsumer.OLAPData
		Get
			Return _od
		End Get
		Set(ByVal Value As OLAPData)			
            _od = Value
		End Set
	End Property

	''' <summary>
	''' True only when the bound OLAPData has at least one column dimension and at least one row
	''' dimension.
	''' </summary>
	Private Function CanGetData() As Boolean
		Try
			Dim canget As Boolean = True
			If Me.OLAPData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Col).Count = 0 Then canget = False
			If Me.OLAPData.DimensionList.GetDimensions(DimensionContainer.DimensionType.Row).Count = 0 Then canget = False
			Return canget
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

	Public Property UpdateLinkedReports() As Boolean
		Get
			Return _bUpdateLinkedReports
		End Get
		Set(ByVal Value As Boolean)
			_bUpdateLinkedReports = Value
		End Set
	End Property

	''' <summary>
	''' Refreshes the gauges from the bound query. The parent must be an OLAPDataContainer, because
	''' each no-data or error path writes its message there.
	''' </summary>
	Public Sub GetOLAPData()        
		Try
			' Without both row and column dimensions the control is hidden with a no-data message
			' and no query runs.
			If CanGetData() Then
				RaiseEvent BeforeDataRetrieved(Me, New System.EventArgs)

				_info.Text = "Retrieving data..."
                _info.Visible = True
                _info.Refresh()
                ' Shrinks any enlarged gauge before the gauges are rebuilt.
                DeselectGauge()
                ' The options are read from the gauges that AddData replaces, so the new ones take them over.
                Dim go As frmGaugeOptions = Nothing
                If CircularGauges.Count + LinearGauges.Count > 0 Then go = New frmGaugeOptions(Me, _iGaugeOptionTabpage)
                AddData()
				' A result without exactly two axes counts as no data; the Finally block still
				' hides the overlay.
				If Cellset.Axes.Count() <> 2 Then
                    Me.Visible = False
					_bDataFetched = False
					CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"
					CType(Me.Parent, OLAPDataContainer).IsError = False
					Exit Sub
				ElseIf Cellset.Axes(0).Positions.Count = 0 Or Cellset.Axes(1).Positions.Count = 0 Then
					Me.Visible = False
                    _info.Visible = False
					CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"
					CType(Me.Parent, OLAPDataContainer).IsError = False
					_bDataFetched = False
					Exit Sub
                Else
                    Me.Visible = True
					' Created here when there were no gauges before AddData, then SaveProperties
					' is called on it.
					If go Is Nothing Then go = New frmGaugeOptions(Me, _iGaugeOptionTabpage)
                    go.SaveProperties()
                    PositionLabels()
                End If

				Exit Sub
			End If
            ' Reached only when CanGetData returned False.
            Me.Visible = False
			DataFetched = False
            CType(Me.Parent, OLAPDataContainer).IsError = False
            CType(Me.Parent, OLAPDataContainer).Message = "No Data Has Been Retrieved"

		Catch ex As Exception
			' The base exception's message is shown by the parent container, and the cache is
			' cleared so the next Cellset read queries afresh.
			Me.Visible = False
            CType(Me.Parent, OLAPDataContainer).IsError = True
            CType(Me.Parent, OLAPDataContainer).Message = ex.GetBaseException().Message
			_cs = Nothing
			_bDataFetched = False

		Finally
            ' Runs on every path, including the early Exit Sub branches.
            _info.Visible = False
            Me.Cursor = Cursors.Default
		End Try
	End Sub
	
	Public Property AutoExecute() As Boolean
		Get
			Return _bAutoExecute
		End Get
		Set(ByVal Value As Boolean)
			_bAutoExecute = Value
		End Set
	End Property

	Public Property GaugeOptionsTabpage() As Byte
		Get
			Return _iGaugeOptionTabpage
		End Get
		Set(ByVal Value As Byte)
			_iGaugeOptionTabpage = Value
		End Set
	End Property
	
	Public Property DataFetched() As Boolean
		Get
			Return _bDataFetched
		End Get
		Set(ByVal Value As Boolean)
			_bDataFetched = Value
		End Set
	End Property

	Private Sub GetOLAPDataImpl()
		Try
			
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Sub
	
	''' <summary>
	''' Hands out a copy, so changes made by the receiver do not touch this control's OLAPData.
	''' </summary>
	Public Function GetOLAPDataFromSelection() As OLAPData Implements Brinolin.OLAP.Helper.IOLAPDataConsumer.GetOLAPDataFromSelection
		Return _od.GetOLAPDataCopy
	End Function

	''' <summary>
	''' The whole control counts as the selection.
	''' </summary>
	Public ReadOnly Property SelectedItem() As Object Implements Brinolin.OLAP.Helper.IOLAPDataConsumer.SelectedItem
		Get
			Return Me
		End Get
	End Property

    ''' <summary>
    ''' Only circular gauges are reset; AutoLayout is turned back on so they return to their
    ''' laid-out places.
    ''' </summary>
    Public Sub DeselectGauge()
        Try
            MyBase.AutoLayout = True
            For Each g As CircularGauge In CircularGauges
                If g.Selected = True Then
                    g.Selected = False
                End If
                g.ZOrder = 0
            Next
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

	''' <summary>
	''' One of two MouseDown handlers: this one raises OLAPDataConsumerSelected on every press and
	''' shows the context menu on a single right-click.
	''' </summary>
	Private Sub OLAPGauge_MouseDown2(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
		Try
			RaiseEvent OLAPDataConsumerSelected(Me, New OLAPDataConsumerEventArgs(Me.Parent, Me))
			If e.Button = System.Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then
				If _ctxMenu Is Nothing Then
                    _ctxMenu = ControlHelper.GetContextMenu(Me)
				Else
					' From the second right-click on, the last two items of the reused menu are
					' removed before BeforeContextMenuIsShown is raised with that menu again.
					_ctxMenu.MenuItems.RemoveAt(_ctxMenu.MenuItems.Count - 1)
					_ctxMenu.MenuItems.RemoveAt(_ctxMenu.MenuItems.Count - 1)
				End If
				RaiseEvent BeforeContextMenuIsShown(Me, New CustomMenuItemEventArgs(_ctxMenu))
				_ctxMenu.Show(Me, New Point(e.X, e.Y))
			End If
		Catch ex As Exception
            ClientHelper.HandleException(ex)
		End Try
	End Sub


    ''' <summary>
    ''' While the query has unfetched changes, a fill with alpha 20 in the inactive-caption colour
    ''' shades the whole control.
    ''' </summary>
    Private Sub OLAPGauge_PostPaint(ByVal sender As Object, ByVal e As Dundas.Gauges.WinControl.GaugePaintEventArgs) Handles MyBase.PostPaint
        If _od.DirtyFlag Then
            Using br As New SolidBrush(Color.FromArgb(20, SystemColors.InactiveCaption))
                e.Graphics.FillRectangle(br, New RectangleF(0, 0, Width, Height))
            End Using
        End If
    End Sub

	''' <summary>
	''' Only the first change after a fetch sets the flag and repaints; later changes find it
	''' already set.
	''' </summary>
	Private Sub _od_OLAPDataChanged(ByVal sender As Object, ByVal e As OLAPDataChangedEventArgs) Handles _od.OLAPDataChanged
		Try
			If Not _od.DirtyFlag Then
                _od.DirtyFlag = True
                Refresh()
            End If
		Catch ex As Exception
            ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' Keeps the overlay centred; an exception here, such as one from a Resize raised before
	''' Initialize created _info, is ignored.
	''' </summary>
	Private Sub OLAPGauge_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		Try
			_info.Left = CInt(((Width - _info.Width) / 2))
			_info.Top = CInt(((Height - _info.Height) / 2))
		Catch ex As Exception
			
		End Try
	End Sub

	''' <summary>
	''' Clicking a circular gauge toggles it between its laid-out place and an enlarged view; every
	''' other selected circular gauge is shrunk back first.
	''' </summary>
	Private Sub OLAPGauge_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
		Try
			Dim gauge1 As GaugeBase
			Dim gauge2 As GaugeBase
			Dim loc As GaugeLocation
			Dim size As GaugeSize
			Dim result As HitTestResult = HitTest(e.X, e.Y)

			' Clicks on empty space or on linear gauges change nothing.
			If result.Object Is Nothing Then Return
            If result.Object.GetType Is GetType(CircularGauge) Then
                gauge1 = CType(result.Object, GaugeBase)
                For Each gauge2 In CircularGauges
                    If gauge2.Selected = True And Not gauge2 Is gauge1 Then
                        gauge2.Selected = False
                        MyBase.AutoLayout = True
                        gauge2.ZOrder = 0
                    End If
                Next
                ' Enlarging turns AutoLayout off in effect by giving the gauge a fixed 96 by 96
                ' frame at (2, 2) and z-order 10000 so it covers the others.
                If Not gauge1.Selected Then
                    loc = New GaugeLocation
                    loc.X = 2
                    loc.Y = 2
                    size = New GaugeSize
                    size.Height = 96
                    size.Width = 96

                    gauge1.Selected = True
                    gauge1.Location = loc
                    gauge1.Size = size
                    gauge1.ZOrder = 10000
                ElseIf gauge1.Selected Then
                    gauge1.Selected = False
                    MyBase.AutoLayout = True
                    gauge1.ZOrder = 0
                End If
            End If

		Catch ex As Exception
            ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' Escape shrinks any enlarged circular gauge.
	''' </summary>
	Private Sub OLAPGauge_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Try
			If e.KeyCode = Keys.Escape Then DeselectGauge()
		Catch ex As Exception
            ClientHelper.HandleException(ex)
		End Try
	End Sub

	''' <summary>
	''' Any mouse movement over a dirty control triggers a full refetch, showing the wait cursor
	''' meanwhile.
	''' </summary>
	Private Sub OLAPGauge_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
		Try
            If _od.DirtyFlag Then
                Cursor = Cursors.WaitCursor
                GetOLAPData()
            End If
		Catch ex As Exception
            ClientHelper.HandleException(ex)
		Finally
            Cursor = Cursors.Default
		End Try
	End Sub

End Class
End Namespace
