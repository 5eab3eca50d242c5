Imports LibLorbetoWin.Globals.modGlobals

''' <summary>
''' Alarms keyed by their string ID. Enumeration follows the order in which they were added.
''' </summary>
Public Class clsAlarms
    Implements System.Collections.IEnumerable

    Private colAlarms As Collection

#Region "Supporting Code"
    Sub New()
        'Creates the collection when this class is created 
        colAlarms = New Collection
    End Sub

    Public Function Alarm(ByVal Key As String) As clsAlarm
        'Passes back the requested object, if it exists in the collection.
        If colAlarms.Contains(Key) Then
            Alarm = colAlarms(Key)
        Else
            Alarm = Nothing
        End If
    End Function

    Public Sub Clear()
        'Empties the collection
        colAlarms.Clear()
    End Sub

    Public Function Add(ByRef Alarm As clsAlarm) As Boolean
        'Add an object to the collection, keyed on the object's ID property,
        'which it gets on being added to the collection.
        If Alarm.ID = "" Then
            Alarm.ID = GetNewID()
        Else
            ' Collection.Add throws on a duplicate key, so any alarm stored under this ID is
            ' removed first. The replacing alarm then moves to the end of the order.
            Delete(Alarm.ID)
        End If
        colAlarms.Add(Alarm, Alarm.ID)
    End Function

    Public Function Delete(ByVal AlarmID As String) As Boolean
        If colAlarms.Contains(AlarmID) Then
            colAlarms.Remove(AlarmID)
        End If
    End Function

    Public Function Pause(ByVal AlarmID As String) As Boolean
    End Function

    Public Function Load(ByVal AlarmsFile As String) As Boolean
        ' Loading replaces the list rather than merging into it.
        Clear()
        Dim XMLData As String = ""
        cFile.ReadTextAuto(AlarmsFile, XMLData, True)
        Dim tmpAlarm As clsAlarm
        Dim AlarmArray(1) As String
        cXML.ExtractXMLArray(XMLData, "<ALARMS>", "</ALARMS>", "</ALARM>", AlarmArray)
        For Each XMLString As String In AlarmArray
            If XMLString.Contains("<ALARM>") Then
                tmpAlarm = New clsAlarm
                If tmpAlarm.CreateFromXML(XMLString) Then
                    ' When the file holds two alarms with the same ID, only the later one is kept.
                    Add(tmpAlarm)
                End If
            End If
        Next
    End Function

    Public Function Save(ByVal AlarmsFile As String) As Boolean
        Dim XMLString As New System.Text.StringBuilder
        XMLString.AppendLine(cXML.XMLHeaderV6)
        XMLString.AppendLine("<ALARMS>")
        For Each Alarm As clsAlarm In colAlarms
            XMLString.Append(Alarm.DataAsXML)
        Next
        XMLString.AppendLine("</ALARMS>")
        cFile.WriteTextFile(AlarmsFile, XMLString.ToString, True)
    End Function

    Private Function GetNewID() As String
        'Newly added objects are assigned the lowest whole number
        'not already used as an ID.
        Dim NewID As Integer = 1
        Do Until Not colAlarms.Contains(NewID)
            NewID += 1
        Loop
        ' With IDs "1", "2" and "4" stored, this returns "3". The Integer is converted to a String
        ' both for the Contains lookup and on return.
        Return NewID
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return colAlarms.GetEnumerator
    End Function
#End Region

End Class
