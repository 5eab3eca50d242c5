' Defines the string keys under which clsThemeNew registers each theme colour and later looks it
' up when styling controls. Each value is spelled exactly like its field name. They are public
' fields rather than constants, so their values can be reassigned.
Namespace ColourNamesBase
Public Module ColourNames
    Public MenuFG As String = "MenuFG"
    Public MenuBG As String = "MenuBG"
    Public TextFG As String = "TextFG"
    Public ControlBG As String = "ControlBG"
    Public ControlFG As String = "ControlFG"
    Public TabHeaderBG As String = "TabHeaderBG"
    Public TabHeaderFG As String = "TabHeaderFG"
    Public ListHeaderBG As String = "ListHeaderBG"
    Public ListHeaderFG As String = "ListHeaderFG"
    Public FormBG As String = "FormBG"
    Public FieldBG As String = "FieldBG"
    Public SelectedRowBG As String = "SelectedRowBG"
    Public SelectedRowFG As String = "SelectedRowFG"
    Public SelectedRowUnfocusedBG As String = "SelectedRowUnfocusedBG"
    Public SelectedRowUnfocusedFG As String = "SelectedRowUnfocusedFG"
End Module
End Namespace
