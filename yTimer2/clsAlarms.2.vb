''' <summary>
''' Keeps alarms in a Visual Basic Collection keyed by ID and enumerates them in insertion order.
''' Load clears the list and rebuilds it from the file's ALARM fragments through
''' clsAlarm.CreateFromXML and Add. Save wraps every alarm's DataAsXML output in ALARMS tags and
''' writes the result to the file.
''' </summary>
Public Class clsAlarms
    Implements IEnumerable

    Private colAlarms As New Collection

#Region "Public Methods"

    Public Function Alarm(ByVal Key As String) As clsAlarm

        ' Returns Nothing for an unknown key instead of letting the Collection throw.
        If colAlarms.Contains(Key) = True Then
            Alarm = CType(colAlarms(Key), clsAlarm)
        Else
            Alarm = Nothing
        End If

    End Function

    Public Sub Clear()
        colAlarms.Clear()
    End Sub

    Public Function Add(ByRef Alarm As clsAlarm) As Boolean

        ' An empty ID gets a new one. Otherwise any alarm with the same ID is removed first, which
        ' avoids a duplicate-key error and moves the alarm to the end of the order.
        If Alarm.ID = "" Then
            Alarm.ID = GetNewID()
        Else
            Delete(Alarm.ID)
        End If

        Call colAlarms.Add(Alarm, Alarm.ID)

    End Function

    Public Function Delete(ByVal AlarmID As String) As Boolean

        If colAlarms.Contains(AlarmID) Then colAlarms.Remove(AlarmID)

    End Function

    Public Function Pause(ByVal AlarmID As String) As Boolean

    End Function

#End Region

#Region "Create From/Save to XML"

    Public Function Load(ByVal AlarmsFile As String) As Boolean

        Clear()

        Dim X As clsAlarm
        Dim sXML As String = ""
        SJVars.clsShared.cFile.ReadTextAuto(AlarmsFile, sXML, True)

        'sXML should be the whole file (not encoded)
        Dim arrAlarms(1) As String
        SJVars.clsShared.cHtml.ExtractXMLArray(sXML, "<ALARMS>", "</ALARMS>", "</ALARM>", arrAlarms)

        For Each sData As String In arrAlarms

            ' Pieces without an ALARM tag and alarms that fail to parse are skipped. When several
            ' alarms share an ID, Add keeps the last one read.
            If sData.Contains("<ALARM>") = True Then
                X = New clsAlarm()
                If X.CreateFromXML(sData) = True Then
                    Add(X)
                End If
            End If

        Next

    End Function

    Public Function Save(ByVal AlarmsFile As String) As Boolean

        Dim A As clsAlarm
        Dim sb As New System.Text.StringBuilder

        sb.AppendLine(SJVars.clsShared.cHtml.XMLHeader)

        sb.AppendLine("<ALARMS>")

        For Each A In colAlarms
            sb.Append(A.DataAsXML())
        Next

        sb.AppendLine("</ALARMS>")

        SJVars.clsShared.cFile.WriteTextFile(AlarmsFile, sb.ToString(), True)

    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Counts up from 1 until it finds an unused key, so with keys 1, 2 and 4 the result is 3.
    ''' </summary>
    Private Function GetNewID() As String

        Dim i As Integer = 1

        Do While colAlarms.Contains(CStr(i))
            i = i + 1
        Loop

        GetNewID = CStr(i)

    End Function

#End Region

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = colAlarms.GetEnumerator
    End Function

End Class
