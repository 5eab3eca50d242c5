Imports yTimer2

''' <summary>
''' Starts yTimer2's main window as the program does, with its data folder in a fresh
''' application-data folder.
''' </summary>
Module Program
    ''' <summary>
    ''' Points the application-data folder somewhere new. With Ini given, the data folder is made
    ''' and yTimer2.ini written into it first. Returns the data folder.
    ''' </summary>
    Public Function NewDataFolder(Optional Ini As String = "ShownWarning=True") As String
        Dim Root As String = Path.Combine(Path.GetTempPath, "yt" & Guid.NewGuid.ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Root)
        Dim Data As String = Path.Combine(Root, "yTimer2")
        If Ini IsNot Nothing Then
            Directory.CreateDirectory(Data)
            File.WriteAllText(Path.Combine(Data, "yTimer2.ini"), Ini & vbLf)
        End If
        Return Data
    End Function

    Public Sub SaveAlarms(Data As String, ParamArray Alarms() As clsAlarm)
        Dim All As New clsAlarms
        For Each A In Alarms
            All.Add(A)
        Next A
        All.Save(Path.Combine(Data, "Alarms.xml"))
    End Sub

    Public Function StartMain() As frmMain
        Dim F As New frmMain
        F.Show()
        Pump(300)
        Return F
    End Function

    ''' <summary>
    ''' Stops the timers and closes every window the program left open, without ending the process.
    ''' </summary>
    Public Sub StopMain(F As frmMain)
        F.TimerClock.Stop()
        F.TimerSave.Stop()
        F.TimerUpdate.Stop()
        For Each Other In Application.OpenForms.OfType(Of Form).ToList
            If Other IsNot F Then Other.Dispose()
        Next Other
        F.Dispose()
        Pump(50)
    End Sub

    Public Function Rows(F As frmMain, Group As String) As String()
        Return F.ListAlarms.Items.Cast(Of ListViewItem).Where(Function(I) I.Group Is F.ListAlarms.Groups(Group)).Select(Function(I) I.SubItems(2).Text).ToArray
    End Function

    Public Function Titles() As String()
        Return modShared.cAlarms.Cast(Of clsAlarm).Select(Function(A) A.Title).ToArray
    End Function

    ''' <summary>
    ''' A private field of F, or of the class F derives from.
    ''' </summary>
    Public Function Field(F As Object, Name As String) As Object
        Dim T As Type = F.GetType
        Do While T.GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) Is Nothing
            T = T.BaseType
        Loop
        Return T.GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(F)
    End Function
End Module
