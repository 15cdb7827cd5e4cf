' Carries the location of a hierarchy as event data: server, database, cube, dimension and
' hierarchy names. Each value is set once in the constructor and read back only through read-only
' properties.
Namespace GUI.OLAPControls
Public Class DimensionEventArgs
	Inherits EventArgs

	Private _sServer As String
	Private _sDatabase As String
	Private _sCube As String
	Private _sDimension As String
	Private _sHierarchy As String
	''' <summary>
	''' Stores each argument exactly as given, with no null or empty checks, so any property can
	''' return Nothing or an empty string.
	''' </summary>
	Public Sub New(ByVal server As String, ByVal database As String, ByVal cube As String, ByVal dimension As String, ByVal hierarchy As String)
		MyBase.New()
		_sServer = server
		_sDatabase = database
		_sCube = cube
		_sDimension = dimension
		_sHierarchy = hierarchy
    End Sub


	Public ReadOnly Property Server() As String
		Get
			Return _sServer
		End Get
	End Property


	Public ReadOnly Property Database() As String
		Get
			Return _sDatabase
		End Get
	End Property


	Public ReadOnly Property Cube() As String
		Get
			Return _sCube
		End Get
	End Property


	Public ReadOnly Property Dimension() As String
		Get
			Return _sDimension
		End Get
	End Property


	Public ReadOnly Property Hierarchy() As String
		Get
            Return (_sHierarchy)
        End Get
    End Property
End Class
End Namespace
