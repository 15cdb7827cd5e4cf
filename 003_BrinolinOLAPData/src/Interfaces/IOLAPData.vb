' Contract for reading and changing filter mode and sort direction; filter mode is reachable both
' as a property and through get/set methods.
Namespace Interfaces
	Public Interface IOLAPData
		Property FilterMode() As OLAPData.FilterMode
		Function GetFilterMode() As OLAPData.FilterMode
		Function GetSortDirection() As OLAPData.SortDirection
		Sub SetFilterMode(ByVal value As OLAPData.FilterMode)
		Sub SetSortDirection(ByVal value As OLAPData.SortDirection)
	End Interface
End Namespace
