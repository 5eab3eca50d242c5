''' <summary>
''' Supplies the default for each theme colour, each taken from the Windows system colours.
''' clsThemeNew passes these as item defaults and compares the menu colour against DefaultMenuBG to
''' decide when menus and separators fall back to their standard background.
''' </summary>
Public Module modThemeConst

    Public DefaultMenuFG As Color = SystemColors.MenuText
    Public DefaultMenuBG As Color = SystemColors.Menu
    Public DefaultTextFG As Color = SystemColors.WindowText
    Public DefaultFormBG As Color = SystemColors.Control
    Public DefaultFieldBG As Color = SystemColors.Window

    Public DefaultControlBG As Color = SystemColors.Control
    Public DefaultControlFG As Color = SystemColors.ControlText

    Public DefaultTabBG As Color = SystemColors.ButtonFace
    Public DefaultTabFG As Color = SystemColors.ControlText
    Public DefaultListHeaderBG As Color = SystemColors.ButtonFace
    Public DefaultListHeaderFG As Color = SystemColors.ControlText

    Public DefaultSelectedRowBG As Color = SystemColors.Highlight
    Public DefaultSelectedRowFG As Color = SystemColors.HighlightText
    Public DefaultSelectedRowUnfocusedBG As Color = SystemColors.InactiveCaption
    Public DefaultSelectedRowUnfocusedFG As Color = SystemColors.InactiveCaptionText

End Module
