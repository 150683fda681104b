' Stand-in for the enumerations of the ComponentOne WinForms grid (C1.Win.C1FlexGrid), a commercial
' library that can't be had here; written from Landador's calls, only the values it names or needs.

Namespace C1.Win.C1FlexGrid

    Public Enum AllowDraggingEnum
        None
    End Enum

    Public Enum AllowSortingEnum
        None
        SingleColumn
    End Enum

    Public Enum DrawModeEnum
        Normal
        OwnerDraw
    End Enum

    ''' <summary>Manual lets the grid raise DragOver and DragDrop to its handlers.</summary>
    Public Enum DropModeEnum
        None
        Manual
    End Enum

    Public Enum FocusRectEnum
        None
        Solid
    End Enum

    Public Enum HitTestTypeEnum
        None
        ColumnHeader
        Cell
    End Enum

    Public Enum ImageAlignEnum
        LeftCenter
        CenterCenter
    End Enum

    Public Enum KeyActionEnum
        None
        MoveDown
        MoveAcrossOut
    End Enum

    ''' <summary>RowRange selects whole rows from Row to RowSel; ListBox keeps a set of selected rows
    ''' (Ctrl toggles, Shift extends).</summary>
    Public Enum SelectionModeEnum
        [Default]
        RowRange
        ListBox
    End Enum

    Public Enum SortFlags
        None = 0
        Ascending = 1
        Descending = 2
    End Enum

    <Flags()>
    Public Enum TreeStyleFlags
        None = 0
        Lines = 1
    End Enum

    Public Enum VisualStyle
        Classic
        Office2010Blue
    End Enum

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls

    Public Enum BorderStyleEnum
        None
        FixedSingle
        Light3D
    End Enum

End Namespace
