' Stand-in (not the vendor's code): the grid's enumerations, written from the values the
' project's files name.
Namespace Infragistics.Win.UltraWinGrid

    Public Enum Activation
        AllowEdit = 0
        ActivateOnly = 1
        NoEdit = 2
        Disabled = 3
    End Enum

    Public Enum AllowAddNew
        [Default] = 0
        No = 1
        Yes = 2
    End Enum

    Public Enum AllowColMoving
        [Default] = 0
        NotAllowed = 1
        WithinBand = 2
        WithinGroup = 3
    End Enum

    Public Enum AllowColSizing
        [Default] = 0
        None = 1
        Free = 2
        Synchronized = 3
    End Enum

    Public Enum AllowColSwapping
        [Default] = 0
        NotAllowed = 1
        WithinBand = 2
        WithinGroup = 3
    End Enum

    Public Enum AllowRowSummaries
        [Default] = 0
        [False] = 1
        [True] = 2
    End Enum

    Public Enum AutoFitStyle
        None = 0
        ResizeAllColumns = 1
        ExtendLastColumn = 2
    End Enum

    Public Enum CellClickAction
        [Default] = 0
        Edit = 1
        RowSelect = 2
        CellSelect = 3
        EditAndSelectText = 4
    End Enum

    Public Enum CellDisplayStyle
        [Default] = 0
        FormattedText = 1
        PlainText = 2
        FullEditing = 3
    End Enum

    Public Enum ColumnAutoSizeMode
        [Default] = 0
        None = 1
        VisibleRows = 2
        AllRowsInBand = 3
    End Enum

    Public Enum ColumnSizingArea
        [Default] = 0
        HeadersOnly = 1
        EntireColumn = 2
    End Enum

    Public Enum ColumnStyle
        [Default] = 0
        Edit = 1
        EditButton = 2
        CheckBox = 3
        DropDown = 4
        DropDownList = 5
        DropDownValidate = 6
        Button = 7
    End Enum

    Public Enum HeaderClickAction
        [Default] = 0
        [Select] = 1
        SortSingle = 2
        SortMulti = 3
    End Enum

    Public Enum RowSizing
        [Default] = 0
        Fixed = 1
        Free = 2
        AutoFixed = 3
        AutoFree = 4
    End Enum

    Public Enum RowSizingArea
        [Default] = 0
        RowSelectorsOnly = 1
        RowBordersOnly = 2
        EntireRow = 3
    End Enum

    Public Enum ScrollBounds
        ScrollToLastItem = 0
        ScrollToFill = 1
    End Enum

    Public Enum ScrollStyle
        Deferred = 0
        Immediate = 1
    End Enum

    Public Enum Scrollbars
        [Default] = 0
        None = 1
        Horizontal = 2
        Vertical = 3
        Both = 4
        Automatic = 5
    End Enum

    Public Enum SelectType
        [Default] = 0
        None = 1
        [Single] = 2
        Extended = 3
    End Enum

    Public Enum SiblingRow
        First = 0
        Last = 1
        [Next] = 2
        Previous = 3
    End Enum

    Public Enum ViewStyle
        SingleBand = 0
        MultiBand = 1
    End Enum

    Public Enum ViewStyleBand
        Vertical = 0
        Horizontal = 1
        OutlookGroupBy = 2
    End Enum

    ''' <summary>The keyboard-style actions PerformAction carries out.</summary>
    Public Enum UltraGridAction
        ExitEditMode
        EnterEditMode
        EditCellBegin
        EditCellEnd
        DeactivateCell
        AboveCell
        BelowCell
        AboveRow
        BelowRow
        PrevRow
        NextRow
        NextCell
        PrevCell
        NextCellByTab
        PrevCellByTab
        FirstCellInRow
        LastCellInRow
        FirstCellInBand
        LastCellInBand
        FirstCellInGrid
        LastCellInGrid
        FirstRowInBand
        LastRowInBand
        FirstRowInGrid
        LastRowInGrid
        ActivateFirstRow
        ActivateLastRow
        FirstColumnInGrid
        ScrollTop
        ScrollBottom
        CommitRowAndActivateCellRight
        CommitRowAndActivateCellLeft
    End Enum

End Namespace
