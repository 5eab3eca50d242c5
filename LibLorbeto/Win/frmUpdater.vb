Imports System.Net
Imports LibLorbetoWin.Globals.modGlobals

Namespace Global.LibLorbetoWin
''' <summary>
''' Checks a version text on the web against the running version, and offers a newer one for
''' download. The window is hidden, not closed, so one updater serves every check.
''' </summary>
Public Class frmUpdater
    Inherits Form

    ''' <summary>
    ''' Raised with text such as the product name and "2.1" whether or not SuppressForm hides the
    ''' window.
    ''' </summary>
    Public Event NewVersionAvailable(Version As String)
    Public Event Status(Message As String)
    ''' <summary>
    ''' Raised only after the file is saved. Running the installer is left to the handler.
    ''' </summary>
    Public Event InstallFile(SaveToFolder As String, UpdateFilename As String)
    Public Event Finished()

    Public lblInfo As New Label
    Public WithEvents lnkDetails As New LinkLabel
    Public WithEvents cmdDownload As New Button
    Private pnlLayout As New FlowLayoutPanel
    ''' <summary>
    ''' CheckForUpdate sets the download fields only when it finds a newer version, and
    ''' cmdDownload_Click reads them. A download therefore needs such a check first.
    ''' </summary>
    Private mvarSettingsFile As String
    Private mvarAutoCheck As Boolean
    Private mvarDownloadLink As String = ""
    Private mvarUpdateFilename As String = ""
    Private mvarSaveToFolder As String = ""

    ''' <summary>
    ''' With no choice stored yet, the opposite of AutoCheck is stored as UpdateNoAutoCheck and the
    ''' settings file is written, so the user finds the choice there.
    ''' </summary>
    Public Sub New(SettingsFile As String, AutoCheck As Boolean)
        mvarSettingsFile = SettingsFile
        mvarAutoCheck = AutoCheck
        ' The default "" makes sGet return a String, so a stored "True" or "False" reads back as
        ' text and any value counts as a stored choice.
        If cSettings.sGet("UpdateNoAutoCheck", "") = "" Then
            cSettings.sSet("UpdateNoAutoCheck", Not AutoCheck)
            cSettings.SaveSettings(SettingsFile)
        End If
        Text = "Update"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink

        lblInfo.AutoSize = True
        lnkDetails.AutoSize = True
        cmdDownload.Text = "Download"
        cmdDownload.AutoSize = True
        pnlLayout.FlowDirection = FlowDirection.TopDown
        pnlLayout.AutoSize = True
        pnlLayout.Padding = New Padding(12)
        pnlLayout.Controls.AddRange(New Control() {lblInfo, lnkDetails, cmdDownload})
        Controls.Add(pnlLayout)
    End Sub

    Public ReadOnly Property NoAutoCheck As Boolean
        Get
            ' The Boolean default converts the stored "True" or "False". A value that does not
            ' convert falls back to the opposite of AutoCheck.
            Return cSettings.sGet("UpdateNoAutoCheck", Not mvarAutoCheck)
        End Get
    End Property

    ''' <summary>
    ''' True until a check has been made today.
    ''' </summary>
    Public ReadOnly Property DoCheckNow As Boolean
        Get
            Return cSettings.sGet("UpdateLastCheck", "") <> Format(Today, "yyyy-MM-dd")
        End Get
    End Property

    ''' <summary>
    ''' The installer UpdateFilename is fetched from the folder that holds VersionLink. SuppressForm
    ''' True reports by events only.
    ''' </summary>
    Public Sub CheckForUpdate(SuppressForm As Boolean, VersionLink As String, DetailsLink As String, UpdateFilename As String,
                              SaveToFolder As String, CurrentVersion As String, ProductName As String)
        Dim Latest As String

        Try
            Using W As New WebClient
                ' Trim drops the line break that usually ends the version text.
                Latest = W.DownloadString(VersionLink).Trim
            End Using
            ' A malformed version text throws and is caught below. Comparison is by numeric parts,
            ' so "2.10" is newer than "2.9".
            If New Version(Latest) > New Version(CurrentVersion) Then
                ' Resolves UpdateFilename against the folder of VersionLink. A link ending in
                ' /dir/yTimer2.txt with Setup.exe gives /dir/Setup.exe.
                mvarDownloadLink = New Uri(New Uri(VersionLink), UpdateFilename).ToString
                mvarUpdateFilename = UpdateFilename
                mvarSaveToFolder = SaveToFolder
                RaiseEvent NewVersionAvailable(ProductName & " " & Latest)
                If Not SuppressForm Then
                    lblInfo.Text = ProductName & " " & Latest & " is available. You have version " & CurrentVersion & "."
                    lnkDetails.Text = DetailsLink
                    ' Enabled again because an earlier successful download turned the button off.
                    cmdDownload.Enabled = True
                    ' Show is not modal, so the check returns at once. Activate brings the window
                    ' forward if it was already open.
                    Show()
                    Activate()
                End If
            Else
                RaiseEvent Status("You have the latest version of " & ProductName & ".")
                If Not SuppressForm Then MsgBox("You have the latest version of " & ProductName & " (" & CurrentVersion & ").", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            ' A failed check is logged and reported by event only; no message box appears even
            ' when the form is not suppressed.
            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
            RaiseEvent Status("Could not check for updates.")
        End Try

        ' Today is recorded after failures too, so DoCheckNow stays False until tomorrow whatever
        ' the outcome.
        cSettings.sSet("UpdateLastCheck", Format(Today, "yyyy-MM-dd"))
        cSettings.SaveSettings(mvarSettingsFile)
        RaiseEvent Finished()
    End Sub

    Private Sub cmdDownload_Click(sender As Object, e As EventArgs) Handles cmdDownload.Click
        Try
            Using W As New WebClient
                ' DownloadFile blocks until the whole file is saved, and the window does not
                ' answer meanwhile.
                W.DownloadFile(mvarDownloadLink, IO.Path.Combine(mvarSaveToFolder, mvarUpdateFilename))
            End Using
            ' Disabling the button stops a second download of the same file.
            cmdDownload.Enabled = False
            lblInfo.Text = "Downloaded. The update will run when you quit."
            RaiseEvent InstallFile(mvarSaveToFolder, mvarUpdateFilename)
        Catch ex As Exception
            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
            lblInfo.Text = "The download failed."
        End Try
    End Sub

    Private Sub lnkDetails_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkDetails.LinkClicked
        ' The link's text is the DetailsLink that CheckForUpdate put there, and that is what gets
        ' opened.
        cFile.RunFile(lnkDetails.Text)
    End Sub

    Private Sub frmUpdater_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close by the user becomes a hide. Closing from code or at shutdown goes ahead,
        ' and then the updater cannot be shown again.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub
End Class
End Namespace
