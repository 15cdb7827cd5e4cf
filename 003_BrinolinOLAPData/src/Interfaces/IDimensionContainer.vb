Namespace Interfaces
	Public Interface IDimensionContainer
		Property Dimension() As String
		Property Index() As Integer
		Function GetDimensionType() As DimensionContainer.DimensionType
		Sub SetDimensionType(ByVal type As DimensionContainer.DimensionType)
		Function GetShowMode() As DimensionContainer.ShowMode
		Sub SetShowMode(ByVal showMode As DimensionContainer.ShowMode)
	End Interface
End Namespace
