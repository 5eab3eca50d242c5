Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers for driving windows under a real (virtual) display: pumping messages and answering the
''' modal message boxes that the program opens.
''' </summary>
Module UI
    Public Sub Pump(Milliseconds As Integer)
        Dim Until As Date = Now.AddMilliseconds(Milliseconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop While Now < Until
    End Sub

    ''' <summary>
    ''' Runs Action while answering every message box it opens with the button Answer ("OK", "Yes",
    ''' "No"). Returns the texts of the boxes answered.
    ''' </summary>
    Public Function Answering(Answer As String, Action As Action) As List(Of String)
        Dim Texts As New List(Of String)
        Dim T As New Timer With {.Interval = 50}
        AddHandler T.Tick,
            Sub()
                For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
                    If F.GetType.Name = "MessageBoxForm" AndAlso F.Visible Then
                        Texts.Add(CStr(F.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)))
                        For Each B In F.Controls.OfType(Of Button)
                            If B.Text.Replace("&", "") = Answer Then B.PerformClick()
                        Next B
                    End If
                Next F
            End Sub
        T.Start()
        Try
            Action()
            Pump(100)
        Finally
            T.Stop()
            T.Dispose()
        End Try
        Return Texts
    End Function

    ''' <summary>
    ''' Runs Action while calling Handle once for each window of type T that it opens, modal ones
    ''' included.
    ''' </summary>
    Public Sub Handling(Of T As Form)(Handle As Action(Of T), Action As Action)
        Dim Seen As New List(Of Form)
        Dim Tmr As New Timer With {.Interval = 50}
        AddHandler Tmr.Tick,
            Sub()
                For Each F In Application.OpenForms.OfType(Of T).ToList
                    If F.Visible AndAlso Not Seen.Contains(F) Then
                        Seen.Add(F)
                        Handle(F)
                    End If
                Next F
            End Sub
        Tmr.Start()
        Try
            Action()
            Pump(100)
        Finally
            Tmr.Stop()
            Tmr.Dispose()
        End Try
    End Sub

    Private OpenerLog As String = Nothing

    ''' <summary>
    ''' What the program asked the desktop to open. A stand-in xdg-open, put first on PATH by the
    ''' first call, records it.
    ''' </summary>
    Public Function Opened() As String()
        If OpenerLog Is Nothing Then
            Dim Folder As String = Path.Combine(Path.GetTempPath, "opener" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(Folder)
            OpenerLog = Path.Combine(Folder, "opened.txt")
            File.WriteAllText(OpenerLog, "")
            File.WriteAllText(Path.Combine(Folder, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & OpenerLog & "'" & vbLf)
            Process.Start("chmod", "+x """ & Path.Combine(Folder, "xdg-open") & """").WaitForExit()
            Environment.SetEnvironmentVariable("PATH", Folder & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        End If
        Pump(300)
        Return File.ReadAllLines(OpenerLog)
    End Function
End Module
