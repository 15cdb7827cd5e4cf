Imports Brinolin.OLAP.Constants

Namespace GUI.OLAPControls
''' <summary>
''' Raised by LayoutManager when a dimension is added, moved or removed. Axis is the axis
''' the dimension is on (for a move, the target axis); AxisTo equals it unless a move
''' gives the source in AxisFrom. Cancel is read back after DimensionBeforeAdded.
''' </summary>
Public Class LayoutManagerEventArgs
	Inherits System.EventArgs

	Private _axisFrom As OLAPConstants.Axis
	Private _axisTo As OLAPConstants.Axis
	Private _sDimension As String
	Private _sHierarchy As String
	Private _iIndexFrom As Integer
	Private _iIndexTo As Integer
	Private _mouseButtons As MouseButtons
	Private _bCancel As Boolean

	Public Sub New(ByVal axis As OLAPConstants.Axis, ByVal dimension As String, ByVal mb As MouseButtons)
		Me.New(axis, dimension, String.Empty, -1, mb)
	End Sub

	Public Sub New(ByVal axis As OLAPConstants.Axis, ByVal dimension As String, ByVal hierarchy As String, ByVal index As Integer, ByVal mb As MouseButtons)
		MyBase.New()
		_axisFrom = axis
		_axisTo = axis
		_sDimension = dimension
		_sHierarchy = hierarchy
		_iIndexFrom = index
		_iIndexTo = index
		_mouseButtons = mb
	End Sub

	Public Sub New(ByVal axisFrom As OLAPConstants.Axis, ByVal axisTo As OLAPConstants.Axis, ByVal indexFrom As Integer, ByVal indexTo As Integer, ByVal mb As MouseButtons)
		MyBase.New()
		_axisFrom = axisFrom
		_axisTo = axisTo
		_iIndexFrom = indexFrom
		_iIndexTo = indexTo
		_mouseButtons = mb
	End Sub

	Public ReadOnly Property Axis() As OLAPConstants.Axis
		Get
			Return _axisTo
		End Get
	End Property

	Public ReadOnly Property AxisFrom() As OLAPConstants.Axis
		Get
			Return _axisFrom
		End Get
	End Property

	Public ReadOnly Property AxisTo() As OLAPConstants.Axis
		Get
			Return _axisTo
		End Get
	End Property

	Public ReadOnly Property Dimension() As String
		Get
			Return _sDimension
		End Get
	End Property

	Public ReadOnly Property Hierarchy() As String
		Get
			Return _sHierarchy
		End Get
	End Property

	Public ReadOnly Property IndexFrom() As Integer
		Get
			Return _iIndexFrom
		End Get
	End Property

	Public ReadOnly Property IndexTo() As Integer
		Get
			Return _iIndexTo
		End Get
	End Property

	Public ReadOnly Property MouseButtons() As MouseButtons
		Get
			Return _mouseButtons
		End Get
	End Property

	Public Property Cancel() As Boolean
		Get
			Return _bCancel
		End Get
		Set(ByVal Value As Boolean)
			_bCancel = Value
		End Set
	End Property
End Class

''' <summary>
''' Raised by LayoutManager before it switches rows and columns; a handler sets Cancel to stop it.
''' </summary>
Public Class SwitchDimensionsEventArgs
	Inherits System.EventArgs

	Private _bCancel As Boolean

	Public Sub New(ByVal cancel As Boolean)
		MyBase.New()
		_bCancel = cancel
	End Sub

	Public Property Cancel() As Boolean
		Get
			Return _bCancel
		End Get
		Set(ByVal Value As Boolean)
			_bCancel = Value
		End Set
	End Property
End Class
End Namespace
