' Stand-in for the ComponentOne C1FlexGrid library, written from how this program calls it.
' Enumerations: the values the program names, plus the value each property starts with.

Namespace C1.Win.C1FlexGrid

    ''' <summary>Statistic computed by C1FlexGrid.Aggregate over the numeric cells of a range.</summary>
    Public Enum AggregateEnum
        Sum
        Count
        Average
        Max
        Min
        ''' <summary>Sample standard deviation (n - 1).</summary>
        Std
        ''' <summary>Sample variance (n - 1).</summary>
        Var
        StdPop
        VarPop
    End Enum

    Public Enum AllowDraggingEnum
        None
    End Enum

    Public Enum AllowMergingEnum
        None
        ''' <summary>Adjacent fixed cells with equal text merge (rows/columns with AllowMerging set).</summary>
        FixedOnly
    End Enum

    Public Enum AllowResizingEnum
        None
        Columns
    End Enum

    Public Enum AllowSortingEnum
        None
        ''' <summary>A click on a fixed header cell sorts the rows by that column.</summary>
        Free
    End Enum

    ''' <summary>Grid lines of a cell style.</summary>
    Public Enum BorderStyleEnum
        None
        Flat
    End Enum

    <Flags()> Public Enum ClearFlags
        Content = 1
    End Enum

    ''' <summary>Kept for the program, which stores numeric values here; the grid starts no drag itself.</summary>
    Public Enum DragModeEnum
        Manual
    End Enum

    ''' <summary>Kept for the program, which stores numeric values here; drops go to the control's own events.</summary>
    Public Enum DropModeEnum
        None
    End Enum

    ''' <summary>Parts of a cell; bits other than Background and Border paint the content.</summary>
    <Flags()> Public Enum DrawCellFlags
        Background = 1
        Border = 2
        All = &HFF
    End Enum

    Public Enum DrawModeEnum
        Normal
        ''' <summary>OnOwnerDrawCell/OwnerDrawCell runs for every painted cell.</summary>
        OwnerDraw
    End Enum

    Public Enum FocusRectEnum
        None
        Light
    End Enum

    Public Enum SelectionModeEnum
        [Default]
        Cell
        CellRange
        Row
    End Enum

    ''' <summary>Which cells of a ComboList "..." column show their button: the current one, or all.</summary>
    Public Enum ShowButtonsEnum
        WithFocus
        Always
    End Enum

    <Flags()> Public Enum SortFlags
        None = 0
        Ascending = 1
        Descending = 2
    End Enum

    Public Enum CellStyleEnum
        Normal
        Highlight
    End Enum

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls

    ''' <summary>Border drawn around the whole control.</summary>
    Public Enum BorderStyleEnum
        None
        FixedSingle
    End Enum

End Namespace
