' Stands in for DevComponents DotNetBar: the enumerations that the forms set.
Namespace DevComponents.DotNetBar

    Public Enum eCornerType
        Square
    End Enum

    Public Enum eDotNetBarStyle
        StyleManagerControlled
        Windows7
    End Enum

    Public Enum eBarType
        Toolbar
        StatusBar
    End Enum

    Public Enum eDockSide
        None
        Document
    End Enum

    Public Enum eDoubleClickBarBehavior
        None
    End Enum

    ''' <summary>What a ButtonItem shows: Default shows its image when it has one, else its text.</summary>
    Public Enum eButtonStyle
        [Default]
        TextOnlyAlways
        ImageAndText
    End Enum

    Public Enum eTooltipColor
        [Default]
    End Enum

    Public Enum ePropertySort
        None
        Alphabetical
        Categorized
    End Enum

    Public Enum ePropertyGridHelpType
        SuperTooltip
        HelpAccessability
        CommandLink
    End Enum

End Namespace
