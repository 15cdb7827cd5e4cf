Namespace GUI.OLAPControls
Public Class OLAPBrowserEventArgs
	Inherits EventArgs

	'Class level variables to put the arguments in
	Private _sServer As String
	Private _sProvider As String
	Private _bCancel As Boolean

	'Constructor that takes the arguments
	Public Sub New(ByVal server As String, ByVal provider As String)
		MyBase.New()
		_sServer = server
		_sProvider = provider
	End Sub

	'Property that exposes the values to the outside
	Public ReadOnly Property Server() As String
		Get
			Return _sServer
		End Get
	End Property

	'Property that exposes the values to the outside
	Public ReadOnly Property Provider() As String
		Get
			Return _sProvider
		End Get
	End Property

	''' <summary>
	''' The only writable member, so a handler can answer back through it; it starts False until a
	''' handler sets it.
	''' </summary>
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
