' Stand-in for the enumerations of the FarPoint Spread grid and its edit boxes: only the names
' the program's windows and designer files use.

Namespace FarPoint.Win

    Public Enum VisualStyles
        Auto
        [On]
        Off
        [False]
    End Enum

    Public Enum HorizontalAlignment
        Left
        Center
        Right
    End Enum

    Public Enum VerticalAlignment
        Top
        Center
        Bottom
    End Enum

End Namespace

Namespace FarPoint.Win.Spread

    Public Enum CellHorizontalAlignment
        General
        Left
        Center
        Right
    End Enum

    Public Enum CellVerticalAlignment
        General
        Top
        Center
        Bottom
    End Enum

    Public Enum GridLineType
        None
        Flat
        FlatSolid
        FlatVertical
        Lowered
        Raised
        ThickFlat
        ThickLight
        ThickSolid
        ExtendedVertical
        BorderMax
    End Enum

    <Flags()> Public Enum GridLines
        None = 0
        Horizontal = 1
        Vertical = 2
        Both = 3
    End Enum

    Public Enum ScrollBarPolicy
        AsNeeded
        Always
        Never
    End Enum

    Public Enum SplitBoxPolicy
        AsNeeded
        Always
        Never
    End Enum

    Public Enum InputMapMode
        WhenFocused
        WhenAncestorOfFocused
    End Enum

    ''' <summary>
    ''' Only four of FarPoint's operation modes are defined here; the library's MultiSelect and
    ''' ExtendedSelect are absent, so code that names them does not compile against this stub.
    ''' </summary>
    Public Enum OperationMode
        Normal
        [ReadOnly]
        RowMode
        SingleSelect
    End Enum

    Public Enum HeaderAutoText
        Blank
        Numbers
        Letters
    End Enum

    <Flags()> Public Enum SelectionBlockOptions
        None = 0
        Cells = 1
        Rows = 2
        Columns = 4
        Sheet = 8
    End Enum

    Public Enum SelectionStyles
        None
        SelectionColors
        SelectionRenderer
        Both
    End Enum

    Public Enum VerticalPosition
        Nearest
        Top
        Center
        Bottom
    End Enum

    Public Enum HorizontalPosition
        Nearest
        Left
        Center
        Right
    End Enum

    <Flags()> Public Enum TextFileFlags
        None = 0
        ForceCellDelimiter = 1
    End Enum

End Namespace

Namespace FarPoint.Win.Spread.Model

    Public Enum ReferenceStyle
        A1
        R1C1
        [Default]
    End Enum

    Public Enum SelectionUnit
        Cell
        Row
        Column
    End Enum

    Public Enum SelectionPolicy
        [Single]
        Range
        MultiRange
    End Enum

    Public Enum IncludeHeaders
        None
        ColumnHeadersCustomOnly
    End Enum

    Public Enum GroupingPolicy
        Collapse
        Expand
        ExpandParents
    End Enum

End Namespace

Namespace FarPoint.Win.Spread.CellType

    Public Enum DateTimeFormat
        ShortDate
        LongDate
        LongTime
        TimeOnly
        TimeOfDay
        UserDefined
    End Enum

End Namespace

Namespace FarPoint.Win.Input

    Public Enum EditModeCursorPosition
        NearestCharacterBoundary
        FirstCharacter
        [End]
        [Select]
        SelectAll
        AllSelected
        ContainsSelect
    End Enum

    Public Enum AutoCase
        None
        Upper
        UpperCase
        Lower
    End Enum

    Public Enum HorizontalAlignment
        Left
        Center
        Right
        Far
    End Enum

End Namespace

Namespace FarPoint.Excel

    <Flags()> Public Enum ExcelSaveFlags
        NoFlagsSet = 0
        NoFormulas = 1
        SaveAsFiltered = 2
        SaveCustomColumnHeaders = 4
    End Enum

End Namespace
