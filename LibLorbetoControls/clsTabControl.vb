''' <summary>
''' The library's TabControl. clsThemeNew switches it between normal and owner-drawn tab headers.
''' </summary>
Public Class clsTabControl
    Inherits TabControl
End Class
