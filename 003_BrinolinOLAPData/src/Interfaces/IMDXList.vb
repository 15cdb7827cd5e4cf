' A list whose contents GetSet returns as one set string.
Imports Brinolin.OLAP.Constants

Namespace Interfaces
	Public Interface IMDXList
		Inherits IList
		Function GetSet() As String
	End Interface
End Namespace
