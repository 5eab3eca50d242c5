Imports System.IO
Imports System.Text
Imports LibLorbeto.Globals.modGlobals

''' <summary>
''' File helpers. The read and write methods throw on failure unless their summary says otherwise.
''' </summary>
Public Class clsFile
    Public Function ReadAsciiForcedF(Filename As String) As String
        Return File.ReadAllText(Filename, Encoding.ASCII)
    End Function

    ''' <summary>
    ''' Characters outside ASCII are written as "?".
    ''' </summary>
    Public Function WriteAsciiForced(Filename As String, Data As String) As Boolean
        File.WriteAllText(Filename, Data, Encoding.ASCII)
        Return True
    End Function

    ''' <summary>
    ''' A missing file gives empty Data and False, without an exception. DetectEncoding honours a
    ''' byte order mark; without one the text is read as UTF-8.
    ''' </summary>
    Public Function ReadTextAuto(Filename As String, ByRef Data As String, DetectEncoding As Boolean) As Boolean
        Data = ""
        If Not File.Exists(Filename) Then Return False
        Using SR As New StreamReader(Filename, Encoding.UTF8, DetectEncoding)
            Data = SR.ReadToEnd
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Writes UTF-8 text. Overwrite False appends to an existing file.
    ''' </summary>
    Public Function WriteTextFile(Filename As String, Data As String, Overwrite As Boolean) As Boolean
        If Overwrite Then
            File.WriteAllText(Filename, Data, Encoding.UTF8)
        Else
            File.AppendAllText(Filename, Data, Encoding.UTF8)
        End If
        Return True
    End Function

    Public Sub MkMissingDir(Folder As String)
        If Not Directory.Exists(Folder) Then Directory.CreateDirectory(Folder)
    End Sub

    Public Function FileExists(Filename As String) As Boolean
        Return File.Exists(Filename)
    End Function

    ''' <summary>
    ''' Opens a file, folder or web address with the desktop's handler. A failure is logged and
    ''' gives False. On Unix the handler is xdg-open, asked directly, since Mono's shell execute
    ''' does not reach it.
    ''' </summary>
    Public Function RunFile(Filename As String) As Boolean
        Try
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Process.Start("xdg-open", """" & Filename & """")
            Else
                Process.Start(New ProcessStartInfo(Filename) With {.UseShellExecute = True})
            End If
            Return True
        Catch ex As Exception
            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
            Return False
        End Try
    End Function
End Class
