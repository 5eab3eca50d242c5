Imports yTimer2
Imports yTimer2.modShared

''' <summary>
''' yTimer2's jobs, run through frmMain as a user runs them.
''' </summary>
Public Class MainFormTests
    <Fact>
    Public Sub StartMakesItsFilesAndListsSavedAlarms()
        ' Passing Nothing writes no ini, so this is a first start with nothing shown before.
        ' Answering's result is checked as the list of message texts shown while the start runs.
        Dim Data As String = NewDataFolder(Nothing)
        Dim F As frmMain = Nothing
        Dim Notices = Answering("OK", Sub() F = StartMain())
        Try
            Assert.Single(Notices)
            Assert.StartsWith("IMPORTANT NOTICE!", Notices(0))
            Assert.True(File.Exists(Path.Combine(Data, "yTimer2.ini")))
            Assert.Contains("yTimer startup", File.ReadAllText(Path.Combine(Data, "Log.txt")))
            ' A missing CustomSeconds value shows 900 in the box.
            Assert.Equal("900", F.txtInstantSeconds.Text)
            ' PassedReg returns False, so the title carries the unregistered mark.
            Assert.Contains("(Unregistered Version)", F.Text)
        Finally
            StopMain(F)
        End Try

        ' The ini written by the first start keeps the notice from showing again. CustomSeconds is
        ' added to that ini after the window has closed, so the second start must read it.
        File.AppendAllText(Path.Combine(Data, "yTimer2.ini"), "CustomSeconds=120" & vbLf)
        ' Running alarms go into the active group and the others into the inactive one. Rows reads
        ' each row's third column, which holds the title.
        SaveAlarms(Data, New clsAlarm With {.Title = "Running", .Running = True, .EndTime = Now.AddHours(1)},
                         New clsAlarm With {.Title = "Stopped", .Minutes = 5})
        Notices = Answering("OK", Sub() F = StartMain())
        Try
            Assert.Empty(Notices)
            Assert.Equal({"Running"}, Rows(F, "lvgActive"))
            Assert.Equal({"Stopped"}, Rows(F, "lvgInactive"))
            Assert.Equal("120", F.txtInstantSeconds.Text)
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub InstantButtonsStartTimers()
        NewDataFolder()
        Dim F As frmMain = StartMain()
        Try
            ' Each instant button starts a new running alarm. Under a minute the title shows only
            ' seconds, and from a minute up it shows minutes and seconds: 95 becomes "1m 35s" and
            ' 60 becomes "1m 0s".
            F.cmd10s.PerformClick()
            F.cmd30s.PerformClick()
            F.cmd1m.PerformClick()
            F.cmd5m.PerformClick()
            F.txtInstantSeconds.Text = "95"
            F.cmdCustomSeconds.PerformClick()
            F.txtInstantMinutes.Text = "2"
            F.cmdCustomMinutes.PerformClick()

            Assert.Equal({"Instant Timer (10s)", "Instant Timer (30s)", "Instant Timer (1m 0s)", "Instant Timer (5m 0s)",
                          "Instant Timer (1m 35s)", "Instant Timer (2m 0s)"}, Titles)
            Assert.All(cAlarms.Cast(Of clsAlarm), Sub(A) Assert.True(A.Running))
            ' IDs follow the order of adding from "1", so "5" is the custom-seconds timer. The
            ' range around 95 seconds allows for the time the test has taken.
            Assert.InRange((cAlarms.Alarm("5").EndTime - Now).TotalSeconds, 94, 97)
            Assert.Equal(6, Rows(F, "lvgActive").Length)

            ' An empty seconds box and zero minutes are both refused with a message each, and the
            ' alarm count stays at 6.
            F.txtInstantSeconds.Text = ""
            F.txtInstantMinutes.Text = "0"
            Dim Messages = Answering("OK", Sub()
                                               F.cmdCustomSeconds.PerformClick()
                                               F.cmdCustomMinutes.PerformClick()
                                           End Sub)
            Assert.Equal({"Please set the custom seconds value first", "Please set the custom minutes value first"}, Messages.ToArray)
            Assert.Equal(6, cAlarms.Cast(Of clsAlarm).Count)
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub ApplyAddsACountdownAlarm()
        NewDataFolder()
        Dim F As frmMain = StartMain()
        Try
            F.txtDesc.Text = "Tea"
            F.txtMinutes.Text = "3"
            F.txtSeconds.Text = "30"
            ' Three minutes thirty gives 210 seconds. The range from 208 to 211 allows for elapsed
            ' time.
            F.cmdSave.PerformClick()

            Dim Tea As clsAlarm = cAlarms.Alarm("1")
            Assert.Equal("Tea", Tea.Title)
            Assert.True(Tea.Running)
            Assert.InRange((Tea.EndTime - Now).TotalSeconds, 208, 211)
            Assert.Equal({"Tea"}, Rows(F, "lvgActive"))

            ' A total of zero seconds is refused and no second alarm is added.
            F.txtMinutes.Text = "0"
            F.txtSeconds.Text = "00"
            Dim Messages = Answering("OK", Sub() F.cmdSave.PerformClick())
            Assert.Equal({"Alarm must be at least one second in the future"}, Messages.ToArray)
            Assert.Single(cAlarms.Cast(Of clsAlarm))
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub ApplyAddsASpecificTimeAlarm()
        NewDataFolder()
        Dim F As frmMain = StartMain()
        Try
            ' A time one minute ago must roll over to the next day with seconds 0. For example, at
            ' 14:20:30 this gives 14:19, and the alarm ends at 14:19:00 tomorrow.
            Dim Earlier As Date = Now.AddMinutes(-1)
            F.optSpecificTime.Checked = True
            F.txtDesc.Text = "Wake"
            F.txtAtHour.Text = Earlier.Hour
            F.txtAtMin.Text = Earlier.Minute
            F.txtAtSec.Text = "0"
            F.cmdSave.PerformClick()

            Dim Wake As clsAlarm = cAlarms.Alarm("1")
            Assert.True(Wake.AtSpecificTime)
            Assert.Equal(Earlier.Date.AddDays(1).AddHours(Earlier.Hour).AddMinutes(Earlier.Minute), Wake.EndTime)

            ' 24 is out of the hour range, so the save is refused and the alarm count stays at
            ' one.
            F.txtAtHour.Text = "24"
            Dim Messages = Answering("OK", Sub() F.cmdSave.PerformClick())
            Assert.Equal({"Hour must be in the range of 00 to 23"}, Messages.ToArray)
            Assert.Single(cAlarms.Cast(Of clsAlarm))
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub ApplyAddsANewAlarmThatRunsAnotherTimer()
        Dim Data As String = NewDataFolder()
        Dim F As frmMain = StartMain()
        Try
            ' The 30-second timer becomes alarm 1. New clears the editor, so the saved alarm
            ' becomes alarm 2, and index 0 of the combo box picks alarm 1 as the one it runs.
            F.cmd30s.PerformClick()
            F.cmdNew.PerformClick()
            F.txtDesc.Text = "Brew"
            F.txtSeconds.Text = "3"
            F.chkOtherTimer.Checked = True
            F.cmbAllTimers.SelectedIndex = 0
            Dim Messages = Answering("OK", Sub() F.cmdSave.PerformClick())

            Assert.Empty(Messages)
            Assert.Equal(1, cAlarms.Alarm("2").RunOtherID)
            ' Saving writes Alarms.xml at once, and RunOtherID is stored as a plain number.
            Assert.Contains("<RunOtherID>1</RunOtherID>", File.ReadAllText(Path.Combine(Data, "Alarms.xml")))
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub ListRowsLoadCopyDeletePauseAndStop()
        Dim Data As String = NewDataFolder()
        SaveAlarms(Data, New clsAlarm With {.Title = "Soup", .Running = True, .EndTime = Now.AddHours(1), .Hours = 1},
                         New clsAlarm With {.Title = "Bread", .Minutes = 40})
        Dim F As frmMain = StartMain()
        Try
            ' Each selection clears the old one and then focuses and selects the row, as a click
            ' would.
            Dim Select1 = Sub(ID As String)
                              F.ListAlarms.SelectedItems.Clear()
                              F.ListAlarms.Items(ID).Focused = True
                              F.ListAlarms.Items(ID).Selected = True
                          End Sub
            Select1("2")
            ' Selecting a row loads its alarm into the editor, and New resets the editor to a
            ' fresh alarm.
            Assert.Equal("Bread", F.txtDesc.Text)
            Assert.Equal("40", F.txtMinutes.Text)
            F.cmdNew.PerformClick()
            Assert.Equal("New Alarm", F.txtDesc.Text)

            Select1("2")
            F.cmdDuplicate.PerformClick()
            Assert.Equal({"Soup", "Bread", "Copy of Bread"}, Titles)
            ' Duplicate saves the file straight away and puts "Copy of" before the title.
            Assert.Contains("Copy of Bread", File.ReadAllText(AlarmsFile))

            Select1("3")
            ' Answering No to the confirmation is the only message and leaves all three alarms.
            Assert.Empty(Answering("No", Sub() F.cmdDelete.PerformClick()).Where(Function(M) Not M.StartsWith("Are you sure")))
            Assert.Equal(3, Titles.Length)
            Select1("3")
            Answering("Yes", Sub() F.cmdDelete.PerformClick())
            Assert.Equal({"Soup", "Bread"}, Titles)

            Select1("1")
            ' Pause toggles, so a second press on the same row clears the paused state.
            F.cmdPause.PerformClick()
            Assert.True(cAlarms.Alarm("1").Paused)
            Select1("1")
            F.cmdPause.PerformClick()
            Assert.False(cAlarms.Alarm("1").Paused)
            Select1("1")
            ' Stop moves the alarm to the inactive group, so both rows end up inactive.
            F.cmdStop.PerformClick()
            Assert.False(cAlarms.Alarm("1").Running)
            Assert.Equal({"Soup", "Bread"}, Rows(F, "lvgInactive"))
            ' The rebuilt list has no focused row.
            F.ListAlarms.Items("2").Selected = True
            Assert.True(F.cmdPause.Enabled)
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub AnEndingAlarmShowsRunsChainsAndRepeats()
        Dim Data As String = NewDataFolder()
        Dim ToRun As String = Path.Combine(Data, "notes.txt")
        ' Opened is checked below for the path of the file the ending alarm runs.
        Opened()
        ' Brew ends in a second, sounds, runs a file and chains alarm 2. Again ends at the same
        ' moment and repeats with a 5-second length.
        SaveAlarms(Data, New clsAlarm With {.Title = "Brew", .Running = True, .EndTime = Now.AddSeconds(1), .SoundAlarm = True,
                                            .RunFile = True, .FileToRun = ToRun, .RunOtherID = 2},
                         New clsAlarm With {.Title = "Next", .Seconds = 30},
                         New clsAlarm With {.Title = "Again", .Running = True, .EndTime = Now.AddSeconds(1), .Repeat = True, .Seconds = 5})
        Dim F As frmMain = StartMain()
        Try
            ' Waiting 1.5 seconds lets both end times pass while the form's timers run.
            Pump(1500)
            Dim Messages = Application.OpenForms.OfType(Of frmMessage).ToList
            ' The titles are sorted because the order the two message windows open in is not
            ' checked.
            Assert.Equal({"Again", "Brew"}, Messages.Select(Function(M) M.Label1.Text).OrderBy(Function(T) T).ToArray)
            Assert.Contains(F.NotifyIcon1.BalloonTipText, {"Brew", "Again"})
            Assert.Contains(ToRun, Opened)
            Assert.False(cAlarms.Alarm("1").Running)
            Assert.Equal({"Brew", "Next"}, Rows(F, "lvgInactive"))
            Assert.True(cAlarms.Alarm("3").Running)
            ' Again restarts with its 5-second length, and the range allows for the time since it
            ' did.
            Assert.InRange((cAlarms.Alarm("3").EndTime - Now).TotalSeconds, 3, 5)

            ' The chained timer waits for the message window.
            Assert.False(cAlarms.Alarm("2").Running)
            ' The chained alarm starts only once a message window is closed, and then it starts
            ' with its full 30 seconds.
            Messages(0).cmdOK.PerformClick()
            Pump(100)
            Assert.True(cAlarms.Alarm("2").Running)
            Assert.InRange((cAlarms.Alarm("2").EndTime - Now).TotalSeconds, 28, 30)
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub AChainedTimerDeletedWhileTheMessageIsOpenIsLeftOut()
        Dim Data As String = NewDataFolder()
        SaveAlarms(Data, New clsAlarm With {.Title = "Brew", .Running = True, .EndTime = Now.AddSeconds(1), .RunOtherID = 2},
                         New clsAlarm With {.Title = "Next", .Seconds = 30})
        Dim F As frmMain = StartMain()
        Try
            Pump(1500)
            ' Alarm 2 is deleted while Brew's message is still open. Closing the message then
            ' starts nothing, and the clock timer keeps running.
            F.ListAlarms.Items("2").Focused = True
            F.ListAlarms.Items("2").Selected = True
            Answering("Yes", Sub() F.cmdDelete.PerformClick())
            Application.OpenForms.OfType(Of frmMessage).Single.cmdOK.PerformClick()
            Pump(100)
            Assert.Equal({"Brew"}, Titles)
            Assert.True(F.TimerClock.Enabled)
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub AlarmsAndCustomValuesAreKeptAcrossARestart()
        Dim Data As String = NewDataFolder()
        Dim F As frmMain = StartMain()
        Dim Saved As String
        Try
            ' The title needs escaping in XML, and the checks below show it is stored and read
            ' back exactly.
            F.txtDesc.Text = "Dentist & <Co> ""at 3"""
            F.chkAlarm.Checked = False
            F.chkRepeat.Checked = True
            F.chkShowOnTop.Checked = True
            F.chkRun.Checked = True
            F.txtFileToRun.Text = "/tmp/some file.txt"
            F.txtDays.Text = "1"
            F.txtHours.Text = "2"
            F.txtMinutes.Text = "3"
            F.txtSeconds.Text = "4"
            F.cmdSave.PerformClick()
            ' The alarm's XML is captured here so it can be compared whole after the restart.
            Saved = cAlarms.Alarm("1").DataAsXML

            F.txtInstantSeconds.Text = "77"
            F.txtInstantMinutes.Text = "8"
            ' The save timer is made short so that, within the 400 ms pump, the custom values
            ' reach the ini before the window is stopped.
            F.TimerSave.Interval = 100
            Pump(400)
        Finally
            StopMain(F)
        End Try
        Assert.Contains("CustomSeconds=77", File.ReadAllText(Path.Combine(Data, "yTimer2.ini")))
        Assert.Contains("CustomMinutes=8", File.ReadAllText(Path.Combine(Data, "yTimer2.ini")))

        F = StartMain()
        Try
            Assert.Equal(Saved, cAlarms.Alarm("1").DataAsXML)
            Assert.Equal("Dentist & <Co> ""at 3""", cAlarms.Alarm("1").Title)
            Assert.Equal("77", F.txtInstantSeconds.Text)
            Assert.Equal("8", F.txtInstantMinutes.Text)
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingHidesTrayShowsAndQuitAsksWhileTimersRun()
        NewDataFolder()
        Dim F As frmMain = StartMain()
        Try
            ' With a timer running, Close only hides the form: it is not disposed and the clock
            ' keeps going.
            F.cmd5m.PerformClick()
            F.Close()
            Pump(100)
            Assert.False(F.Visible)
            Assert.False(F.IsDisposed)
            Assert.True(F.TimerClock.Enabled)

            ' NotifyIcon's click handler is not public, so reflection calls it with a left click,
            ' which shows the form again.
            GetType(NotifyIcon).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F.NotifyIcon1, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
            Assert.True(F.Visible)

            ' Each of the two Quit items asks first while a timer runs. Answering No leaves the
            ' form hidden with the clock still running.
            For Each Quit In {F.QuitToolStripMenuItem, F.QuitToolStripMenuItem1}
                F.Show()
                Dim Asked = Answering("No", Sub() Quit.PerformClick())
                Assert.Equal({"You have timers running. Are you sure you want to exit?"}, Asked.ToArray)
                Assert.False(F.Visible)
                Assert.True(F.TimerClock.Enabled)
            Next Quit
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub ToolsPlayTheSoundViewTheLogAndChooseAFile()
        NewDataFolder()
        Opened()
        Dim F As frmMain = StartMain()
        Try
            ' Loading the resource through SoundPlayer checks that it is a playable sound before
            ' the menu item plays it.
            Using Player As New Media.SoundPlayer(yTimer2.My.Resources.Alarm)
                Player.Load()
            End Using
            F.TestAlarmVolumeToolStripMenuItem.PerformClick()

            ' View Log writes this pending line to the file before opening it, and the opened path
            ' is the log file.
            LibLorbetoWin.Globals.modGlobals.cLog.AddAction("a pending line")
            F.ViewLogToolStripMenuItem.PerformClick()
            Assert.Contains("a pending line", File.ReadAllText(Path.Combine(DataPath, "Log.txt")))
            Assert.Contains(Path.Combine(DataPath, "Log.txt"), Opened)

            F.chkRun.Checked = True
            Dim Chosen As String = Path.Combine(DataPath, "Alarms.xml")
            ' The file is created first so that it exists when the open dialog accepts it.
            File.WriteAllText(Chosen, "")
            ' The dialog's private fields are read with Field. The file name is typed into its
            ' combo box and its open button is pressed, so the chosen path lands in txtFileToRun.
            Handling(Of Form)(Sub(D)
                                  If D.GetType.Name <> "DialogForm" Then Return
                                  Dim Dlg As Object = Field(D, "owner")
                                  DirectCast(Field(Dlg, "fileNameComboBox"), ComboBox).Text = Chosen
                                  DirectCast(Field(Dlg, "openSaveButton"), Button).PerformClick()
                              End Sub, Sub() F.cmdChooseFile.PerformClick())
            Assert.Equal(Chosen, F.txtFileToRun.Text)
        Finally
            StopMain(F)
        End Try
    End Sub
End Class
