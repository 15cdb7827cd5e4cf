' A dimension list that reports its column, row and slicer dimensions.
Namespace Interfaces
	Public Interface IDimensionList
		Inherits IList
		Function GetColDimensions() As ArrayList
		Function GetRowDimensions() As Array
		Function GetSlicerDimensions() As ArrayList

	End Interface
End Namespace
