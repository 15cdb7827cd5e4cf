Namespace GUI.OLAPControls
''' <summary>
''' The background image of one sheet: the sheet's name and the path of its image file.
''' </summary>
Public Class PresentationImage

	Private _sSheet As String
	Private _sImagePath As String

	Public Sub New(ByVal sheet As String, ByVal imagePath As String)
		_sSheet = sheet
		_sImagePath = imagePath
	End Sub

	Public Property Sheet() As String
		Get
			Return _sSheet
		End Get
		Set(ByVal Value As String)
			_sSheet = Value
		End Set
	End Property

	Public Property imagePath() As String
		Get
			Return _sImagePath
		End Get
		Set(ByVal Value As String)
			_sImagePath = Value
		End Set
	End Property
End Class
End Namespace
