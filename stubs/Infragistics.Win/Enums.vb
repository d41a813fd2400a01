' Stand-in (not the vendor's code): the appearance-related enumerations of Infragistics.Win,
' written from the values the project's files name. Designer files also cast plain numbers to
' some of them (GradientStyle 4 and 24, EmbeddableElementDisplayStyle 3, ButtonDisplayStyle 0
' and 1); an enumeration takes any number, so those casts keep their numbers.
Namespace Infragistics.Win

    ''' <summary>A Boolean setting that may also be left to its default.</summary>
    Public Enum DefaultableBoolean
        [Default] = 0
        [True] = 1
        [False] = 2
    End Enum

    Public Enum Alpha
        [Default] = 0
        UseAlphaLevel = 1
        Opaque = 2
        Transparent = 3
    End Enum

    Public Enum GradientStyle
        [Default] = 0
        None = 1
        Vertical = 2
        Horizontal = 3
        BackwardDiagonal = 4
        ForwardDiagonal = 5
        Elliptical = 6
        Rectangular = 7
        Circular = 8
        VerticalBump = 9
        HorizontalBump = 10
        DiagonalForward = 11
        GlassTop = 12
    End Enum

    Public Enum GradientAlignment
        [Default] = 0
        Element = 1
        Client = 2
        Form = 3
    End Enum

    Public Enum HAlign
        [Default] = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum VAlign
        [Default] = 0
        Top = 1
        Middle = 2
        Bottom = 3
    End Enum

    Public Enum TextTrimming
        [Default] = 0
        None = 1
        Character = 2
        Word = 3
        EllipsisCharacter = 4
        EllipsisWord = 5
        EllipsisPath = 6
    End Enum

    Public Enum TextPlacement
        [Default] = 0
        LeftOfImage = 1
        RightOfImage = 2
        AboveImage = 3
        BelowImage = 4
    End Enum

    Public Enum ImageBackgroundStyle
        [Default] = 0
        Centered = 1
        Stretched = 2
        Tiled = 3
    End Enum

    Public Enum UIElementBorderStyle
        [Default] = 0
        None = 1
        Solid = 2
        Dotted = 3
        Dashed = 4
        Inset = 5
        Raised = 6
        InsetSoft = 7
        RaisedSoft = 8
        Rounded = 9
    End Enum

    Public Enum UIElementButtonStyle
        [Default] = 0
        Flat = 1
        Button = 2
        Button3D = 3
        WindowsXPCommandButton = 4
    End Enum

    Public Enum HeaderStyle
        [Default] = 0
        Standard = 1
        WindowsXPCommand = 2
        WindowsVista = 3
    End Enum

    Public Enum ButtonDisplayStyle
        Always = 0
        OnMouseEnter = 1
        OnCellActivate = 2
        Never = 3
    End Enum

    Public Enum EmbeddableElementDisplayStyle
        [Default] = 0
        Standard = 1
        Office2000 = 2
        OfficeXP = 3
        Office2003 = 4
    End Enum

End Namespace
