' Declares a single lookup that returns the dimensions placed on a given axis as an ArrayList.
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Constants.OLAPConstants

Namespace GUI.OLAPControls
    Public Interface ILayoutManager

        Function FindDimensions(ByVal axis As Axis) As ArrayList

    End Interface
End Namespace
