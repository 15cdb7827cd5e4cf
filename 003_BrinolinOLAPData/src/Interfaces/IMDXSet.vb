Namespace Interfaces
	''' <summary>
	''' One set of an MDXList: its MDX text and the unique name it is keyed by.
	''' </summary>
	Public Interface IMDXSet
		Property MDX() As String
		Property uniqueName() As String
	End Interface
End Namespace
