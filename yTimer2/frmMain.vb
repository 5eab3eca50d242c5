' Runs the main window of a countdown and clock-time alarm program that lives in the notification
' area. Alarms are held in the shared cAlarms collection, loaded from and saved to an XML file in
' the data folder, shown in a grouped ListView and edited through the form fields via AlarmToForm
' and FormToAlarm. TimerClock drives everything: each tick refreshes remaining times, fires
' expired alarms, rearms repeats and queues follow-on timers that start only when a message window
' closes. Load must run first, since it sets the data, settings and alarm paths that every save
' uses; TimerSave persists state periodically, and TryAndExit saves explicitly before ending the
' process.
Option Explicit On

Imports System.Environment
Imports Microsoft.Win32
Imports System.IO
Imports LibLorbeto
Imports LibLorbetoWin
Imports LibLorbetoWin.SpaceControls
Imports LibLorbetoWin.Globals.modGlobals
Imports yTimer2.modShared


Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' WithEvents lets the Updater_* handlers below bind with Handles; it stays Nothing until Load
    ''' creates it.
    ''' </summary>
    Private WithEvents Updater As frmUpdater
    Private Const ProgName As String = "yTimer2"
    ''' <summary>
    ''' Path of a downloaded update, set by Updater_InstallFile; while it is empty, TryAndExit
    ''' launches nothing.
    ''' </summary>
    Private RunOnExit As String = ""
    Private AlarmWav As String = Path.Combine(My.Application.Info.DirectoryPath, "alarm.wav")
    Private SettingsFile As String
    ''' <summary>
    ''' One sorter instance, detached and reattached around each rebuild in FillList.
    ''' </summary>
    Private lvwSorter As New clsListViewSort
    ''' <summary>
    ''' Follow-on alarm IDs waiting for a message window to close. Each is keyed by the ID itself so
    ''' Contains can reject a duplicate before Add, which would throw on a repeated key.
    ''' </summary>
    Private colDelayedStart As New Collection

    Private Sub cmdCustomSeconds_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCustomSeconds.Click
        Dim CustomSeconds As Integer

        'Run a custom seconds timer immediately
        On Error Resume Next

        ' Val reads the leading number and ignores trailing text, so "125s" gives 125 and "abc"
        ' gives 0. Under On Error Resume Next an overflowing entry leaves CustomSeconds at 0, so
        ' the prompt shows. Example: 125 splits into 125 \ 60 = 2 minutes, with the seconds part
        ' taken from cMath.Modulus.
        CustomSeconds = Val(txtInstantSeconds.Text)
        If CustomSeconds > 0 Then
            StartInstant(CustomSeconds \ 60, cMath.Modulus(CustomSeconds, 60))
        Else
            MsgBox("Please set the custom seconds value first")
        End If
    End Sub


    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' TryAndExit may ask before ending the process.
        TryAndExit()
    End Sub

    Private Sub cmdHide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        'Hide the window
        Me.Hide()
        ' DoEvents lets the hide take effect before the handler returns.
        Application.DoEvents()
    End Sub

    Private Sub cmdPause_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPause.Click

        'Stop or start the currently selected alarm
        Dim Item As ListViewItem
        Dim Alarm As clsAlarm

        ' Item.Name is the key given to Items.Add in FillList, which is the alarm ID; rows with no
        ' matching alarm are skipped. Each selected alarm's Paused flag is flipped on its own, so
        ' a mixed selection stays mixed, just reversed.
        For Each Item In ListAlarms.SelectedItems
            Alarm = cAlarms.Alarm(Item.Name)
            If Alarm IsNot Nothing Then
                If Alarm.Paused Then
                    Alarm.Paused = False
                Else
                    Alarm.Paused = True
                End If
            End If
        Next

        ' Rebuilding the list also clears the selection and the follow-on combo.
        FillList()
    End Sub

    Private Sub cmdTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' The sound plays only after the user answers Yes.
        If MsgBox("Play the alarm sound?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Return
        cSounds.PlayWavData(My.Resources.Resources.Alarm)
    End Sub

    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim frmSplash As frmSplash
        Dim CustomSeconds As Integer

        ' The update timer stays off until the end of startup. An exception anywhere below skips
        ' the starts of all three timers, leaving the form open but idle.
        TimerUpdate.Enabled = False

        Try
            NotifyIcon1.Visible = True

            ' Order matters: DataPath must be set before the settings and alarm file paths are
            ' built from it, and the folder is created before anything is written there.
            DataPath = cSettingsW.AutoSettingsFolder("yTimer2.ini")

            SettingsFile = Path.Combine(DataPath, "yTimer2.ini")
            cFile.MkMissingDir(DataPath)

            AlarmsFile = Path.Combine(DataPath, "Alarms.xml")

            frmSplash = New frmSplash(My.Resources.yTimer2Splash)
            With frmSplash
                .lblStatus.Text = "Starting up"
                .Show()
                Application.DoEvents()
            End With
            ' Settings are loaded before the window position is restored and before any sGet
            ' below, since both read from the loaded store.
            cSettings.LoadSettings(SettingsFile)
            cSettingsW.ReadWindowSettings("Main", Me, True)


            ' Shown once; the flag reaches disk only on a later SaveSettings call.
            If cSettings.sGet("ShownWarning", False) = False Then
                MsgBox("IMPORTANT NOTICE!" & vbNewLine & "This program is not intended for vital, life-saving reminders. No responsibility is accepted for any losses which may be attributed to the use this software. If you don't accept this, please uninstall yTimer now.", vbCritical)
                cSettings.sSet("ShownWarning", True)
            End If

            ' Redirects the log to the data folder before the first entry is added.
            cLog.OverrideLogFilename(Path.Combine(DataPath, "Log.txt"))
            cLog.AddAction("yTimer startup", True)
            SetWindowTitle()

            'Move the two frames into the intended spot
            frameSpecificTime.Left = frameCountdown.Left
            frameSpecificTime.Top = frameCountdown.Top

            ' Kept off while the alarm file loads; started again at the end of Load.
            TimerClock.Enabled = False

            ' Must come before FillList, which lists whatever cAlarms holds.
            cAlarms.Load(AlarmsFile)

            cDelay.Delay(1)
            With frmSplash
                .Hide()
                Application.DoEvents()
            End With
            FillList()
            ' 900 and 5 are used when no value is stored, matching the designer defaults.
            CustomSeconds = cSettings.sGet("CustomSeconds", 900)
            txtInstantSeconds.Text = CustomSeconds
            txtInstantMinutes.Text = cSettings.sGet("CustomMinutes", 5)

            ' Hides at launch only when that setting is true; the tray icon stays visible.
            If cSettings.sGet("HideOnRun", False) = True Then
                Me.Hide()
            End If

            ' Created only after the settings file path is known, since it is handed that path.
            Updater = New frmUpdater(SettingsFile, True)

            'Start the update checker
            TimerUpdate.Start()

            TimerClock.Start()
            TimerSave.Start()
        Catch ex As Exception
            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    Private Sub frmMain_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Window position and alarms are stored on every close attempt, even one that is cancelled
        ' below.
        cSettingsW.StoreWindowSettings("Main", Me)
        WriteTimers()
        ' A user close only hides the form to the tray. Other reasons, such as system shutdown,
        ' let it close, and FormClosed then saves settings.
        If eventArgs.CloseReason = CloseReason.UserClosing Then
            eventArgs.Cancel = True
            Me.Hide()
            Application.DoEvents()
        End If
    End Sub

    Private Sub frmMain_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        cSettings.SaveSettings(SettingsFile)
        NotifyIcon1.Visible = False
    End Sub

    Private Sub SaveTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerSave.Tick
        ' Skips saving while the clock timer is stopped, which is the case when no alarm is
        ' running and also while a clock tick is in progress.
        If TimerClock.Enabled = False Then Return
        'Save the current timers
        WriteTimers()
        'also save the instant timer value
        Try
            ' CInt throws on blank or non-numeric text. The empty Catch then skips both settings,
            ' because the minutes line is never reached after a failed seconds line.
            cSettings.sSet("CustomSeconds", CInt(txtInstantSeconds.Text.Trim))
            cSettings.sSet("CustomMinutes", CInt(txtInstantMinutes.Text.Trim))
        Catch ex As Exception

        End Try
        ' Writes whatever settings are in memory, even if both conversions failed.
        cSettings.SaveSettings(SettingsFile)
    End Sub

    Private Sub TimerClock_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerClock.Tick

        Dim AllComplete As Boolean
        Dim Item As ListViewItem
        Dim TimeRemaining As TimeSpan
        Dim Key As String

        ' The timer is stopped for the whole tick, so the forced DoEvents in ShowAlarm cannot
        ' start a nested tick. It is restarted at the end only if some alarm is still counting.
        TimerClock.Stop()
        ' AllComplete ends True if any alarm is still counting down, including a rearmed repeat;
        ' False means no running alarm is left.
        AllComplete = False

        For Each Alarm As clsAlarm In cAlarms
            If Alarm.Running Then
                Key = Alarm.ID
                ' Example: EndTime 10:00:05 and Now 10:00:00 give 5 seconds, displayed as
                ' "0:00:05". At or after EndTime the alarm fires.
                TimeRemaining = Alarm.EndTime.Subtract(Now)
                If TimeRemaining.Ticks > 0 Then
                    'Not expired
                    Try
                        ' Rows are keyed by alarm ID, so this finds the row FillList built; Item
                        ' is Nothing if the row is missing.
                        Item = ListAlarms.Items.Item(Key)
                        If Item IsNot Nothing Then Item.SubItems(1).Text = TimeLeftToString(TimeRemaining)
                        AllComplete = True
                    Catch ex As Exception
                        cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
                    End Try
                Else
                    'Expired and is running, mark as not running
                    Alarm.Running = False
                    ' Running was cleared first so later ticks skip this alarm, and WriteTimers
                    ' saves that state before the sound, run and follow-on steps. Each of those
                    ' steps has its own Try, so one failure does not stop the others.
                    cLog.AddAction("Sounding alarm for '" & Alarm.Title & "' (ID: " & Alarm.ID & ")")
                    ShowAlarm(Alarm)
                    WriteTimers()
                    'sound the alarm
                    If Alarm.SoundAlarm Then
                        If Alarm.CustomAlarm Then
                            'Play the custom alarm
                            Try
                                ' A missing custom file falls back to the embedded alarm sound.
                                If cFile.FileExists(Alarm.AlarmFile) Then
                                    cSounds.PlayWav(Alarm.AlarmFile)
                                Else
                                    cSounds.PlayWavData(My.Resources.Alarm)
                                End If
                            Catch ex As Exception
                                cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
                            End Try
                        Else 'Play the default alarm
                            Try
                                ' The default sound is Alarm.wav in the application folder when
                                ' present, otherwise the embedded resource.
                                If cFile.FileExists(Path.Combine(App.App.Path, "Alarm.wav")) Then
                                    cSounds.PlayWav(Path.Combine(App.App.Path, "Alarm.wav"))
                                Else
                                    cSounds.PlayWavData(My.Resources.Alarm)
                                End If
                            Catch ex As Exception
                                cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
                            End Try
                        End If
                    End If
                    'run a file
                    If Alarm.RunFile Then
                        Try
                            ' Launch errors are logged, and the rest of this alarm's handling
                            ' continues.
                            cFile.RunFile(Alarm.FileToRun)
                        Catch ex As Exception
                            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
                        End Try
                    End If
                    'Run another timer
                    If Alarm.RunOtherID > 0 Then
                        ' The follow-on alarm is queued, not started here; ClosedMsgBox starts it
                        ' once any alarm message closes. Missing alarms and ones already running
                        ' are ignored, and a RunOtherID of -1 or 0 means none.
                        Dim OtherID As String = Alarm.RunOtherID
                        Dim OthAlarm = cAlarms.Alarm(OtherID)
                        If OthAlarm IsNot Nothing Then
                            If Not OthAlarm.Running Then
                                If Not colDelayedStart.Contains(OthAlarm.ID) Then
                                    colDelayedStart.Add(OthAlarm.ID, OthAlarm.ID)
                                End If
                            End If
                        End If
                    End If
                    'reset timer
                    'if repeat set then reset the timer
                    If Alarm.Repeat Then
                        ' A repeating clock-time alarm is rearmed to the next occurrence of its
                        ' time of day. Since that time has just passed, TimeOfDayToEndTime
                        ' normally picks tomorrow. Example: fired for 07:00:00 and checked at
                        ' 07:00:01, it is reset to 07:00:00 tomorrow.
                        If Alarm.AtSpecificTime Then
                            Dim tspan As New TimeSpan(
                                        Hours:=Alarm.SpecificTime.Hour, Minutes:=Alarm.SpecificTime.Minute, Seconds:=Alarm.SpecificTime.Second)
                            Alarm.EndTime = TimeOfDayToEndTime(tspan)
                            cLog.AddAction("Resetting repeat alarm '" & Alarm.Title & "' to specific time: " & Alarm.EndTime)
                        Else
                            ' A repeating countdown restarts its full length from now; for
                            ' example, 0 d 0 h 5 m 0 s gives Now plus five minutes.
                            Alarm.EndTime = Now.Add(New TimeSpan(Alarm.Days, Alarm.Hours, Alarm.Minutes, Alarm.Seconds))
                            cLog.AddAction("Resetting repeat alarm '" & Alarm.Title & "' to sound at: " & Alarm.EndTime)
                        End If
                        TimeRemaining = Alarm.EndTime.Subtract(Now)
                        ' Marked running again and counted as active, so the clock timer restarts.
                        Alarm.Running = True
                        Try
                            Item = ListAlarms.Items.Item(Key)
                            Item.SubItems(1).Text = TimeLeftToString(TimeRemaining)
                        Catch ex As Exception
                            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
                        End Try
                        AllComplete = True
                    Else
                        'If not repeat then write the last runtime
                        Try
                            ' A non-repeating alarm moves to the inactive group and shows its
                            ' configured length or time instead of a countdown.
                            Item = ListAlarms.Items.Item(Key)
                            Item.SubItems(1).Text = AlarmTimeToString(Alarm)
                            Item.ImageKey = "yTimerRed16.ico"
                            Item.Group = ListAlarms.Groups("lvgInactive")
                        Catch ex As Exception
                            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
                        End Try
                        cLog.AddAction("Marking '" & Alarm.Title & "' as inactive")
                    End If
                End If
            End If
        Next

        ' The tray icon reflects the outcome: red when nothing runs, green while any alarm counts
        ' down.
        If AllComplete = False Then  'All alarms are over
            cLog.AddAction("No active alarms. Stopping alarm timer.")
            ShowRedIcon()
        Else  'Keep the timer going
            TimerClock.Start()
            ShowGreenIcon()
        End If
    End Sub

    Private Sub txtAtHour_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAtHour.Enter
        ' Selecting all text on entry lets a typed value replace the old one. Each editor field
        ' below repeats this body.
        Dim txtTextBox As TextBox = CType(eventSender, TextBox)
        txtTextBox.SelectAll()

    End Sub

    Private Sub txtAtMin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAtMin.Enter
        Dim txtTextBox As TextBox = CType(eventSender, TextBox)
        txtTextBox.SelectAll()

    End Sub

    Private Sub txtAtSec_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAtSec.Enter
        Dim txtTextBox As TextBox = CType(eventSender, TextBox)
        txtTextBox.SelectAll()

    End Sub

    Private Sub txtDesc_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDesc.Enter
        Dim txtTextBox As TextBox = CType(eventSender, TextBox)
        txtTextBox.SelectAll()

    End Sub

    Private Sub txtDays_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDays.Enter
        Dim txtTextBox As TextBox = CType(eventSender, TextBox)
        txtTextBox.SelectAll()

    End Sub

    Private Sub txtHours_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHours.Enter
        Dim txtTextBox As TextBox = CType(eventSender, TextBox)
        txtTextBox.SelectAll()

    End Sub

    Private Sub txtMinutes_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMinutes.Enter
        Dim txtTextBox As TextBox = CType(eventSender, TextBox)
        txtTextBox.SelectAll()

    End Sub

    Private Sub txtSeconds_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSeconds.Enter
        Dim txtTextBox As TextBox = CType(eventSender, TextBox)
        txtTextBox.SelectAll()

    End Sub

    ''' <summary>
    ''' Starts every queued follow-on timer when any alarm message window closes, not only the one
    ''' that queued it. Each gets a fresh end time from its countdown fields, even a specific-time
    ''' alarm. Timers already running, or deleted since, are left alone.
    ''' </summary>
    Private Sub ClosedMsgBox()
        For Each AlarmID As String In colDelayedStart
            Dim cAlarm = cAlarms.Alarm(AlarmID)
            If cAlarm IsNot Nothing AndAlso Not cAlarm.Running Then
                ' Example: a follow-on set to 0 d 0 h 10 m 0 s sounds ten minutes after the
                ' message closes.
                cAlarm.EndTime = Now.Add(New TimeSpan(cAlarm.Days, cAlarm.Hours, cAlarm.Minutes, cAlarm.Seconds))
                cAlarm.Running = True
            End If
        Next
        ' The queue is emptied after every queued ID is handled, so each queued start happens
        ' once.
        colDelayedStart.Clear()
        FillList()
        ' Restarted because the clock may have stopped when the last running alarm fired.
        TimerClock.Start()

    End Sub

    ''' <summary>
    ''' Shows a non-modal message for each alarm plus a tray balloon. The two separate Try blocks
    ''' let the balloon show even if the form fails.
    ''' </summary>
    Private Sub ShowAlarm(ByVal cAlarm As clsAlarm)

        Dim frmMessage As frmMessage

        Try
            frmMessage = New frmMessage()
            ' Every message form gets this handler, so closing any one of them starts the whole
            ' queue.
            AddHandler frmMessage.ClosedForm, AddressOf ClosedMsgBox

            frmMessage.Label1.Text = cAlarm.Title
            frmMessage.Show()
            If cAlarm.ShowOnTop Then frmMessage.BringToFront()
        Catch ex As Exception
            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
        End Try

        Try
            NotifyIcon1.BalloonTipTitle = "yTimer2 Alarm"
            NotifyIcon1.BalloonTipText = cAlarm.Title
            NotifyIcon1.ShowBalloonTip(5)
        Catch ex As Exception
            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
        End Try
        ' Lets the new window paint while the clock tick is still running.
        cDelay.DoEventsForced()
    End Sub

    Public Sub mnuShow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Try
            Me.Show()
            ' Restores a minimized window as well as showing a hidden one.
            Me.WindowState = FormWindowState.Normal
            Application.DoEvents()
        Catch ex As Exception
            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    Private Sub ShowRedIcon()
        Try
            ' Icon failures are ignored; the icon only signals state.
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

    Private Sub TryAndExit()

        Dim ExitNow As Boolean

        ' Saving happens here because the End statement below stops the process without raising
        ' the form's closing events, so FormClosing and FormClosed save nothing on this path. Only
        ' the first running alarm triggers the question, so it is asked at most once. Answering No
        ' hides the window and leaves everything running; answering Yes, or having no running
        ' alarm, ends the program.
        cSettings.SaveSettings(SettingsFile)

        For Each Item As clsAlarm In cAlarms
            If Item.Running Then
                ' Yes sets ExitNow to False, which is the path that exits; True means stay.
                If MsgBox("You have timers running. Are you sure you want to exit?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ExitNow = False
                Else
                    Me.Hide()
                    Application.DoEvents()
                    ExitNow = True

                End If
                Exit For
            End If
        Next
        If ExitNow = False Then

            WriteTimers()

            TimerClock.Enabled = False
            Me.Hide()
            Application.DoEvents()
            NotifyIcon1.Visible = False

            ' An update downloaded by the updater is launched just before the process ends, with a
            ' one-second pause before End.
            If RunOnExit <> "" Then
                cFile.RunFile(RunOnExit)
                cDelay.Sleep(1000)  'Give the updater some time to run
            End If
            End
        End If
        'else if exitnow = true then do nothing

    End Sub

    Private Sub WriteTimers()
        ' Writes the whole collection to AlarmsFile, which Load must have set.
        cAlarms.Save(AlarmsFile)
    End Sub

    Private Sub CheckForUpdate(SuppressForm As Boolean, Beta As Boolean)
        Dim Www As New clsWww
        Dim VersionLink = Www.GenVersionLink(ProgName, Beta)
        Dim DetailsLink = Www.GenDetailsLink(ProgName, Beta)
        Dim UpdateFilename As String
        ' Beta picks the beta links and the beta installer filename. The installer is saved to the
        ' data folder, and a True SuppressForm is the silent check used by TimerUpdate.
        If Beta = True Then
            UpdateFilename = "yTimer2BetaUpd.exe"
        Else
            UpdateFilename = "yTimer2Upd.exe"
        End If

        Updater.CheckForUpdate(SuppressForm, VersionLink, DetailsLink, UpdateFilename, DataPath, My.Application.Info.Version.ToString, My.Application.Info.ProductName)

    End Sub

    Private Sub Updater_NewVersionAvailable(ByVal VersionString As String) Handles Updater.NewVersionAvailable
        ' This text invites a click, which tssStatus_Click handles.
        tssStatus.Text = VersionString & " is available. Click here for details."
    End Sub

    ''' <summary>
    ''' After the silent check the status bar offers the details; a click runs the check with its window.
    ''' </summary>
    Private Sub tssStatus_Click(sender As Object, e As EventArgs) Handles tssStatus.Click
        CheckForUpdate(False, False)
    End Sub

    Public Sub Updater_Finished() Handles Updater.Finished
        cLog.AddAction("Updater has finished.")
    End Sub

    Public Sub Updater_Status(ByVal Message As String) Handles Updater.Status
        tssStatus.Text = Message
    End Sub

    Public Sub Updater_InstallFile(ByVal SaveToFolder As String, ByVal UpdateFilename As String) Handles Updater.InstallFile
        ' Remembered until TryAndExit, which runs the file just before ending.
        RunOnExit = Path.Combine(SaveToFolder, UpdateFilename)
    End Sub

    Private Sub TimerUpdate_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerUpdate.Tick
        'Silently check for update
        Try
            ' One-shot: disabled on its first tick, so the silent check runs at most once; the
            ' menu check also disables it.
            TimerUpdate.Enabled = False

            If Updater.NoAutoCheck Then Exit Sub

            ' Runs only when the updater reports a check is due, silently and for the stable
            ' channel.
            If Updater.DoCheckNow Then CheckForUpdate(True, False)

        Catch ex As Exception
            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
        End Try

    End Sub

    Private Sub RadioSpecificTime_CheckedChanged(sender As Object, e As EventArgs) Handles optSpecificTime.CheckedChanged
        UpdateType()
    End Sub

    Private Sub HomepageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HomepageToolStripMenuItem.Click
        Dim Www As New clsWww

        Www.VisitLorbetoCom("yTimer2.html")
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

    Private Function SelectedAlarm() As clsAlarm
        ' Uses FocusedItem rather than the selection; returns Nothing when no row has focus.
        If ListAlarms.FocusedItem Is Nothing Then Return Nothing
        Return cAlarms.Alarm(ListAlarms.FocusedItem.Name)
    End Function

    Private Sub chkRun_CheckedChanged(sender As Object, e As EventArgs) Handles chkRun.CheckedChanged, chkOtherTimer.CheckedChanged
        ' Both checkboxes route here, but only chkRun decides whether the file fields show.
        If chkRun.Checked = True Then
            txtFileToRun.Visible = True
            cmdChooseFile.Visible = True
        Else
            txtFileToRun.Visible = False
            cmdChooseFile.Visible = False
        End If
    End Sub

    Private Sub cmdChooseFile_Click(sender As Object, e As EventArgs) Handles cmdChooseFile.Click
        Dim Dlg As New OpenFileDialog

        If Dlg.ShowDialog(Me) = DialogResult.OK Then txtFileToRun.Text = Dlg.FileName
    End Sub

    Private Sub RadioCountdown_CheckedChanged(sender As Object, e As EventArgs) Handles optCountdown.CheckedChanged
        UpdateType()
    End Sub

    Private Sub UpdateType()
        ' Exactly one of the two frames is visible; Load moved them to the same spot.
        If optCountdown.Checked = True Then
            frameCountdown.Visible = True
            frameSpecificTime.Visible = False
        Else
            frameCountdown.Visible = False
            frameSpecificTime.Visible = True
        End If
    End Sub
    Private Sub FillList()

        ListAlarms.BeginUpdate()
        ' The sorter is detached while rebuilding, so adding items does not re-sort each time; it
        ' is reattached for one Sort at the end. Clearing the items also drops the selection and
        ' focus.
        ListAlarms.ListViewItemSorter = Nothing
        ListAlarms.Items.Clear()
        Dim lvwItem As ListViewItem
        Dim lvwGroup As ListViewGroup

        For Each cAlarm As clsAlarm In cAlarms
            If cAlarm.Running Then
                Dim tspan As TimeSpan = cAlarm.EndTime.Subtract(Now)
                lvwGroup = ListAlarms.Groups("lvgActive")
                ' Key and Tag both hold the alarm ID. The key serves Items.Item(Key) lookups in
                ' the clock tick, and the Tag serves the selection handlers.
                lvwItem = ListAlarms.Items.Add(cAlarm.ID, "", "")
                lvwItem.SubItems.Add(TimeLeftToString(tspan))
                lvwItem.SubItems.Add(cAlarm.Title)
                lvwItem.Group = lvwGroup
                lvwItem.ImageKey = "yTimerGreen.ico"
                lvwItem.Tag = cAlarm.ID
            Else
                lvwGroup = ListAlarms.Groups("lvgInactive")
                lvwItem = ListAlarms.Items.Add(cAlarm.ID, "", "")
                lvwItem.SubItems.Add(AlarmTimeToString(cAlarm))
                lvwItem.SubItems.Add(cAlarm.Title)
                lvwItem.Group = lvwGroup
                lvwItem.ImageKey = "yTimerRed.ico"
                lvwItem.Tag = cAlarm.ID
            End If
        Next

        ListAlarms.ListViewItemSorter = lvwSorter
        ListAlarms.Sort()
        ListAlarms.EndUpdate()
        ' Refilled with no selected ID, so the follow-on combo loses its selection on every
        ' rebuild.
        FillAlarmCombo()
        UpdateButtons()

    End Sub

    Private Function TimeLeftToString(ByVal TimeLeft As TimeSpan) As String
        ' Days are shown only when positive. Example: 1 day 2 h 3 m 4 s gives "1 2:03:04", and 0
        ' days 0 h 5 m 7 s gives "0:05:07".
        TimeLeftToString = IIf(TimeLeft.Days > 0, CStr(TimeLeft.Days) & " ", "") & TimeLeft.Hours & ":" & Format(TimeLeft.Minutes, "00") & ":" & Format(TimeLeft.Seconds, "00")

    End Function
    Private Function AlarmTimeToString(ByVal cAlarm As clsAlarm) As String
        If Not cAlarm.AtSpecificTime Then
            ' Days and hours are left out when zero, while minutes and seconds are always padded.
            ' Example: 0 d 1 h 5 m 7 s gives "1h 05m 07s", and 30 seconds alone gives "00m 30s".
            AlarmTimeToString = IIf(cAlarm.Days > 0, CStr(cAlarm.Days) & "d ", "") & IIf(cAlarm.Hours > 0, CStr(cAlarm.Hours) & "h ", "") & Format(cAlarm.Minutes, "00") & "m " & Format(cAlarm.Seconds, "00s")
        Else
            ' Only the time of day is used, so a clock time of 07:05:00 shows as "07:05:00";
            ' today's date merely carries it.
            Dim Atdt As New DateTime(Now.Year, Now.Month, Now.Day, cAlarm.SpecificTime.Hour, cAlarm.SpecificTime.Minute, cAlarm.SpecificTime.Second)
            Return Atdt.TimeOfDay.ToString
        End If

    End Function

    Private Sub AddAlarm(ByRef Alarm As clsAlarm, WithSave As Boolean)
        ' The list is rebuilt before the save and the clock started last, so the new running alarm
        ' is shown and counted on the next tick.
        cAlarms.Add(Alarm)
        FillList()
        If WithSave Then
            cAlarms.Save(AlarmsFile)
        End If
        TimerClock.Start()
    End Sub

    Private Sub StartInstant(Minutes As Integer, Seconds As Integer)
        ' Instant timers always sound and have no days. Example: (2, 5) gives the title "Instant
        ' Timer (2m 5s)".
        Dim Alarm As New clsAlarm
        If Minutes > 0 Then
            Alarm.Title = "Instant Timer (" & Minutes & "m " & Seconds & "s)"
        Else
            Alarm.Title = "Instant Timer (" & Seconds & "s)"
        End If
        Alarm.SoundAlarm = True
        Alarm.Hours = 0
        Alarm.Minutes = Minutes
        Alarm.Seconds = Seconds
        ' The end is one second beyond the requested length; for example, (2, 5) gives Now plus
        ' 126 seconds.
        Alarm.EndTime = Now.AddSeconds(Minutes * 60 + Seconds + 1)
        Alarm.Running = True
        AddAlarm(Alarm, True)
    End Sub

    Private Sub cmd10s_Click(sender As Object, e As EventArgs) Handles cmd10s.Click
        StartInstant(0, 10)
    End Sub

    Private Sub QuitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuitToolStripMenuItem.Click
        TryAndExit()
    End Sub

    Private Sub QuitToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles QuitToolStripMenuItem1.Click
        TryAndExit()
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim Alarm As New clsAlarm
        Try
            ' FormToAlarm throws on bad input; the message is shown and nothing is added.
            Alarm = FormToAlarm()
            Alarm.Running = True
            AddAlarm(Alarm, True)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function FormToAlarm() As clsAlarm
        Dim Alarm As New clsAlarm

        ' The ID comes from the Tag that AlarmToForm set, which is blank for a new alarm from
        ' cmdNew.
        Alarm.ID = txtDesc.Tag
        Alarm.Title = txtDesc.Text
        Alarm.SoundAlarm = chkAlarm.Checked
        Alarm.RunFile = chkRun.Checked
        Alarm.FileToRun = txtFileToRun.Text
        Alarm.Repeat = chkRepeat.Checked
        ' -1 means no follow-on; the rest of the code treats any value not above 0 as none.
        Alarm.RunOtherID = -1
        If chkOtherTimer.Checked = True Then
            If cmbAllTimers.SelectedIndex >= 0 Then
                Alarm.RunOtherID = DirectCast(cmbAllTimers.SelectedItem, clsAlarm).ID
                ' A follow-on that points at the alarm itself clears Repeat.
                If CStr(Alarm.RunOtherID) = Alarm.ID Then
                    'Do not allow repeat timers on themselves
                    Alarm.Repeat = False
                End If
            End If
        End If
        'Get the value from the interface ...
        If optSpecificTime.Checked = True Then
            ' Only the hour is range-checked here. CInt below throws on non-numeric minute or
            ' second text, which cmdSave shows as a message.
            If Val(txtAtHour.Text) < 0 Or Val(txtAtHour.Text) > 23 Then
                Throw New Exception("Hour must be in the range of 00 to 23")
            End If
            Dim tspan As New TimeSpan(CInt(txtAtHour.Text), CInt(txtAtMin.Text), CInt(txtAtSec.Text))
            Dim tEndTime = TimeOfDayToEndTime(tspan)
            Alarm.EndTime = tEndTime
            ' SpecificTime stores the full computed date, but only its time of day is read later.
            Alarm.SpecificTime = tEndTime
            Alarm.AtSpecificTime = True
        Else
            Alarm.AtSpecificTime = False
            Dim tspan As New TimeSpan(CInt(Val(txtDays.Text)), CInt(Val(txtHours.Text)), CInt(Val(txtMinutes.Text)), CInt(Val(txtSeconds.Text)))
            ' Example: all four fields 0, or blank since Val gives 0, throws; 0 d 0 h 0 m 1 s is
            ' accepted.
            If tspan.Ticks <= 0 Then
                Throw New Exception("Alarm must be at least one second in the future")
            End If
            Alarm.EndTime = Now.Add(tspan)
            Try
                Alarm.Days = CInt(Val(txtDays.Text))
            Catch ex As Exception
                Alarm.Days = 0
            End Try
            Try
                Alarm.Hours = CInt(Val(txtHours.Text))
            Catch ex As Exception
                Alarm.Hours = 0
            End Try
            Try
                Alarm.Minutes = CInt(Val(txtMinutes.Text))
            Catch ex As Exception
                Alarm.Minutes = 0
            End Try
            Try
                Alarm.Seconds = CInt(Val(txtSeconds.Text))
            Catch ex As Exception
                Alarm.Seconds = 0
            End Try
        End If
        Alarm.ShowOnTop = chkShowOnTop.Checked

        Return Alarm
    End Function

    Private Sub AlarmToForm(ByRef cAlarm As clsAlarm)
        'If something has gone wrong, should stop the program from crashing just because of this
        If cAlarm Is Nothing Then Return

        ' A blank title is replaced in the editor only; the alarm object itself is unchanged.
        txtDesc.Text = cAlarm.Title
        If txtDesc.Text.Trim = "" Then txtDesc.Text = "New Alarm"
        txtDesc.Tag = cAlarm.ID
        chkAlarm.Checked = cAlarm.SoundAlarm
        chkRun.Checked = cAlarm.RunFile
        txtFileToRun.Text = cAlarm.FileToRun
        chkRepeat.Checked = cAlarm.Repeat
        If cAlarm.AtSpecificTime = True Then
            ' Checking an option raises its CheckedChanged, which calls UpdateType and swaps the
            ' visible frame.
            optSpecificTime.Checked = True
            txtAtHour.Text = cAlarm.SpecificTime.Hour
            txtAtMin.Text = cAlarm.SpecificTime.Minute
            txtAtSec.Text = cAlarm.SpecificTime.Second
        Else
            optCountdown.Checked = True
        End If
        ' A stopped countdown shows its configured length. A running alarm shows the time left
        ' instead, so saving from the editor starts from the remaining time.
        If cAlarm.Running = False Then
            If cAlarm.AtSpecificTime = False Then
                txtDays.Text = cAlarm.Days
                txtHours.Text = cAlarm.Hours
                txtMinutes.Text = cAlarm.Minutes
                txtSeconds.Text = cAlarm.Seconds
            Else
                ' A stopped clock-time alarm resets the countdown fields to zero.
                txtDays.Text = 0
                txtHours.Text = 0
                txtMinutes.Text = "00"
                txtSeconds.Text = "00"
            End If
        Else
            Dim tspan As TimeSpan = cAlarm.EndTime.Subtract(Now)
            txtDays.Text = tspan.Days
            txtHours.Text = tspan.Hours
            txtMinutes.Text = Format(tspan.Minutes, "00")
            txtSeconds.Text = Format(tspan.Seconds, "00")
        End If
        chkShowOnTop.Checked = cAlarm.ShowOnTop
        ' Selects this alarm's follow-on in the combo, if it has one.
        FillAlarmCombo(cAlarm.RunOtherID)
        If cAlarm.RunOtherID > 0 Then
            chkOtherTimer.Checked = True
        Else
            chkOtherTimer.Checked = False
        End If

    End Sub

    Private Sub FillAlarmCombo(Optional SelectedID As Integer = -1)
        cmbAllTimers.Items.Clear()
        cmbAllTimers.DisplayMember = "Title"
        For Each cAlarm As clsAlarm In cAlarms
            cmbAllTimers.Items.Add(cAlarm)
            ' SelectedID is compared with the alarm's ID after implicit conversion; the default -1
            ' selects nothing.
            If SelectedID = cAlarm.ID Then
                cmbAllTimers.SelectedItem = cAlarm
            End If

        Next
    End Sub

    Private Sub ListAlarms_DoubleClick(sender As Object, e As EventArgs) Handles ListAlarms.DoubleClick
    End Sub

    Private Sub ListAlarms_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListAlarms.SelectedIndexChanged
        ' FocusedItem is read, not the selection. Tag holds the alarm ID. No row has focus after
        ' the list is rebuilt.
        Dim tid As String = ListAlarms.FocusedItem?.Tag
        UpdateButtons()
        If (tid IsNot Nothing) Then
            ' Loads the focused alarm into the editor after the buttons are updated.
            AlarmToForm(cAlarms.Alarm(tid))
        End If
    End Sub

    Private Sub cmdDuplicate_Click(sender As Object, e As EventArgs) Handles cmdDuplicate.Click
        Dim Alarm As clsAlarm
        Dim TagID As String
        ' Each selected alarm is copied by loading it into the editor and reading it back, so
        ' FormToAlarm's checks apply and a running source yields its remaining time as the copy's
        ' length. The ID is blanked and the title prefixed, so "Tea" becomes "Copy of Tea". The
        ' file is saved once, after the loop.
        For Each lvi As ListViewItem In ListAlarms.SelectedItems
            TagID = lvi.Tag
            Alarm = cAlarms.Alarm(TagID)
            AlarmToForm(Alarm)
            Alarm = FormToAlarm()
            Alarm.ID = ""
            Alarm.Title = "Copy of " & Alarm.Title
            AddAlarm(Alarm, False)
        Next
        FillList()
        cAlarms.Save(AlarmsFile)
    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        Dim TagID As String
        'There could be more than one alarm selected
        If MsgBox("Are you sure you want to delete the selected event(s)?",
                  MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            For Each lvi As ListViewItem In ListAlarms.SelectedItems
                ' Tag holds the alarm ID set in FillList. Deletion is by ID; then the list is
                ' rebuilt once and the file saved.
                TagID = lvi.Tag
                cAlarms.Delete(TagID)
            Next
            FillList()
            cAlarms.Save(AlarmsFile)
        End If
    End Sub

    Private Sub TestAlarmVolumeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestAlarmVolumeToolStripMenuItem.Click
        cSounds.PlayWavData(My.Resources.Alarm)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Dim frmAbout As New frmAbout
        frmAbout.HideDonate()
        frmAbout.ShowDialog()
    End Sub

    Private Sub cmdStop_Click(sender As Object, e As EventArgs) Handles cmdStop.Click
        'Halt the currently selected alarm
        Dim Item As ListViewItem
        Dim Alarm As clsAlarm

        For Each Item In ListAlarms.SelectedItems
            Alarm = cAlarms.Alarm(Item.Name)
            ' Stopping keeps the alarm, and FillList moves it to the inactive group.
            If Alarm IsNot Nothing Then If Alarm.Running = True Then Alarm.Running = False
        Next

        FillList()
    End Sub

    Private Sub CheckForUpdateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckForUpdateToolStripMenuItem.Click
        Try
            ' The manual check disables the one-shot timer, so the silent check does not also run.
            TimerUpdate.Enabled = False
            'Loud check
            CheckForUpdate(False, False)
        Catch ex As Exception
            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
        End Try

    End Sub

    Private Sub NotifyIcon1_MouseClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseClick
        ' A single click shows the window but does not restore a minimized state, unlike
        ' mnuShow_Click.
        Me.Show()
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
    End Sub

    Private Sub cmdNew_Click(sender As Object, e As EventArgs) Handles cmdNew.Click
        Dim Alarm As New clsAlarm

        ' A fresh alarm clears the editor, and its empty title shows as "New Alarm". cmdSave
        ' always adds a new alarm from whatever the editor holds.
        AlarmToForm(Alarm)

    End Sub

    Private Function TimeOfDayToEndTime(TimeOfDay As TimeSpan) As DateTime
        'Change the timespan into a date
        If TimeOfDay <= Now.TimeOfDay Then 'Tomorrow
            '                       Day is Now +1 day
            TimeOfDayToEndTime = New DateTime((Now.Date.AddDays(1)).Year, (Now.Date.AddDays(1)).Month, (Now.Date.AddDays(1)).Day,
                                                    TimeOfDay.Hours, TimeOfDay.Minutes, TimeOfDay.Seconds)
        Else
            TimeOfDayToEndTime = New DateTime(Now.Year, Now.Month, Now.Day,
                                                    TimeOfDay.Hours, TimeOfDay.Minutes, TimeOfDay.Seconds)
        End If

    End Function

    Private Sub UpdateButtons()
        ' The four row actions are enabled only while at least one row is selected.
        If ListAlarms.SelectedItems.Count = 0 Then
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

    Private Sub cmdCustomMinutes_Click(sender As Object, e As EventArgs) Handles cmdCustomMinutes.Click
        Dim CustomMinutes As Integer

        Try

            'Run a custom minutes timer immediately

            CustomMinutes = Val(txtInstantMinutes.Text)
            ' Val reads the leading number, so "10 min" gives 10; zero or negative values show the
            ' prompt instead.
            If CustomMinutes > 0 Then
                StartInstant(CustomMinutes, 0)
            Else
                MsgBox("Please set the custom minutes value first")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub CheckForBetaUpdateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckForBetaUpdateToolStripMenuItem.Click
        CheckForUpdate(False, True)
    End Sub

    Private Sub ViewLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewLogToolStripMenuItem.Click
        ' Pending log actions are written out before the file is opened with its associated
        ' program.
        cLog.WriteActionsToLog(vbCrLf)
        cFile.RunFile(cLog.CurrentLogFilename)
    End Sub

    Private Sub SetWindowTitle()
        ' The title carries the current year and the registration state from the shared Registered
        ' flag.
        Me.Text = "yTimer (c) " & Format(Now, "yyyy") & " Fernhill Studio"
        If Registered Then
            Me.Text = Me.Text & " (Registered Version)"
        Else
            Me.Text = Me.Text & " (Unregistered Version)"
        End If
    End Sub

    Private Sub RegisterYTimer2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RegisterYTimer2ToolStripMenuItem.Click
        Dim frmReg As New frmReg("YTM2", ProgName)

        frmReg.ShowDialog()
        ' The registration state is re-read from settings after the dialog closes.
        CheckReg()
        If Registered Then
            cLog.AddAction("Registered to " & RegName)
        End If
    End Sub
    Private Sub CheckReg()
        ' Cleared first, so any failure below leaves the program marked unregistered; each failure
        ' is logged and the title is still refreshed.
        RegName = ""
        RegSerial = ""
        Registered = False

        Try
            RegName = cDecrypt.DecryptWithUnwrapW(cSettings.sGet("RegName", ""))
            RegSerial = cDecrypt.DecryptWithUnwrapW(cSettings.sGet("RegSer", ""))
        Catch ex As Exception
            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
        End Try
        Try
            If cReg.PassedReg("YTM2", RegName, RegSerial) Then
                Registered = True
            End If
        Catch ex As Exception
            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
        End Try

        SetWindowTitle()

    End Sub

    Private Sub SettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SettingsToolStripMenuItem.Click
        'No settings to define
    End Sub
End Class
