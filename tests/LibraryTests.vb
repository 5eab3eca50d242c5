Imports System.Globalization
Imports LibLorbeto
Imports LibLorbetoWin
Imports LibLorbetoWin.Globals.modGlobals

''' <summary>
''' The rules of the shared library that the theme and alarm files rest on.
''' </summary>
Public Class LibraryTests
    <Fact>
    Public Sub TextAndDatesRoundTripWhateverTheCulture()
        ' The title holds &, <, > and quotes as well as text that is already an entity. A round
        ' trip that gives it back unchanged shows escaping is neither skipped nor undone twice.
        Dim Title As String = "Tea & <biscuits> at ""5"" o'clock &amp;"
        Dim EndTime As New Date(2026, 12, 15, 7, 30, 45)
        ' The culture is restored in Finally, so a failing assert cannot leave later tests running
        ' under de-DE.
        Dim Saved As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

        Dim XML As String = cXML.EncloseString(Title, "<Title>", "</Title>")
        Assert.DoesNotContain("<biscuits>", XML)
        Assert.Equal(Title, cXML.ExtractString(XML, "<Title>", "</Title>"))
        Try
            ' The date is written under one culture and read under another, so its stored text
            ' must not depend on the current culture's order or separators.
            Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
            XML = cXML.EncloseDate(EndTime, "<EndTime>", "</EndTime>")
            Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
            Assert.Equal(EndTime, cXML.ExtractDate(XML, "<EndTime>", "</EndTime>"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Saved
        End Try
        ' The Int helpers take a bare tag name, while the string and date helpers take full
        ' opening and closing tags. The value -1 checks that the sign survives.
        Assert.Equal(-1, cXML.ExtractInt(cXML.EncloseInt(-1, "RunOtherID"), "RunOtherID"))
    End Sub

    <Fact>
    Public Sub MissingElementsReadAsDefaults()
        ' This block has no closing ALARM tag, and none of the elements asked for below appear in
        ' it.
        Dim XML As String = "<ALARM><Title>x</Title>"

        Assert.Equal("", cXML.ExtractString(XML, "<FileToRun>", "</FileToRun>"))
        Assert.Equal(0, cXML.ExtractInt(XML, "Days"))
        Assert.False(cXML.ExtractBool(XML, "<Running>", "</Running>"))
        Assert.Equal(New Date, cXML.ExtractDate(XML, "<EndTime>", "</EndTime>"))
        Assert.False(cXML.ContainsTag(XML, "Days"))
        ' An opening tag without its closing tag is missing too.
        Assert.Equal("", cXML.Extract("<ThemeName>Dark", "ThemeName"))
    End Sub

    <Fact>
    Public Sub ExtractXMLArraySplitsInsideTheOuterTags()
        ' Pieces starts with two slots. The call replaces it with one piece per separator plus
        ' whatever follows the last separator, and text outside the outer tags is dropped. Here
        ' that gives two pieces and an empty one, and an empty input gives a single empty piece.
        Dim Pieces(1) As String

        cXML.ExtractXMLArray("head<ALARMS><ALARM>1</ALARM><ALARM>2</ALARM></ALARMS>tail", "<ALARMS>", "</ALARMS>", "</ALARM>", Pieces)
        Assert.Equal({"<ALARM>1", "<ALARM>2", ""}, Pieces)
        cXML.ExtractXMLArray("", "<ALARMS>", "</ALARMS>", "</ALARM>", Pieces)
        Assert.Equal({""}, Pieces)
    End Sub

    <Fact>
    Public Sub ColoursComeBackAsTheSameNamedColours()
        ' C has the same ARGB value as the system colour but is made as a plain colour.
        Dim XML As String = cXML.EncloseColour(SystemColors.Control, "A") & cXML.EncloseColour(Color.Red, "B") &
                            cXML.EncloseColour(Color.FromArgb(SystemColors.Control.ToArgb), "C")

        ' Color equality compares a colour's name and known-colour state as well as its value. The
        ' checks therefore prove that A comes back as the system colour itself.
        Assert.Equal(SystemColors.Control, cXML.ExtractColour(XML, "A"))
        Assert.Equal(Color.Red, cXML.ExtractColour(XML, "B"))
        ' A plain colour with the same value stays plain, so it still differs from the system colour.
        Assert.NotEqual(SystemColors.Control, cXML.ExtractColour(XML, "C"))
        Assert.Equal(SystemColors.Control.ToArgb, cXML.ExtractColour(XML, "C").ToArgb)
    End Sub

    <Fact>
    Public Sub FieldsReadBackFromInsideALargerBlock()
        Dim F As New XMLClasses.clsFields
        F.Int("Custom1") = 255
        F.Int("Custom2") = -16777216
        ' The fields sit between other elements, so CreateFromXML must find them inside a larger
        ' block without taking ThemeName or MenuFG as fields.
        Dim XML As String = "<Theme><ThemeName>T</ThemeName>" & F.DataAsXML & "<MenuFG>Red</MenuFG></Theme>"

        Dim G As New XMLClasses.clsFields
        ' Stale is set first to show that CreateFromXML clears earlier fields: Count is 2 and
        ' Stale reads back as 0.
        G.Int("Stale") = 1
        Assert.True(G.CreateFromXML(XML, True))
        Assert.Equal(2, G.Count)
        Assert.Equal(255, G.Int("Custom1"))
        Assert.Equal(-16777216, G.Int("Custom2"))
        Assert.Equal(0, G.Int("Stale"))
    End Sub

    <Fact>
    Public Sub CollectionKeepsTheOrderOfAddingAndFindsByKey()
        Dim C As New clsCollection(Of String)
        ' Add takes the value first and the key second. The values are added out of alphabetical
        ' order so the order check means something.
        C.Add("second", "B")
        C.Add("first", "A")
        C.Add("third", "C")

        Assert.Equal({"second", "first", "third"}, C.ToArray)
        Assert.Equal("first", C.ByKey("A"))
        ' A duplicate key throws ArgumentException and an unknown key throws KeyNotFoundException,
        ' rather than either one returning a default.
        Assert.Throws(Of ArgumentException)(Sub() C.Add("again", "A"))
        Assert.Throws(Of KeyNotFoundException)(Sub() C.ByKey("Z"))
    End Sub

    <Fact>
    Public Sub SettingsComeBackInTheTypeOfTheirDefault()
        Dim Ini As String = Path.GetTempFileName
        cSettings.LoadSettings(Ini)
        cSettings.sSet("ShownWarning", True)
        cSettings.sSet("CustomSeconds", 120)
        cSettings.sSet("UpdateServer", "http://127.0.0.1:8765/a=b")
        cSettings.SaveSettings(Ini)
        ' This line is appended after saving, and its text cannot be read as the Integer default
        ' that sGet is given below.
        File.AppendAllText(Ini, "Broken=abc" & vbLf)

        cSettings.LoadSettings(Ini)
        Assert.Equal(True, cSettings.sGet("ShownWarning", False))
        Assert.Equal(120, cSettings.sGet("CustomSeconds", 900))
        ' The value keeps its own '=' and ':' characters, so only the first '=' on a line
        ' separates the key from its value.
        Assert.Equal("http://127.0.0.1:8765/a=b", cSettings.sGet("UpdateServer", ""))
        ' A value that does not fit the default's type reads back as that default: "abc" gives 7.
        Assert.Equal(7, cSettings.sGet("Broken", 7))
        Assert.Equal(900, cSettings.sGet("Missing", 900))
        ' Loading a file that does not exist drops the values loaded before, so CustomSeconds
        ' falls back to 900.
        cSettings.LoadSettings(Ini & ".none")
        Assert.Equal(900, cSettings.sGet("CustomSeconds", 900))
    End Sub

    <Fact>
    Public Sub ListSortBreaksTiesByNumericName()
        ' Two rows tie on empty text, and a numeric comparison of their names puts "2" before
        ' "10", where string order would not. The row with text "a" sorts after both, so the
        ' expected order is 2, 10, 1.
        Dim Rows = {New ListViewItem("") With {.Name = "10"}, New ListViewItem("") With {.Name = "2"}, New ListViewItem("a") With {.Name = "1"}}
        Dim Sorted = Rows.ToList
        Sorted.Sort(Function(A, B) New clsListViewSort().Compare(A, B))

        Assert.Equal({"2", "10", "1"}, Sorted.Select(Function(R) R.Name).ToArray)
    End Sub

    <Fact>
    Public Sub LogKeepsActionsUntilWrittenAndWritesErrorsAtOnce()
        Dim LogFile As String = Path.GetTempFileName
        ' This runs before the log file is switched, and the check below requires the new file to
        ' be empty after the first AddAction.
        cLog.WriteActionsToLog(vbCrLf)
        cLog.OverrideLogFilename(LogFile)

        cLog.AddAction("waiting")
        Assert.Equal("", File.ReadAllText(LogFile))
        ' An action that carries an exception is written at once and takes the waiting action with
        ' it. Its line reads "ERROR in" followed by Class.Method and the message.
        cLog.AddAction(New InvalidOperationException("boom"), Reflection.MethodBase.GetCurrentMethod())
        Dim Text As String = File.ReadAllText(LogFile)
        Assert.Contains("waiting", Text)
        Assert.Contains("ERROR in LibraryTests.LogKeepsActionsUntilWrittenAndWritesErrorsAtOnce: boom", Text)
        ' Each line starts with a timestamp of four-digit year, month, day, hours, minutes and
        ' seconds, then two spaces and the text.
        Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d  waiting", Text)
    End Sub

    <Fact>
    Public Sub MissingTextFileReadsEmpty()
        Dim Data As String = "old"

        ' Neither the folder nor the file exists. The call returns False and still clears Data, so
        ' a caller never keeps stale text.
        Assert.False(cFile.ReadTextAuto(Path.Combine(Path.GetTempPath, "none", "Alarms.xml"), Data, True))
        Assert.Equal("", Data)
    End Sub

    <Fact>
    Public Sub DarkenScalesTheChannelsAndKeepsAlpha()
        ' The factor for 20 is 0.8, so 100, 200 and 250 become 80, 160 and 200, and alpha 90 stays
        ' as it is.
        Assert.Equal(Color.FromArgb(90, 80, 160, 200), cColours.modColours.Darken(Color.FromArgb(90, 100, 200, 250), 20))
    End Sub

    <Fact>
    Public Sub SettingsFolderIsTheProgramsOwnWhenItsIniStandsThere()
        Dim Beside As String = Path.Combine(App.App.Path, "PortableTest.ini")

        ' With no ini file beside the program, the folder is the ini's name without its extension
        ' under ApplicationData. Once the file exists there, the program's own folder is used, and
        ' Finally removes the file even if the assert fails.
        Assert.Equal(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "PortableTest"), cSettingsW.AutoSettingsFolder("PortableTest.ini"))
        File.WriteAllText(Beside, "")
        Try
            Assert.Equal(App.App.Path, cSettingsW.AutoSettingsFolder("PortableTest.ini"))
        Finally
            File.Delete(Beside)
        End Try
    End Sub
End Class
