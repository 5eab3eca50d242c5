Imports LibLorbetoControls
Imports LibLorbetoControls.ColourNamesBase
Imports LibLorbetoControls.CustomControls

''' <summary>
''' The README's example: a form with an SJScrollbar and a few controls, themed by clsThemeNew.
''' </summary>
Module Example
    ''' <summary>
    ''' The controls are built and added first and the theme comes after them. Application.Run is
    ''' last because it blocks until F closes.
    ''' </summary>
    Sub Main()
        Dim F As New Form With {.Text = "LibLorbetoControls example", .ClientSize = New Size(320, 240)}
        Dim Lbl As New Label With {.Text = "Value: 0", .Location = New Point(10, 10), .AutoSize = True}
        Dim Txt As New TextBox With {.Text = "Some text", .Location = New Point(10, 40), .Width = 200}
        Dim Lst As New SJList With {.Location = New Point(10, 75), .Size = New Size(200, 80)}
        Dim Btn As New Button With {.Text = "Save theme", .Location = New Point(10, 170), .AutoSize = True}
        Dim Bar As New SJScrollbar With {.Location = New Point(280, 10), .Height = 220}
        Lst.Items.AddRange({"First", "Second", "Third"})
        ' The lambda reads Bar.Value each time the event fires, so the label always shows the
        ' current value.
        AddHandler Bar.ValueChanged, Sub() Lbl.Text = "Value: " & Bar.Value
        F.Controls.AddRange({Lbl, Txt, Lst, Btn, Bar})

        Dim Theme As New clsThemeNew With {.ThemeName = "Dusk"}
        ' Each colour is stored under its name in the theme, and all of them are in place before
        ' SetTheme is called on F.
        Theme.Colour(ColourNames.FormBG) = Color.FromArgb(45, 45, 48)
        Theme.Colour(ColourNames.MenuFG) = Color.White
        Theme.Colour(ColourNames.TextFG) = Color.Gainsboro
        Theme.Colour(ColourNames.FieldBG) = Color.FromArgb(30, 30, 30)
        Theme.Colour(ColourNames.ControlBG) = Color.DimGray
        Theme.SetTheme(F)
        ' This runs after SetTheme, so the bar ends up with this background even if the theme set
        ' one.
        Bar.SetBarBG(Color.DimGray)
        ' The saved file loads back with New clsThemeNew().LoadTheme("Dusk.theme").
        AddHandler Btn.Click, Sub() Theme.SaveTheme("Dusk.theme")

        Application.Run(F)
    End Sub
End Module
