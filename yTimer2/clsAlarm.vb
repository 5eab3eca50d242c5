' Holds the settings and run state of one alarm and converts them to and from a tagged text
' fragment. The public properties read and write the private fields directly with no checks, so
' any value, including a negative duration, is stored as given. CreateFromXML resets the object
' with Clear and then fills each field from its tagged element, while DataAsXML writes the same
' fields as one ALARM element. clsAlarms relies on this pair: Save joins the DataAsXML output of
' every stored alarm inside an ALARMS element. Load splits that text at each closing ALARM tag and
' passes each piece that holds an opening ALARM tag to CreateFromXML.
Imports LibLorbetoWin.Globals.modGlobals

Public Class clsAlarm
    ''' <summary>
    ''' An empty ID makes clsAlarms.Add assign the lowest unused whole number, so with alarms "1"
    ''' and "3" stored a new alarm gets "2". A non-empty ID instead replaces whatever alarm is
    ''' already stored under that key.
    ''' </summary>
    Private mvarID As String = "" 'A string created by the colAlarms collection on adding.
    Private mvarRunning As Boolean 'True if running
    Private mvarPaused As Boolean 'True if paused
    Private mvarRunFile As Boolean 'True if alarm causes a file to run.
    Private mvarFileToRun As String = "" 'File or folder or Web address to run
    Private mvarSoundAlarm As Boolean 'True if alarm makes a noise.
    Private mvarCustomAlarm As Boolean 'True if the alarm makes the custom sound
    Private mvarAlarmFile As String = "" 'Obvious
    Private mvarTitle As String = "" 'Alarm title as given by user
    Private mvarRepeat As Boolean = False 'True if alarm repeats.
    Private mvarShowOnTop As Boolean = False 'True if yTimer pops up when this alarm runs.
    ''' <summary>
    ''' Kept as an Integer while ID is a String, and clsAlarms.Alarm takes a String key, so it has
    ''' to be turned into the matching numeric string to find the other alarm.
    ''' </summary>
    Private mvarRunOtherID As Integer = -1 'ID of another alarm to run when this one runs, -1 for no other alarm.
    Private mvarAtSpecificTime As Boolean = False 'True if alarm runs at a given time on a given day.
    Private mvarSpecificTime As Date 'Only relevant if mvarAtSpecificTime is true.
    Private mvarEndTime As Date 'Datetime this alarm is scheduled to end.
    ''' <summary>
    ''' Unlike the other state, this flag is public, is neither written by DataAsXML nor read by
    ''' CreateFromXML, and is not reset by Clear, so it exists only in memory.
    ''' </summary>
    Public DelayedStart As Boolean 'True if id's timer has been instantiated but the tick event has not yet been raised
    Private mvarDays As Integer = 0 'Duration of the timer
    Private mvarHours As Integer = 0 'Duration of the timer
    Private mvarMinutes As Integer = 0 'Duration of the timer
    Private mvarSeconds As Integer = 0 'Duration of the timer

    ''' <summary>
    ''' Returns the identity, run state and action fields to their declared defaults. ShowOnTop,
    ''' SpecificTime and the Days, Hours, Minutes and Seconds fields are not touched here, so they
    ''' keep whatever they held before.
    ''' </summary>
    Public Sub Clear()
        mvarID = ""
        mvarRunning = False
        mvarAtSpecificTime = False
        mvarPaused = False
        ' The OLE Automation base date, midnight on 30 December 1899, marks an empty end time
        ' here, while before the first Clear the field holds Date.MinValue.
        mvarEndTime = Date.FromOADate(0)
        mvarRunFile = False
        mvarFileToRun = ""
        mvarSoundAlarm = False
        mvarCustomAlarm = False
        mvarAlarmFile = ""
        mvarTitle = ""
        mvarRepeat = False
        mvarRunOtherID = -1
    End Sub

#Region "Public Properties"
    Public Property ID As String
        Get
            Return mvarID
        End Get
        Set(ByVal value As String)
            mvarID = value
        End Set
    End Property
    Public Property RunOtherID As Integer
        Get
            Return mvarRunOtherID
        End Get
        Set(ByVal value As Integer)
            mvarRunOtherID = value
        End Set
    End Property
    Public Property Running As Boolean
        Get
            Return mvarRunning
        End Get
        Set(ByVal value As Boolean)
            mvarRunning = value
        End Set
    End Property
    Public Property AtSpecificTime As Boolean
        Get
            Return mvarAtSpecificTime
        End Get
        Set(ByVal value As Boolean)
            mvarAtSpecificTime = value
        End Set
    End Property
    Public Property Paused As Boolean
        Get
            Return mvarPaused
        End Get
        Set(ByVal value As Boolean)
            mvarPaused = value
        End Set
    End Property
    Public Property Repeat As Boolean
        Get
            Return mvarRepeat
        End Get
        Set(ByVal value As Boolean)
            mvarRepeat = value
        End Set
    End Property
    Public Property ShowOnTop As Boolean
        Get
            Return mvarShowOnTop
        End Get
        Set(ByVal value As Boolean)
            mvarShowOnTop = value
        End Set
    End Property
    Public Property EndTime As Date
        Get
            Return mvarEndTime
        End Get
        Set(ByVal value As Date)
            mvarEndTime = value
        End Set
    End Property
    Public Property SpecificTime As Date
        Get
            Return mvarSpecificTime
        End Get
        Set(ByVal value As Date)
            mvarSpecificTime = value
        End Set
    End Property
    Public Property RunFile As Boolean
        Get
            Return mvarRunFile
        End Get
        Set(ByVal value As Boolean)
            mvarRunFile = value
        End Set
    End Property
    Public Property FileToRun As String
        Get
            Return mvarFileToRun
        End Get
        Set(ByVal value As String)
            mvarFileToRun = value
        End Set
    End Property
    Public Property SoundAlarm As Boolean
        Get
            Return mvarSoundAlarm
        End Get
        Set(ByVal value As Boolean)
            mvarSoundAlarm = value
        End Set
    End Property
    Public Property CustomAlarm As Boolean
        Get
            Return mvarCustomAlarm
        End Get
        Set(ByVal value As Boolean)
            mvarCustomAlarm = value
        End Set
    End Property
    Public Property AlarmFile As String
        Get
            Return mvarAlarmFile
        End Get
        Set(ByVal value As String)
            mvarAlarmFile = value
        End Set
    End Property
    Public Property Title As String
        Get
            Return mvarTitle
        End Get
        Set(ByVal value As String)
            mvarTitle = value
        End Set
    End Property
    Public Property Days As Integer
        Get
            Return mvarDays
        End Get
        Set(ByVal value As Integer)
            mvarDays = value
        End Set
    End Property
    Public Property Hours As Integer
        Get
            Return mvarHours
        End Get
        Set(ByVal value As Integer)
            mvarHours = value
        End Set
    End Property
    Public Property Minutes As Integer
        Get
            Return mvarMinutes
        End Get
        Set(ByVal value As Integer)
            mvarMinutes = value
        End Set
    End Property
    Public Property Seconds As Integer
        Get
            Return mvarSeconds
        End Get
        Set(ByVal value As Integer)
            mvarSeconds = value
        End Set
    End Property
#End Region

#Region "Persistence"
    ''' <summary>
    ''' Rebuilds this object from one ALARM fragment and returns True only if every field was read
    ''' without an exception. On failure the error is logged and False is returned. The object is
    ''' then left partly filled: fields read before the failing one hold loaded values, and the rest
    ''' keep what Clear gave them. clsAlarms.Load adds the alarm only on True.
    ''' </summary>
    Public Function CreateFromXML(ByVal XMLData As String) As Boolean
        Dim ReturnValue As Boolean = False
        ' Clearing first stops values from an earlier load from surviving when the same object is
        ' reused.
        Clear()
        Try
            mvarID = cXML.ExtractString(XMLData, "<ID>", "</ID>")
            ' RunOtherID is read and written with the name-only form of the cXML calls rather than
            ' the open and close tag pair used elsewhere, so both calls must stay in step if
            ' either changes.
            mvarRunOtherID = cXML.ExtractInt(XMLData, "RunOtherID")
            mvarEndTime = cXML.ExtractDate(XMLData, "<EndTime>", "</EndTime>")
            mvarFileToRun = cXML.ExtractString(XMLData, "<FileToRun>", "</FileToRun>")
            mvarRunning = cXML.ExtractBool(XMLData, "<Running>", "</Running>")
            mvarSpecificTime = cXML.ExtractDate(XMLData, "<SpecificTime>", "</SpecificTime>")
            mvarAtSpecificTime = cXML.ExtractBool(XMLData, "<AtSpecificTime>", "</AtSpecificTime>")
            mvarPaused = cXML.ExtractBool(XMLData, "<Paused>", "</Paused>")
            mvarRunFile = cXML.ExtractBool(XMLData, "<RunFile>", "</RunFile>")
            mvarRepeat = cXML.ExtractBool(XMLData, "<Repeat>", "</Repeat>")
            mvarShowOnTop = cXML.ExtractBool(XMLData, "<ShowOnTop>", "</ShowOnTop>")
            mvarSoundAlarm = cXML.ExtractBool(XMLData, "<SoundAlarm>", "</SoundAlarm>")
            mvarCustomAlarm = cXML.ExtractBool(XMLData, "<CustomAlarm>", "</CustomAlarm>")
            mvarDays = cXML.ExtractInt(XMLData, "<Days>", "</Days>")
            mvarHours = cXML.ExtractInt(XMLData, "<Hours>", "</Hours>")
            mvarMinutes = cXML.ExtractInt(XMLData, "<Minutes>", "</Minutes>")
            mvarSeconds = cXML.ExtractInt(XMLData, "<Seconds>", "</Seconds>")
            mvarAlarmFile = cXML.ExtractString(XMLData, "<AlarmFile>", "</AlarmFile>")
            mvarTitle = cXML.ExtractString(XMLData, "<Title>", "</Title>")
            ReturnValue = True
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Writes every field as a child of one ALARM element, with one tab before the element and two
    ''' before each child. The fields appear in a different order from the one CreateFromXML reads
    ''' them in. If an Enclose call throws, the error is logged and the text built so far is still
    ''' returned, without its closing ALARM tag.
    ''' </summary>
    Public Function DataAsXML() As String
        Dim XMLString As New System.Text.StringBuilder
        Try
            XMLString.AppendLine(vbTab & "<ALARM>")
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseString(mvarID, "<ID>", "</ID>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseInt(mvarRunOtherID, "RunOtherID"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseBool(mvarRunning, "<Running>", "</Running>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseBool(mvarAtSpecificTime, "<AtSpecificTime>", "</AtSpecificTime>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseBool(mvarPaused, "<Paused>", "</Paused>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseDate(mvarEndTime, "<EndTime>", "</EndTime>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseDate(mvarSpecificTime, "<SpecificTime>", "</SpecificTime>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseBool(mvarRunFile, "<RunFile>", "</RunFile>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseBool(mvarShowOnTop, "<ShowOnTop>", "</ShowOnTop>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseString(mvarFileToRun, "<FileToRun>", "</FileToRun>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseBool(mvarSoundAlarm, "<SoundAlarm>", "</SoundAlarm>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseBool(mvarRepeat, "<Repeat>", "</Repeat>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseBool(mvarCustomAlarm, "<CustomAlarm>", "</CustomAlarm>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseString(mvarAlarmFile, "<AlarmFile>", "</AlarmFile>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseInt(mvarDays, "<Days>", "</Days>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseInt(mvarHours, "<Hours>", "</Hours>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseInt(mvarMinutes, "<Minutes>", "</Minutes>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseInt(mvarSeconds, "<Seconds>", "</Seconds>"))
            XMLString.AppendLine(vbTab & vbTab & cXML.EncloseString(mvarTitle, "<Title>", "</Title>"))
            ' Append rather than AppendLine leaves no line break after the closing tag.
            ' clsAlarms.Save appends each fragment directly, so the next alarm's opening tag
            ' follows on the same line.
            XMLString.Append(vbTab & "</ALARM>")
        Catch ex As Exception
            Call cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
        Return XMLString.ToString
    End Function
#End Region

End Class
