''' <summary>
''' Contract for a named theme with a collection of ThemeItem colours, Form-level SetTheme and
''' Reset, and XML string round-tripping.
''' </summary>
Public Interface ITheme
    Property ThemeName As String
    Property colColours As LibLorbeto.clsCollection(Of ThemeItem)
    Function [DefaultColour](ByVal Name As String) As Color
    Sub Reset(ByVal F As Form)
    Sub [SetTheme](ByVal F As Form)
    Function DataAsXML() As String
    Function CreateFromXML(ByVal XML As String) As Boolean
    Sub SetToDefault()
End Interface
