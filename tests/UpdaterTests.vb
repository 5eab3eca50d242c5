Imports LibLorbetoWin
Imports yTimer2
Imports yTimer2.modShared

''' <summary>
''' The update check, the Help menu, registration and settings, run through frmMain. The update
''' server is a folder reached by file:// addresses through the same setting, UpdateServer.
''' </summary>
Public Class UpdaterTests
    ''' <summary>
    ''' Lays out a folder as the update server. It holds a one-line version file for each channel
    ''' and an installer whose text is checked after download. The trailing slash in the file URI
    ''' lets names be appended directly, as in Server &amp; "yTimer2.html".
    ''' </summary>
    Private Function NewServer(Version As String, BetaVersion As String) As String
        Dim Folder As String = Path.Combine(Path.GetTempPath, "server" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "yTimer2.txt"), Version & vbLf)
        File.WriteAllText(Path.Combine(Folder, "yTimer2Beta.txt"), BetaVersion & vbLf)
        File.WriteAllText(Path.Combine(Folder, "yTimer2Upd.exe"), "installer")
        Return New Uri(Folder & "/").AbsoluteUri
    End Function

    <Fact>
    Public Sub MenuChecksOfferANewerVersionAndSayWhenThereIsNone()
        ' The regular version is newer than the running program, so it is offered. The beta
        ' version is older, so the beta check reports the latest version.
        Dim Server As String = NewServer("999.0.0.0", "0.0.0.1")
        Dim Data As String = NewDataFolder("ShownWarning=True" & vbLf & "UpdateServer=" & Server)
        Dim F As frmMain = StartMain()
        Try
            F.CheckForUpdateToolStripMenuItem.PerformClick()
            Dim Updater As frmUpdater = Field(F, "_Updater")
            Assert.True(Updater.Visible)
            Assert.Contains("999.0.0.0 is available", Updater.lblInfo.Text)
            Assert.Equal(Server & "yTimer2.html", Updater.lnkDetails.Text)
            ' EndsWith is used because the text before the version number comes from the updater.
            Assert.EndsWith(" 999.0.0.0 is available. Click here for details.", F.tssStatus.Text)

            ' Download saves the installer into the data folder and raises InstallFile. That event
            ' sets RunOnExit, which TryAndExit launches on quit.
            Updater.cmdDownload.PerformClick()
            Assert.Equal("installer", File.ReadAllText(Path.Combine(Data, "yTimer2Upd.exe")))
            Assert.Equal(Path.Combine(Data, "yTimer2Upd.exe"), Field(F, "RunOnExit"))

            ' The beta check shows one message box, which Answering clicks and records.
            Dim Said = Answering("OK", Sub() F.CheckForBetaUpdateToolStripMenuItem.PerformClick())
            Assert.Single(Said)
            Assert.StartsWith("You have the latest version of ", Said(0))
            Assert.StartsWith("You have the latest version of ", F.tssStatus.Text)

            ' Pointing the setting at a server that cannot be reached makes the check fail. The
            ' failure shows no box, sets the status text and writes the error to Log.txt.
            Globals.modGlobals.cSettings.sSet("UpdateServer", "http://127.0.0.1:9/")
            Assert.Empty(Answering("OK", Sub() F.CheckForUpdateToolStripMenuItem.PerformClick()))
            Assert.Equal("Could not check for updates.", F.tssStatus.Text)
            Assert.Contains("ERROR in frmUpdater.CheckForUpdate", File.ReadAllText(Path.Combine(Data, "Log.txt")))
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub SilentCheckRunsOnceADayAndTheStatusOpensTheWindow()
        Dim Data As String = NewDataFolder("ShownWarning=True" & vbLf & "UpdateServer=" & NewServer("999.0.0.0", "0.0.0.1"))
        Dim F As frmMain = StartMain()
        Try
            Dim Updater As frmUpdater = Field(F, "_Updater")
            ' A short TimerUpdate interval makes the automatic check run within the pump.
            F.TimerUpdate.Interval = 100
            Pump(500)
            Assert.EndsWith(" 999.0.0.0 is available. Click here for details.", F.tssStatus.Text)
            ' The silent check updates only the status and keeps the window hidden. It stores
            ' today's date as the last check.
            Assert.False(Updater.Visible)
            Assert.Contains("UpdateLastCheck=" & Format(Today, "yyyy-MM-dd"), File.ReadAllText(Path.Combine(Data, "yTimer2.ini")))

            F.tssStatus.Text = ""
            ' Restarting the timer on the same day leaves the status empty, so no second check
            ' ran.
            F.TimerUpdate.Start()
            Pump(500)
            Assert.Equal("", F.tssStatus.Text)

            F.tssStatus.PerformClick()
            Assert.True(Updater.Visible)
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub HomepageAndAboutWithoutDonate()
        Dim Server As String = NewServer("1.0", "1.0")
        NewDataFolder("ShownWarning=True" & vbLf & "UpdateServer=" & Server)
        ' Calling Opened before StartMain puts the recording xdg-open first on PATH, so the
        ' homepage launch reaches it.
        Opened()
        Dim F As frmMain = StartMain()
        Try
            F.HomepageToolStripMenuItem.PerformClick()
            ' The homepage is built from the configured server, not from a fixed site.
            Assert.Contains(Server & "yTimer2.html", Opened)

            Dim Name As String = "", Version As String = "", Donate As Boolean = True
            ' About is shown with ShowDialog, so Handling reads and closes it from a timer while
            ' PerformClick is still waiting.
            Handling(Of frmAbout)(Sub(A)
                                      Name = A.lblName.Text
                                      Version = A.lblVersion.Text
                                      Donate = A.lnkDonate.Visible
                                      A.Close()
                                  End Sub, Sub() F.AboutToolStripMenuItem.PerformClick())
            Assert.Equal("yTimer2", Name)
            Assert.Equal("Version " & GetType(frmMain).Assembly.GetName.Version.ToString, Version)
            Assert.False(Donate)
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub RegistrationRefusesAnySerial()
        NewDataFolder()
        Dim F As frmMain = StartMain()
        Try
            Dim StayedOpen As Boolean
            ' The first OK has a name but no serial, and the second has a serial that does not
            ' match. Each shows a message and leaves the dialog open.
            Dim Said = Answering("OK", Sub() Handling(Of frmReg)(Sub(R)
                                                                      R.txtName.Text = "Ann Smith"
                                                                      R.cmdOK.PerformClick()
                                                                      R.txtSerial.Text = "YTM2-1234-5678"
                                                                      R.cmdOK.PerformClick()
                                                                      StayedOpen = R.Visible
                                                                      R.Close()
                                                                  End Sub, Sub() F.RegisterYTimer2ToolStripMenuItem.PerformClick()))
            Assert.Equal({"Please enter both your name and your serial.", "The serial is not valid for this name."}, Said.ToArray)
            Assert.True(StayedOpen)
            ' Registered is the shared flag that CheckReg recomputes after the dialog closes, and
            ' the title follows it.
            Assert.False(Registered)
            Assert.EndsWith("(Unregistered Version)", F.Text)
        Finally
            StopMain(F)
        End Try
    End Sub

    <Fact>
    Public Sub WindowCustomSecondsAndNoticeComeBackAfterARestart()
        ' With no settings, starting shows exactly one message box. The second start below shows
        ' none.
        NewDataFolder(Nothing)
        Dim F As frmMain = Nothing
        Assert.Single(Answering("OK", Sub() F = StartMain()))
        Try
            F.Location = New Point(120, 80)
            F.Size = New Size(700, 640)
            ' cmd5m starts a timer so that TimerClock is running, and SaveTimer_Tick saves only
            ' while it is.
            F.cmd5m.PerformClick()
            F.txtInstantSeconds.Text = "321"
            ' FormClosing cancels a user close and only hides the window, so the shortened
            ' TimerSave still ticks and stores the custom seconds.
            F.Close()
            F.TimerSave.Interval = 100
            Pump(400)
        Finally
            StopMain(F)
        End Try

        Assert.Empty(Answering("OK", Sub() F = StartMain()))
        Try
            ' Position, size and custom seconds all come back on the second start.
            Assert.Equal(New Point(120, 80), F.Location)
            Assert.Equal(New Size(700, 640), F.Size)
            Assert.Equal("321", F.txtInstantSeconds.Text)
        Finally
            StopMain(F)
        End Try
    End Sub
End Class
