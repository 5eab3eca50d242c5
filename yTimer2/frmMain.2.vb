' Runs the main window of a tray-resident countdown and alarm-clock program. Alarms live in the
' shared cAlarms collection, are listed in ListAlarms, are edited through the form fields, and are
' checked by TimerClock. Editing flows from AlarmToForm into the fields, then through FormToAlarm
' back to a clsAlarm, then into AddAlarm, which stores it, rebuilds the list with FillList and
' starts the clock. When TimerClock_Tick finds an expired alarm it shows a message window, plays a
' sound, runs a file and queues a chained alarm in colDelayedStart; closing a message window calls
' ClosedMsgBox, which starts the queued alarms and restarts the clock. Alarms are written to
' AlarmsFile through WriteTimers and settings to SettingsFile, on the save timer, on closing and
' before quitting.
Imports Lorbeto
Imports SJVars.clsShared

Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Const ProgName As String = "yTimer2"

    Dim RunOnExit As String = "" 'File to run when about to quit
    Dim AlarmWav As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "alarm.wav")
    Dim SettingsFile As String
    ''' <summary>
    ''' One sorter instance is kept for the form's lifetime; FillList detaches it while filling and
    ''' reattaches it so the list is sorted once.
    ''' </summary>
    Dim lvwSorter As New clsListViewSort

    Dim colDelayedStart As New Collection 'collection of timers which should start with the next folding

#Region "Exit click handlers"
    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        TryAndExit()
    End Sub
    Private Sub cmdHide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.Hide()
        System.Windows.Forms.Application.DoEvents()
    End Sub
#End Region
#Region "Pause timer stuff"
    ''' <summary>
    ''' Flips Paused on each selected alarm on its own, so a selection that mixes paused and
    ''' unpaused alarms swaps both groups. The list item's Name is the alarm ID because FillList
    ''' adds items with the ID as key, and rows with no matching alarm are skipped.
    ''' </summary>
    Private Sub cmdPause_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPause.Click

        'pause or restart selected timers
        Dim ThisAlarm As clsAlarm
        Dim item As ListViewItem

        For Each item In ListAlarms.SelectedItems
            ThisAlarm = cAlarms.Alarm(item.Name)
            If Not ThisAlarm Is Nothing Then
                If ThisAlarm.Paused Then
                    ThisAlarm.Paused = False
                Else
                    ThisAlarm.Paused = True
                End If
            End If
        Next

        FillList()
    End Sub
#End Region
#Region "Form loading/closing"
    Private Sub cmdTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If MsgBox("Play the alarm sound?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        cSounds.PlayWavData(My.Resources.Alarm)
    End Sub
    ''' <summary>
    ''' Alarms are written on every close. A user close is cancelled and the window is only hidden,
    ''' so alarms keep running behind the tray icon. Any other reason, such as Windows shutting
    ''' down, lets the form close and FormClosed save the settings.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Copied out and written back at the end so that non-user closes keep whatever Cancel
        ' value came in.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        WriteTimers()
        If UnloadMode = System.Windows.Forms.CloseReason.UserClosing Then
            Cancel = True
            Me.Hide()
            System.Windows.Forms.Application.DoEvents()
        End If
        eventArgs.Cancel = Cancel
    End Sub
    Private Sub frmMain_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' Runs only when the form really closes. TryAndExit saves settings itself because End does
        ' not raise this event.
        cSettings.SaveSettings(SettingsFile)
        NotifyIcon1.Visible = False

    End Sub
#End Region

    ''' <summary>
    ''' Writes only while TimerClock is enabled, which means at least one alarm was still counting
    ''' at the last tick. With every alarm stopped, nothing is written here.
    ''' </summary>
    Private Sub SaveTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerSave.Tick
        'save persistent timers to registry
        If TimerClock.Enabled Then
            WriteTimers()

            ' Blank or non-numeric instant-timer text makes CInt throw and the exception is
            ' dropped. A bad seconds value also skips the minutes line, yet the settings file is
            ' still saved below.
            Try
                cSettings.sSet("CustomSeconds", CInt(txtInstantSeconds.Text.Trim))
                cSettings.sSet("CustomMinutes", CInt(txtInstantMinutes.Text.Trim))
            Catch ex As Exception

            End Try
            cSettings.SaveSettings(SettingsFile)
        End If
    End Sub

    ''' <summary>
    ''' TimerClock is stopped for the whole pass and restarted only when some alarm is still
    ''' counting down. After the last non-repeating alarm fires, the clock therefore stays stopped
    ''' until ClosedMsgBox or AddAlarm starts it. Each running alarm either has its remaining time
    ''' written to column 1 or, once its EndTime has passed, fires: message window, sound, optional
    ''' file, chained alarm, then repeat or retire.
    ''' </summary>
    Private Sub TimerClock_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerClock.Tick
        'check timers every second
        Dim cAlarm As clsAlarm
        Dim strID As String
        Dim LVItem As ListViewItem
        Dim TimeLeft As TimeSpan

        TimerClock.Stop()
        Dim ClockRunning As Boolean = False

        For Each cAlarm In cAlarms
            If cAlarm.Running Then
                strID = cAlarm.ID
                TimeLeft = cAlarm.EndTime.Subtract(Now)
                ' Ticks > 0 means EndTime is still ahead. An alarm that reaches exactly Now, or is
                ' already overdue (for example after the PC slept), fires on this pass.
                If TimeLeft.Ticks > 0 Then
                    'update time left TimeLeft form
                    Try
                        LVItem = ListAlarms.Items.Item(strID)
                        If Not (LVItem Is Nothing) Then
                            LVItem.SubItems(1).Text = TimeLeftToString(TimeLeft)
                        End If
                        ' Any running, unexpired alarm keeps the clock alive, even if its list row
                        ' was not found.
                        ClockRunning = True
                    Catch ex As Exception
                        cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod)
                    End Try
                Else
                    ' Cleared first so the alarm counts as stopped while the message window and
                    ' sound are handled.
                    cAlarm.Running = False
                    cLog.AddAction("Sounding alarm for '" & cAlarm.Title & "' (ID: " & cAlarm.ID & ")", "", "")
                    'play alarm etc
                    ShowAlarm(cAlarm)
                    If cAlarm.SoundAlarm Then
                        ' A custom file that no longer exists falls back to the sound embedded in
                        ' resources rather than playing nothing. The shared branch does the same
                        ' with Alarm.wav beside the program.
                        If cAlarm.CustomAlarm Then
                            'use custom alarm sound, that's been specified
                            Try
                                If cFile.FileExists(cAlarm.AlarmFile) Then
                                    cSounds.PlayWav(cAlarm.AlarmFile)
                                Else
                                    cSounds.PlayWavData(My.Resources.Alarm)
                                End If
                            Catch ex As Exception
                                cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod)
                            End Try
                        Else
                            'use the shared, non-custom alarm
                            Try
                                If cFile.FileExists(System.IO.Path.Combine(App.Path, "Alarm.wav")) Then
                                    cSounds.PlayWav(System.IO.Path.Combine(App.Path, "Alarm.wav"))
                                Else
                                    cSounds.PlayWavData(My.Resources.Alarm)
                                End If
                            Catch ex As Exception
                                cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod)
                            End Try
                        End If
                    End If
                    If cAlarm.RunFile Then
                        'Run the specified file
                        Try
                            cFile.RunFile(cAlarm.FileToRun)
                        Catch ex As Exception
                            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod)
                        End Try
                    End If
                    ' A RunOtherID above 0 names another alarm to chain. That alarm is only queued
                    ' here and starts when the user closes a message window, through ClosedMsgBox.
                    ' A chained alarm that is already running or cannot be found is left alone.
                    If cAlarm.RunOtherID > 0 Then
                        Dim NextAlarm As clsAlarm = cAlarms.Alarm(CStr(cAlarm.RunOtherID))
                        If Not NextAlarm Is Nothing Then
                            If Not NextAlarm.Running Then
                                If Not colDelayedStart.Contains(NextAlarm.ID) Then
                                    ' The ID is both the item and the key, so Contains stops it
                                    ' being queued twice when two alarms chain to the same one
                                    ' before a message window is closed.
                                    colDelayedStart.Add(NextAlarm.ID, NextAlarm.ID)
                                End If
                            End If
                        End If
                    End If
                    'reset this timer if it's a repeat?
                    If cAlarm.Repeat Then
                        ' A specific-time repeat moves to the next occurrence of its hour, minute
                        ' and second. Since that moment has just passed, it normally lands on the
                        ' next day; for example, 07:30:00 firing at 07:30:00.4 resets to 07:30
                        ' tomorrow.
                        If cAlarm.AtSpecificTime Then
                            Dim tspSpecificTime As TimeSpan = New TimeSpan(cAlarm.SpecificTime.Hour, cAlarm.SpecificTime.Minute, cAlarm.SpecificTime.Second)
                            cAlarm.EndTime = TimeOfDayToEndTime(tspSpecificTime)
                            cLog.AddAction("Resetting repeat alarm '" & cAlarm.Title & "' to specific time: " & cAlarm.EndTime, "", "")
                        Else
                            ' Countdown repeats count from the moment of firing, not from the old
                            ' EndTime. For example, a 5-minute alarm fired at 10:00:01 next sounds
                            ' at 10:05:01, so any lateness of a tick carries into each cycle.
                            cAlarm.EndTime = Now.Add(New TimeSpan(cAlarm.Days, cAlarm.Hours, cAlarm.Minutes, cAlarm.Seconds))
                            cLog.AddAction("Resetting repeat alarm '" & cAlarm.Title & "' to sound at: " & cAlarm.EndTime, "", "")
                        End If

                        TimeLeft = cAlarm.EndTime.Subtract(Now)
                        cAlarm.Running = True
                        Try
                            LVItem = ListAlarms.Items.Item(strID)
                            LVItem.SubItems(1).Text = TimeLeftToString(TimeLeft)
                        Catch ex As Exception
                            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod)
                        End Try
                        ClockRunning = True
                    Else
                        'mark this alarm as inactive in the list
                        Try
                            ' The row stays in the list but shows the configured duration or time
                            ' of day instead of a countdown, moved to the inactive group with the
                            ' red icon.
                            LVItem = ListAlarms.Items.Item(strID)
                            LVItem.SubItems(1).Text = AlarmTimeToString(cAlarm)
                            LVItem.ImageKey = "yTimerRed16.ico"
                            LVItem.Group = ListAlarms.Groups.Item("lvgInactive")
                        Catch ex As Exception
                            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod)
                        End Try
                        cLog.AddAction("Marking '" & cAlarm.Title & "' as inactive", "", "")
                    End If
                End If
            End If
        Next

        ' When ClockRunning stays False the clock is simply left stopped, since it was stopped at
        ' the top of the pass. ShowRedIcon shows in the tray that nothing is counting.
        If Not ClockRunning Then
            'no alarms running, so disable the alarm clock
            cLog.AddAction("No active alarms. Stopping alarm timer.", "", "")
            ShowRedIcon()
        Else
            TimerClock.Start()
            ShowGreenIcon()
        End If

    End Sub
#Region "Text box focus handlers"
    ''' <summary>
    ''' Each Enter handler selects the whole text so that typing replaces the old value rather than
    ''' adding to it.
    ''' </summary>
    Private Sub txtAtHour_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAtHour.Enter
        CType(eventSender, TextBox).SelectAll()
    End Sub
    Private Sub txtAtMin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAtMin.Enter
        CType(eventSender, TextBox).SelectAll()
    End Sub
    Private Sub txtAtSec_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAtSec.Enter
        CType(eventSender, TextBox).SelectAll()
    End Sub
    Private Sub txtDesc_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDesc.Enter
        CType(eventSender, TextBox).SelectAll()
    End Sub
    Private Sub txtDays_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDays.Enter
        CType(eventSender, TextBox).SelectAll()
    End Sub
    Private Sub txtHours_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHours.Enter
        CType(eventSender, TextBox).SelectAll()
    End Sub
    Private Sub txtMinutes_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMinutes.Enter
        CType(eventSender, TextBox).SelectAll()
    End Sub
    Private Sub txtSeconds_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSeconds.Enter
        CType(eventSender, TextBox).SelectAll()
    End Sub
#End Region



    ''' <summary>
    ''' Handler for a message window's ClosedForm event. Every queued chained alarm is started from
    ''' now using its stored days, hours, minutes and seconds, so a chained specific-time alarm also
    ''' runs as a countdown of those fields. The queue is then emptied, the list rebuilt and the
    ''' clock restarted, even when nothing was queued. Closing any one message window releases the
    ''' whole queue.
    ''' </summary>
    Private Sub ClosedMsgBox()
        Dim DelayedAlarm As clsAlarm
        Dim StrID As String
        For Each StrID In colDelayedStart
            DelayedAlarm = cAlarms.Alarm(StrID)
            ' An alarm already restarted meanwhile, for example by Repeat, keeps its current
            ' EndTime, and one deleted meanwhile is skipped.
            If DelayedAlarm IsNot Nothing AndAlso Not DelayedAlarm.Running Then
                DelayedAlarm.EndTime = Now.Add(New TimeSpan(DelayedAlarm.Days, DelayedAlarm.Hours, DelayedAlarm.Minutes, DelayedAlarm.Seconds))
                DelayedAlarm.Running = True
            End If
        Next
        colDelayedStart.Clear()
        FillList()
        TimerClock.Start()
    End Sub

    ''' <summary>
    ''' Each fired alarm gets its own frmMessage, wired to ClosedMsgBox, plus a balloon tip on the
    ''' tray icon. Both steps log and swallow their own exceptions, so a display failure does not
    ''' stop the sound and the follow-up actions in TimerClock_Tick.
    ''' </summary>
    Private Sub ShowAlarm(ByVal cAlarm As clsAlarm)

        'display a message window onscreen
        Try
            Dim frmNew As New frmMessage
            AddHandler frmNew.ClosedForm, AddressOf ClosedMsgBox
            frmNew.Label1.Text = cAlarm.Title
            frmNew.Show()
            If (cAlarm.ShowOnTop) Then
                frmNew.BringToFront()
            End If
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

        'display a tooltip over the tray icon
        Try
            NotifyIcon1.BalloonTipTitle = "yTimer2 Alarm"
            NotifyIcon1.BalloonTipText = cAlarm.Title
            NotifyIcon1.ShowBalloonTip(5)
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

        'seems like there is a timing issue with the Notify Icon, so let's show the alarm *before* playing the sound
        cDelay.DoEventsForced()


    End Sub

    ''' <summary>
    ''' Restores WindowState as well as showing the window, so a minimised window comes back. The
    ''' tray click handler only calls Show.
    ''' </summary>
    Public Sub mnuShow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            Show()
            WindowState = System.Windows.Forms.FormWindowState.Normal
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            cLog.AddAction(Err, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub
#Region "Show and Hide tray icon"
    ''' <summary>
    ''' Icon failures are ignored so they cannot interrupt the tick that calls these two methods.
    ''' </summary>
    Private Sub ShowRedIcon()
        Try
            NotifyIcon1.Icon = My.Resources.yTimerRed
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ShowGreenIcon()
        Try
            NotifyIcon1.Icon = My.Resources.yTimerGreen
        Catch ex As Exception

        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Saves settings, then asks once, at the first running alarm it finds, whether to quit.
    ''' Exiting ends up True only when the user answers No, and True is what cancels the quit: the
    ''' window is hidden and the program keeps running. With no running alarms, or on Yes, alarms
    ''' are written, the clock is disabled and the program ends.
    ''' </summary>
    Private Sub TryAndExit()
        cSettings.SaveSettings(SettingsFile)
        Dim Exiting As Boolean
        Dim ThisAlarm As clsAlarm
        'See if there are any active timers
        For Each ThisAlarm In cAlarms
            If ThisAlarm.Running Then
                'cancel exit
                If MsgBox("You have timers running. Are you sure you want to exit?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Exiting = False
                    Exit For
                Else
                    Me.Hide()
                    System.Windows.Forms.Application.DoEvents()
                    Exiting = True
                    Exit For
                End If
            End If
        Next

        If Not Exiting Then
            WriteTimers()
            TimerClock.Enabled = False
            'OK, let's quit now.
            Me.Hide()
            System.Windows.Forms.Application.DoEvents()
            ' End stops the process without raising FormClosing or FormClosed, so writing timers
            ' and removing the tray icon have to happen here.
            NotifyIcon1.Visible = False
            ' RunOnExit is set only by Updater_InstallFile. The downloaded installer is launched,
            ' and the code waits 1000 ms before End.
            If RunOnExit <> "" Then
                cFile.RunFile(RunOnExit)
                cDelay.Sleep(1000)
            End If
            End
        End If
    End Sub
#Region "Persistence"

    ''' <summary>
    ''' Saves the whole alarm collection to AlarmsFile. Several handlers below call cAlarms.Save
    ''' directly with the same file.
    ''' </summary>
    Private Sub WriteTimers()
        cAlarms.Save(AlarmsFile)
    End Sub
#End Region

#Region "Updater"
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below receive NewVersionAvailable, Finished,
    ''' Status and InstallFile.
    ''' </summary>
    Dim WithEvents Updater As Lorbeto.frmUpdater
    ''' <summary>
    ''' Builds the version and details links for the release or beta channel and picks the matching
    ''' installer file name. It then hands these, with DataPath and the running version, to the
    ''' updater, which reports back through the handlers below.
    ''' </summary>
    Private Sub CheckForUpdate(ByVal SuppressForm As Boolean, ByVal Beta As Boolean)
        Dim VersionLink As String = cWWW.GenVersionLink(ProgName, Beta)
        Dim DetailsLink As String = cWWW.GenDetailsLink(ProgName, Beta)
        Dim strUpdFilename As String
        If Beta Then
            strUpdFilename = "yTimer2BetaUpd.exe"
        Else
            strUpdFilename = "yTimer2Upd.exe"
        End If
        Updater.CheckForUpdate(SuppressForm, VersionLink, DetailsLink, strUpdFilename, DataPath, My.Application.Info.Version.ToString, My.Application.Info.ProductName)
    End Sub
    Private Sub Updater_NewVersionAvailable(ByVal VersionString As String) Handles Updater.NewVersionAvailable
        tssStatus.Text = VersionString & " is available. Click here for details."
    End Sub

    Public Sub Updater_Finished() Handles Updater.Finished
        cLog.LogEvent("Updater has finished.", False)
    End Sub

    Public Sub Updater_Status(ByVal Message As String) Handles Updater.Status
        Me.tssStatus.Text = Message
    End Sub

    ''' <summary>
    ''' Only records where the installer was saved; TryAndExit runs it when the program quits.
    ''' </summary>
    Public Sub Updater_InstallFile(ByVal SaveToFolder As String, ByVal UpdateFilename As String) Handles Updater.InstallFile
        RunOnExit = System.IO.Path.Combine(SaveToFolder, UpdateFilename)
    End Sub

#End Region

    Private Sub RadioSpecificTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSpecificTime.CheckedChanged
        UpdateType()
    End Sub


    Private Sub HomepageToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HomepageToolStripMenuItem.Click
        cWWW.VisitLorbetoCom("yTimer2.html")
    End Sub

    Private Sub cmd30s_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd30s.Click
        StartInstant(0, 30)
    End Sub

    Private Sub cmd1m_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd1m.Click
        StartInstant(1, 0)
    End Sub

    Private Sub cmd5m_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd5m.Click
        StartInstant(5, 0)
    End Sub

    ''' <summary>
    ''' Follows the focused item rather than the selection, and returns Nothing when no item has
    ''' focus.
    ''' </summary>
    Private Function SelectedAlarm() As clsAlarm
        If ListAlarms.FocusedItem Is Nothing Then
            Return Nothing
        End If

        Return cAlarms.Alarm(ListAlarms.FocusedItem.Name)

    End Function

    ''' <summary>
    ''' Shows the file box and its browse button only while chkRun is checked.
    ''' </summary>
    Private Sub chkRun_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRun.CheckedChanged, chkOtherTimer.CheckedChanged
        If chkRun.Checked = True Then
            txtFileToRun.Visible = True
            cmdChooseFile.Visible = True
        Else
            txtFileToRun.Visible = False
            cmdChooseFile.Visible = False
        End If
    End Sub

    Private Sub RadioCountdown_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCountdown.CheckedChanged
        UpdateType()
    End Sub
    ''' <summary>
    ''' Shows exactly one of the two input frames to match the radio buttons. Both radio handlers
    ''' call it, so either change is covered.
    ''' </summary>
    Private Sub UpdateType()
        If optCountdown.Checked Then
            frameCountdown.Visible = True
            frameSpecificTime.Visible = False
        Else
            frameCountdown.Visible = False
            frameSpecificTime.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds every row from cAlarms. Each item's key (Name) and Tag both hold the alarm ID;
    ''' pause and stop read it through Name, while delete, duplicate and selection read it through
    ''' Tag. Running alarms show time left in the active group with the green icon, and the others
    ''' show their configured time in the inactive group.
    ''' </summary>
    Private Sub FillList()

        Dim NewItem As ListViewItem
        Dim TimeLeft As TimeSpan
        Dim CurAlarm As clsAlarm

        ' Detaching the sorter avoids a re-sort on each Add; it is reattached and the list sorted
        ' once after filling.
        ListAlarms.ListViewItemSorter = Nothing
        ListAlarms.Items.Clear()

        For Each CurAlarm In cAlarms

            If CurAlarm.Running Then
                TimeLeft = CurAlarm.EndTime.Subtract(Now)
                NewItem = ListAlarms.Items.Add(CurAlarm.ID, "", "")
                NewItem.SubItems.Add(TimeLeftToString(TimeLeft))
                NewItem.SubItems.Add(CurAlarm.Title)
                NewItem.Group = ListAlarms.Groups.Item("lvgActive")
                NewItem.ImageKey = "yTimerGreen16.ico"
                NewItem.Tag = CurAlarm.ID
            Else
                NewItem = ListAlarms.Items.Add(CurAlarm.ID, "", "")
                NewItem.SubItems.Add(AlarmTimeToString(CurAlarm))
                NewItem.SubItems.Add(CurAlarm.Title)
                NewItem.Group = ListAlarms.Groups.Item("lvgInactive")
                NewItem.ImageKey = "yTimerRed16.ico"
                NewItem.Tag = CurAlarm.ID
            End If
        Next

        ListAlarms.ListViewItemSorter = lvwSorter
        ListAlarms.Sort()

        ' Clearing the items drops the selection, so the combo is refilled with no alarm chosen
        ' and the buttons are disabled to match.
        FillAlarmCombo(-1)

        UpdateButtons()
    End Sub
    ''' <summary>
    ''' Hours are not padded, and days appear only when there is at least one. For example, 1 day 2
    ''' h 5 m 7 s gives "1 2:05:07", and 45 s gives "0:00:45".
    ''' </summary>
    Private Function TimeLeftToString(ByVal TimeLeft As TimeSpan) As String
        Return IIf(TimeLeft.Days > 0, CStr(TimeLeft.Days) & " ", "") & TimeLeft.Hours & ":" & Format(TimeLeft.Minutes, "00") & ":" & Format(TimeLeft.Seconds, "00")

    End Function
    ''' <summary>
    ''' Countdown alarms show their configured duration with zero days and hours left out; for
    ''' example, 0 d 1 h 5 m 3 s gives "1h 05m 03s". Specific-time alarms show only the clock time,
    ''' such as "07:30:00", because TimeOfDay drops the date built from today.
    ''' </summary>
    Private Function AlarmTimeToString(ByVal cAlarm As clsAlarm) As String

        If Not cAlarm.AtSpecificTime Then
            Return IIf(cAlarm.Days > 0, CStr(cAlarm.Days) & "d ", "") & IIf(cAlarm.Hours > 0, CStr(cAlarm.Hours) & "h ", "") & Format(cAlarm.Minutes, "00") & "m " & Format(cAlarm.Seconds, "00s")
        Else
            Dim tmAlarmTime As Date = New Date(Now.Year, Now.Month, Now.Day, cAlarm.SpecificTime.Hour, cAlarm.SpecificTime.Minute, cAlarm.SpecificTime.Second)
            Return (tmAlarmTime.TimeOfDay.ToString)
        End If

    End Function
    ''' <summary>
    ''' Stores the alarm, rebuilds the list, saves if asked, and always starts the clock, so an
    ''' alarm added while the clock was stopped is picked up on the next tick. Duplicate passes
    ''' WithSave False and saves once after its loop.
    ''' </summary>
    Private Sub AddAlarm(ByRef Alarm As clsAlarm, ByVal WithSave As Boolean)
        cAlarms.Add(Alarm)
        FillList()
        If WithSave Then cAlarms.Save(AlarmsFile)
        TimerClock.Start()
    End Sub
    ''' <summary>
    ''' Builds a running countdown alarm with sound on, and its end time gets one extra second. For
    ''' example, StartInstant(1, 0) ends 61 s from now and is titled "Instant Timer (1m 0s)", while
    ''' StartInstant(0, 30) is titled "Instant Timer (30s)".
    ''' </summary>
    Private Sub StartInstant(ByVal Minutes As Integer, ByVal Seconds As Integer)
        Dim NewAlarm As New clsAlarm

        If Minutes > 0 Then
            NewAlarm.Title = "Instant Timer (" & Minutes & "m " & Seconds & "s)"
        Else
            NewAlarm.Title = "Instant Timer (" & Seconds & "s)"
        End If

        NewAlarm.SoundAlarm = True
        NewAlarm.Hours = 0
        NewAlarm.Minutes = Minutes
        NewAlarm.Seconds = Seconds
        NewAlarm.EndTime = Now.AddSeconds((Minutes * 60) + Seconds + 1)
        NewAlarm.Running = True
        AddAlarm(NewAlarm, True)
    End Sub
    Private Sub cmd10s_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd10s.Click
        StartInstant(0, 10)
    End Sub


    Private Sub QuitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitToolStripMenuItem.Click
        TryAndExit()
    End Sub

    Private Sub QuitToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitToolStripMenuItem1.Click
        TryAndExit()
    End Sub

    ''' <summary>
    ''' Any exception thrown by FormToAlarm is shown as a message and nothing is added; a valid
    ''' alarm is started at once and saved.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim Alarm As New clsAlarm
        Try
            Alarm = FormToAlarm()
            Alarm.Running = True
            AddAlarm(Alarm, True)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Problems are reported by throwing. cmdSave_Click shows the message, and non-numeric
    ''' time-of-day text fails in CInt the same way. The ID comes from txtDesc.Tag, which
    ''' AlarmToForm set.
    ''' </summary>
    Private Function FormToAlarm() As clsAlarm
        Dim tmpAlarm As New clsAlarm

        tmpAlarm.ID = txtDesc.Tag
        tmpAlarm.Title = txtDesc.Text
        tmpAlarm.SoundAlarm = chkAlarm.Checked
        tmpAlarm.RunFile = chkRun.Checked
        tmpAlarm.FileToRun = txtFileToRun.Text
        tmpAlarm.Repeat = chkRepeat.Checked
        ' -1 means no chained alarm. It stays that way when chkOtherTimer is off or nothing is
        ' picked in the combo.
        tmpAlarm.RunOtherID = -1
        If chkOtherTimer.Checked AndAlso cmbAllTimers.SelectedIndex >= 0 Then
            ' The combo holds the clsAlarm objects themselves (see FillAlarmCombo), so the
            ' selected item casts straight back to read its ID.
            tmpAlarm.RunOtherID = CType(cmbAllTimers.SelectedItem, clsAlarm).ID
            If tmpAlarm.RunOtherID = tmpAlarm.ID Then
                tmpAlarm.Repeat = False
                'must not set this alarm to repeat if it's running itself!
            End If
        End If

        If optSpecificTime.Checked Then

            ' Only the hour is range-checked. Val reads leading digits only, so "25x" is rejected
            ' here as 25, while empty text reads as 0 and passes this check.
            If Val(txtAtHour.Text) < 0 Or Val(txtAtHour.Text) > 23 Then
                Throw New Exception("Hour must be in the range of 00 to 23")
            End If

            Dim tspSpecificTime As New TimeSpan(CInt(txtAtHour.Text), CInt(txtAtMin.Text), CInt(txtAtSec.Text))

            Dim dtEndTime As Date = TimeOfDayToEndTime(tspSpecificTime)

            tmpAlarm.EndTime = dtEndTime
            ' SpecificTime keeps the full computed date, but later code reads only its hour,
            ' minute and second.
            tmpAlarm.SpecificTime = dtEndTime
            tmpAlarm.AtSpecificTime = True
        Else
            tmpAlarm.AtSpecificTime = False

            ' Val treats blank fields as 0 and reads leading digits only, so "5m" counts as 5. For
            ' example, fields 0, 1, 30, 0 give 1 h 30 m.
            Dim tsTillAlarm As New TimeSpan(Val(txtDays.Text), Val(txtHours.Text), Val(txtMinutes.Text), Val(txtSeconds.Text))
            ' A zero or negative total is refused, for example when all fields are blank, or when
            ' hours are 0 and seconds are -10.
            If tsTillAlarm.Ticks <= 0 Then
                Throw New Exception("Alarm must be at least one second in the future")
            End If

            tmpAlarm.EndTime = Now.Add(tsTillAlarm)

            ' The raw field values are stored, not the normalised TimeSpan. So 90 in the minutes
            ' box is kept as 90 minutes, and a repeat rebuilds the same 1 h 30 m through the same
            ' TimeSpan constructor.
            Try
                tmpAlarm.Days = Val(txtDays.Text)
            Catch ex As Exception
                tmpAlarm.Days = 0
            End Try
            Try
                tmpAlarm.Hours = Val(txtHours.Text)
            Catch ex As Exception
                tmpAlarm.Hours = 0
            End Try
            Try
                tmpAlarm.Minutes = Val(txtMinutes.Text)
            Catch ex As Exception
                tmpAlarm.Minutes = 0
            End Try
            Try
                tmpAlarm.Seconds = Val(txtSeconds.Text)
            Catch ex As Exception
                tmpAlarm.Seconds = 0
            End Try
        End If

        tmpAlarm.ShowOnTop = chkShowOnTop.Checked

        Return tmpAlarm

    End Function
    ''' <summary>
    ''' Loads an alarm into the edit fields, and Nothing leaves the form untouched. For a running
    ''' alarm the countdown boxes show the time still left; for example, 20 min 5 s left shows 0, 0,
    ''' 20, 05. Reading the form back through FormToAlarm then takes the remaining time as the
    ''' duration.
    ''' </summary>
    Private Sub AlarmToForm(ByRef cAlarm As clsAlarm)
        If cAlarm Is Nothing Then Exit Sub

        txtDesc.Text = cAlarm.Title
        ' A blank title is shown as "New Alarm", so a fresh alarm always has a name in the box.
        If txtDesc.Text.Trim = "" Then txtDesc.Text = "New Alarm"
        txtDesc.Tag = cAlarm.ID 'store the ID in the hidden text box tag
        chkAlarm.Checked = cAlarm.SoundAlarm
        chkRun.Checked = cAlarm.RunFile
        txtFileToRun.Text = cAlarm.FileToRun
        chkRepeat.Checked = cAlarm.Repeat
        If cAlarm.AtSpecificTime Then
            optSpecificTime.Checked = True
            txtAtHour.Text = cAlarm.SpecificTime.Hour
            txtAtMin.Text = (cAlarm.SpecificTime.Minute)
            txtAtSec.Text = (cAlarm.SpecificTime.Second)
        Else
            optCountdown.Checked = True
        End If

        If Not cAlarm.Running Then
            If Not cAlarm.AtSpecificTime Then
                txtDays.Text = cAlarm.Days
                txtHours.Text = cAlarm.Hours
                txtMinutes.Text = cAlarm.Minutes
                txtSeconds.Text = cAlarm.Seconds
            Else
                txtDays.Text = "0"
                txtHours.Text = "0"
                txtMinutes.Text = "00"
                txtSeconds.Text = "00"
            End If
        Else
            'show the time till the next alarm, not the original form values
            Dim tsTimeTillAlarm As TimeSpan = cAlarm.EndTime.Subtract(Now)
            txtDays.Text = (tsTimeTillAlarm.Days)
            txtHours.Text = (tsTimeTillAlarm.Hours)
            txtMinutes.Text = Format(tsTimeTillAlarm.Minutes, "00")
            txtSeconds.Text = Format(tsTimeTillAlarm.Seconds, "00")

        End If

        chkShowOnTop.Checked = cAlarm.ShowOnTop
        ' Refilling the combo selects the chained alarm by ID. chkOtherTimer is ticked only for a
        ' positive RunOtherID, which matches the > 0 test in TimerClock_Tick.
        FillAlarmCombo(cAlarm.RunOtherID)
        If cAlarm.RunOtherID > 0 Then
            chkOtherTimer.Checked = True
        Else
            chkOtherTimer.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Items are added as clsAlarm objects, with DisplayMember showing each Title, so FormToAlarm
    ''' can read the chosen alarm's ID directly. Each alarm's ID is compared with SelectedID, and
    ''' the matching one is selected.
    ''' </summary>
    Private Sub FillAlarmCombo(Optional ByVal SelectedID As Integer = -1)
        cmbAllTimers.Items.Clear()
        cmbAllTimers.DisplayMember = "Title"
        Dim CurAlarm As clsAlarm

        For Each CurAlarm In cAlarms
            cmbAllTimers.Items.Add(CurAlarm)
            If SelectedID = CurAlarm.ID Then cmbAllTimers.SelectedItem = CurAlarm
        Next

    End Sub
    Private Sub ListAlarms_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListAlarms.DoubleClick
    End Sub


    ''' <summary>
    ''' FocusedItem may be Nothing, hence the ?. operator. UpdateButtons runs before the early exit
    ''' so the buttons follow the selection even when nothing has focus.
    ''' </summary>
    Private Sub ListAlarms_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListAlarms.SelectedIndexChanged
        'show selected item
        Dim strID As String = ListAlarms.FocusedItem?.Tag
        UpdateButtons()
        If strID Is Nothing Then Exit Sub

        Dim ThisAlarm As clsAlarm = cAlarms.Alarm(strID)
        AlarmToForm(ThisAlarm)


    End Sub


    ''' <summary>
    ''' Each selected alarm is copied by loading it into the edit form and reading it back. The copy
    ''' therefore reflects the form's view of it, including the remaining time of a running alarm,
    ''' and the form ends up showing the last selected alarm. The ID is blanked before adding, and
    ''' saving happens once after the loop.
    ''' </summary>
    Private Sub cmdDuplicate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDuplicate.Click
        Dim objItem As ListViewItem
        Dim strID As String
        Dim ThisAlarm As clsAlarm
        For Each objItem In ListAlarms.SelectedItems
            strID = objItem.Tag
            ThisAlarm = cAlarms.Alarm(strID)
            AlarmToForm(ThisAlarm)
            ThisAlarm = FormToAlarm()
            ThisAlarm.ID = ""
            ThisAlarm.Title = "Copy of " & ThisAlarm.Title
            AddAlarm(ThisAlarm, False)
        Next

        FillList()

        cAlarms.Save(AlarmsFile)

    End Sub

    ''' <summary>
    ''' Deletes by the ID in each item's Tag, only after confirmation, then rebuilds the list and
    ''' saves.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        If MsgBox("Are you sure you want to delete the selected event(s)?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Dim objItem As ListViewItem
            Dim strID As String
            For Each objItem In ListAlarms.SelectedItems
                strID = objItem.Tag
                cAlarms.Delete(strID)
            Next
            FillList()

            cAlarms.Save(AlarmsFile)
        End If
    End Sub

    Private Sub TestAlarmVolumeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestAlarmVolumeToolStripMenuItem.Click
        cSounds.PlayWavData(My.Resources.Alarm)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim frmAb As New frmAbout(cLog)

        frmAb.HideDonate()

        frmAb.ShowDialog()
    End Sub

    ''' <summary>
    ''' Stops only the selected alarms that are running, and the rebuild moves them to the inactive
    ''' group. The change is not saved here; a later save writes it.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        Dim item As ListViewItem
        Dim ThisAlarm As clsAlarm
        For Each item In ListAlarms.SelectedItems
            ThisAlarm = cAlarms.Alarm(item.Name)
            If (Not ThisAlarm Is Nothing) AndAlso ThisAlarm.Running Then
                ThisAlarm.Running = False
            End If
        Next
        FillList()

    End Sub

    ''' <summary>
    ''' TimerUpdate is disabled before the manual release-channel check, and any exception from
    ''' starting the check is logged.
    ''' </summary>
    Private Sub CheckForUpdateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForUpdateToolStripMenuItem.Click
        Try
            TimerUpdate.Enabled = False
            CheckForUpdate(False, False)
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

    End Sub


    ''' <summary>
    ''' A single click only shows the window; unlike mnuShow_Click, it does not restore a minimised
    ''' state.
    ''' </summary>
    Private Sub NotifyIcon1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseClick
        Me.Show()
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick

    End Sub

    ''' <summary>
    ''' Loads a fresh clsAlarm into the form as a template with whatever defaults a new clsAlarm
    ''' has. Nothing is stored until Save is clicked.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Dim sa As New clsAlarm
        AlarmToForm(sa)
    End Sub

    ''' <summary>
    ''' Uses &lt;= so a time equal to now counts as passed. For example, at 14:00:00 a target of
    ''' 14:00:00 or 09:30 gives tomorrow, while 16:00 gives today. AddDays carries month and year
    ''' rollover.
    ''' </summary>
    Private Function TimeOfDayToEndTime(ByVal TimeOfDay As TimeSpan) As Date
        'takes a timespan and returns a date object that is of the next such occurrence
        Dim tmAlarmTime As Date

        If TimeOfDay <= Now.TimeOfDay Then
            'time has already passed, so set it for the next day
            tmAlarmTime = (Now.Date.AddDays(1))
            Return New Date(tmAlarmTime.Year, tmAlarmTime.Month, tmAlarmTime.Day, TimeOfDay.Hours, TimeOfDay.Minutes, TimeOfDay.Seconds)
        Else
            'still time to go today
            Return New Date(Now.Year, Now.Month, Now.Day, TimeOfDay.Hours, TimeOfDay.Minutes, TimeOfDay.Seconds)
        End If


    End Function

    ''' <summary>
    ''' Stop, Delete, Pause and Duplicate act on SelectedItems, so they are enabled only while at
    ''' least one item is selected.
    ''' </summary>
    Private Sub UpdateButtons()
        If ListAlarms.SelectedItems.Count = 0 Then
            'make the buttons inactive if no alarm selected
            cmdStop.Enabled = False
            cmdDelete.Enabled = False
            cmdPause.Enabled = False
            cmdDuplicate.Enabled = False
        Else
            cmdStop.Enabled = True
            cmdDelete.Enabled = True
            cmdPause.Enabled = True
            cmdDuplicate.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Val ignores trailing text and gives 0 for a blank box, which triggers the prompt. Fractions
    ''' are rounded when converted to Integer, so "7.5" starts an 8-minute timer. A value too large
    ''' for Integer throws, and the error is shown as a message.
    ''' </summary>
    Private Sub cmdCustomMinutes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCustomMinutes.Click
        Try
            Dim intMin As Integer = Val(txtInstantMinutes.Text)
            If intMin > 0 Then
                StartInstant(intMin, 0)
            Else
                MsgBox("Please set the custom minutes value first")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub CheckForBetaUpdateToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckForBetaUpdateToolStripMenuItem.Click
        CheckForUpdate(False, True)
    End Sub


    ''' <summary>
    ''' Flushes pending log actions to the file first, so the opened log is up to date.
    ''' </summary>
    Private Sub ViewLogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewLogToolStripMenuItem.Click
        cLog.WriteActionsToLog()
        cFile.RunFile(cLog.CurrentLogFilename())
    End Sub


    ''' <summary>
    ''' The title carries the current year and the registration state; CheckReg calls this after
    ''' each check.
    ''' </summary>
    Private Sub SetWindowTitle()
        Me.Text = "yTimer (c) " & Format(Now, "yyyy") & " Lorbeto Software"
        If Registered Then
            Me.Text = Me.Text & " (Registered Version)"
        Else
            Me.Text = Me.Text & " (Unregistered Version)"
        End If
    End Sub

    ''' <summary>
    ''' The dialog's result is read back by CheckReg, and a successful registration is logged.
    ''' </summary>
    Private Sub RegisterYTimer2ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RegisterYTimer2ToolStripMenuItem.Click
        Dim dlgNewReg As New Lorbeto.frmReg(cLog, cSettings, "YTM2", ProgName)
        dlgNewReg.ShowDialog()
        CheckReg()
        If Registered Then
            cLog.LogEvent("Registered to " & RegName, False)
        End If
    End Sub

    ''' <summary>
    ''' Resets the shared registration state to unregistered first, so a failure while reading or
    ''' checking leaves it unregistered. Each step logs and swallows its own exception, and the
    ''' title is refreshed at the end.
    ''' </summary>
    Private Sub CheckReg()
        RegName = ""
        RegSerial = ""
        Registered = False

        'get the necessary settings
        Try
            RegName = cDecrypt.DecryptWithUnwrapW(cSettings.sGet("RegName", ""))
            RegSerial = cDecrypt.DecryptWithUnwrapW(cSettings.sGet("RegSer", ""))
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

        'ask clsReg if we're registered
        Try
            If cReg.PassedReg("YTM2", RegName, RegSerial) Then Registered = True
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

        SetWindowTitle()

    End Sub

    Private Sub SettingsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.Click

    End Sub
End Class
