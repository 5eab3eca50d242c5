Imports LibLorbetoControls
Imports LibLorbetoControls.CustomControls
Imports LibLorbetoControls.ColourNamesBase

''' <summary>
''' clsThemeNew as a program uses it: themes a form, resets it and keeps it in a file.
''' </summary>
Public Class ThemeTests
    ''' <summary>
    ''' Every slot the tests read gets a distinct colour, so each assertion shows which slot a
    ''' property came from. The name holds &amp;, &lt; and &gt;, which are special in XML, so saving
    ''' and loading must escape them.
    ''' </summary>
    Private Function DarkTheme() As clsThemeNew
        Dim T As New clsThemeNew With {.ThemeName = "Dark & <Night>"}
        T.Colour(ColourNames.MenuFG) = Color.White
        T.Colour(ColourNames.MenuBG) = Color.FromArgb(30, 30, 30)
        T.Colour(ColourNames.TextFG) = Color.Gainsboro
        T.Colour(ColourNames.ControlBG) = Color.DimGray
        T.Colour(ColourNames.ControlFG) = Color.Yellow
        T.Colour(ColourNames.FieldBG) = Color.Black
        T.Colour(ColourNames.SelectedRowBG) = Color.Navy
        T.Colour(ColourNames.SelectedRowFG) = Color.Orange
        T.Colour(ColourNames.SelectedRowUnfocusedBG) = Color.Maroon
        T.Colour(ColourNames.SelectedRowUnfocusedFG) = Color.Pink
        T.Colour(ColourNames.ListHeaderBG) = Color.Teal
        T.Colour(ColourNames.ListHeaderFG) = Color.Lime
        T.Colour(ColourNames.FormBG) = Color.FromArgb(40, 40, 40)
        Return T
    End Function

    <Fact>
    Public Sub SetThemeColoursEveryKindOfControl()
        ' One control of each kind is added so that every branch of SetTheme is reached. The label
        ' sits inside the group box to check that children of containers are themed.
        Using F As New Form, Grp As New GroupBox, Tabs As New TabControl
            Dim Btn As New Button, Txt As New TextBox, Rtf As New RichTextBox, Lst As New ListBox, Cmb As New ComboBox
            Dim Lvw As New ListView, Lbl As New Label, SJ As New SJList, Menu As New MenuStrip
            Dim Item As New ToolStripMenuItem("File"), Sep As New ToolStripSeparator, Quit As New ToolStripMenuItem("Quit")
            ' The drop-down holds a separator and a nested item, so items below the menu bar are
            ' themed as well. Quit later shows MenuBG.
            Item.DropDownItems.AddRange({Sep, Quit})
            Menu.Items.Add(Item)
            Lvw.Items.Add("row")
            Tabs.TabPages.Add("One")
            Grp.Controls.Add(Lbl)
            F.Controls.AddRange({Btn, Txt, Rtf, Lst, Cmb, Lvw, SJ, Menu, Tabs, Grp})
            Dim T As clsThemeNew = DarkTheme()

            T.SetTheme(F)

            Assert.Equal(FlatStyle.Flat, Btn.FlatStyle)
            Assert.Equal(Color.DimGray, Btn.BackColor)
            Assert.Equal(Color.Gainsboro, Btn.ForeColor)
            ' Field-like controls, SJList included, take TextFG on FieldBG.
            For Each C As Control In {Txt, Rtf, Lst, Cmb, Lvw, SJ}
                Assert.Equal(Color.Gainsboro, C.ForeColor)
                Assert.Equal(Color.Black, C.BackColor)
            Next C
            Assert.Equal(BorderStyle.FixedSingle, Txt.BorderStyle)
            Assert.Equal(FlatStyle.Flat, Cmb.FlatStyle)
            ' ListView items are coloured one by one, not only the list itself.
            Assert.Equal(Color.Black, Lvw.Items(0).BackColor)
            Assert.Equal(Color.Gainsboro, Lvw.Items(0).ForeColor)
            ' SJList's selection, unfocused-selection and header colours map slot for slot from
            ' the theme.
            Assert.Equal({Color.Navy, Color.Orange, Color.Maroon, Color.Pink, Color.Teal, Color.Lime},
                         {SJ.HighlightBG, SJ.HighlightFG, SJ.UnfocusedRowBG, SJ.UnfocusedRowFG, SJ.ListHeaderBG, SJ.ListHeaderFG})
            Assert.Equal(Color.White, Menu.ForeColor)
            Assert.Equal(Color.FromArgb(30, 30, 30), Quit.BackColor)
            Assert.Equal(TabDrawMode.OwnerDrawFixed, Tabs.DrawMode)
            ' The group box takes ControlFG for its text, while the label inside it takes TextFG
            ' on ControlBG.
            Assert.Equal(Color.Yellow, Grp.ForeColor)
            Assert.Equal(Color.DimGray, Grp.BackColor)
            Assert.Equal(Color.DimGray, Lbl.BackColor)
            Assert.Equal(Color.Gainsboro, Lbl.ForeColor)
            Assert.Equal(Color.FromArgb(40, 40, 40), F.BackColor)

            ' The default control colour hands buttons back to the system.
            T.SetToDefault()
            ' After SetToDefault, a second SetTheme gives buttons back their system style and
            ' colours, and gives menu items the system menu text colour.
            T.SetTheme(F)
            Assert.Equal(FlatStyle.System, Btn.FlatStyle)
            Assert.Equal(SystemColors.Control, Btn.BackColor)
            Assert.Equal(SystemColors.MenuText, Quit.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub CustomColourIsOneOfTheCustomColours()
        ' The default indexer is one-based over CustomColours. T(2) writes the second element and
        ' T(3) reads the third.
        Dim T As New clsThemeNew With {.CustomColours = {1, 2, 3}}
        T(2) = 99
        Assert.Equal({1, 99, 3}, T.CustomColours)
        Assert.Equal(3, T(3))
    End Sub

    <Fact>
    Public Sub ResetRestoresDefaultsAndRecolouredListItems()
        Using F As New Form
            Dim Lvw As New ListView
            Lvw.Items.Add("plain")
            ' An item with its own ForeColor keeps it under SetTheme.
            Lvw.Items.Add("marked").ForeColor = Color.Red
            F.Controls.Add(Lvw)
            Dim T As clsThemeNew = DarkTheme()

            T.SetTheme(F)
            Assert.Equal(Color.Gainsboro, Lvw.Items(0).ForeColor)
            Assert.Equal(Color.Red, Lvw.Items(1).ForeColor)

            ' Reset returns every ThemeItem to its DefaultColor. It also resets the form's
            ' colours, including the item that had its own ForeColor.
            T.Reset(F)
            For Each I As ThemeItem In T.colColours
                Assert.Equal(I.DefaultColor, I.Color)
            Next I
            Assert.Equal(SystemColors.WindowText, Lvw.Items(1).ForeColor)
            Assert.Equal(SystemColors.Window, Lvw.BackColor)
            Assert.Equal(SystemColors.Control, F.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub SavedThemeLoadsBackIntoANewTheme()
        ' GetTempFileName creates an empty file, which SaveTheme overwrites.
        Dim ThemeFile As String = Path.GetTempFileName
        Dim T As clsThemeNew = DarkTheme()
        ' Teal's alpha is 255, so ToArgb is negative. Together with 255 and 0, this checks that
        ' positive, negative and zero values round-trip.
        T.CustomColours = {255, Color.Teal.ToArgb, 0}

        Assert.True(T.SaveTheme(ThemeFile))
        Dim Loaded As New clsThemeNew
        Assert.True(Loaded.LoadTheme(ThemeFile))

        Assert.Equal(T.ThemeName, Loaded.ThemeName)
        ' Each colour is compared by name through the loaded theme's Colour lookup.
        For Each I As ThemeItem In T.colColours
            Assert.Equal(I.Color, Loaded.Colour(I.Name))
        Next I
        Assert.Equal(T.CustomColours, Loaded.CustomColours)
    End Sub

    <Fact>
    Public Sub UnreadableThemesLeaveTheThemeAlone()
        Dim T As clsThemeNew = DarkTheme()

        ' A missing file and an empty string both return False.
        Assert.False(T.LoadTheme(Path.Combine(Path.GetTempPath, "no such theme.xml")))
        Assert.False(T.CreateFromXML(""))
        ' Neither failure changed anything: the name and FieldBG still hold DarkTheme's values.
        Assert.Equal("Dark & <Night>", T.ThemeName)
        Assert.Equal(Color.Black, T.Colour(ColourNames.FieldBG))
        ' Colours missing from an older file keep their values.
        Assert.True(T.CreateFromXML("<Theme><ThemeName>Old</ThemeName><FieldBG>Blue</FieldBG></Theme>"))
        ' The colour is read by its name, Blue.
        Assert.Equal(Color.Blue, T.Colour(ColourNames.FieldBG))
        Assert.Equal(Color.Gainsboro, T.Colour(ColourNames.TextFG))
    End Sub
End Class
