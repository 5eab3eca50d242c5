Imports System.IO
Imports LibLorbetoWin.Globals.modGlobals

Namespace Global.LibLorbetoWin
''' <summary>
''' Settings that involve the desktop: where the settings live and where a window stands.
''' </summary>
Public Class clsSettingsW
    ''' <summary>
    ''' A program with its settings file beside it runs portable from its own folder; otherwise its
    ''' data goes in a folder named after the program in the user's application-data folder.
    ''' </summary>
    Public Function AutoSettingsFolder(IniName As String) As String
        If File.Exists(Path.Combine(LibLorbeto.App.App.Path, IniName)) Then Return LibLorbeto.App.App.Path
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Path.GetFileNameWithoutExtension(IniName))
    End Function

    ''' <summary>
    ''' Puts the window where StoreWindowSettings left it. WithSize False restores the place only. A
    ''' window with nothing stored is left as it is.
    ''' </summary>
    Public Sub ReadWindowSettings(Name As String, F As Form, WithSize As Boolean)
        If cSettings.sGet(Name & "Width", 0) <= 0 Then Return
        F.StartPosition = FormStartPosition.Manual
        F.Location = New Point(cSettings.sGet(Name & "Left", F.Left), cSettings.sGet(Name & "Top", F.Top))
        If WithSize Then F.Size = New Size(cSettings.sGet(Name & "Width", F.Width), cSettings.sGet(Name & "Height", F.Height))
    End Sub

    ''' <summary>
    ''' A minimised or maximised window stores its normal place and size.
    ''' </summary>
    Public Sub StoreWindowSettings(Name As String, F As Form)
        Dim R As Rectangle = If(F.WindowState = FormWindowState.Normal, F.Bounds, F.RestoreBounds)

        cSettings.sSet(Name & "Left", R.Left)
        cSettings.sSet(Name & "Top", R.Top)
        cSettings.sSet(Name & "Width", R.Width)
        cSettings.sSet(Name & "Height", R.Height)
    End Sub
End Class
End Namespace
