''' <summary>
''' Holds the settings and run state of one alarm and converts them to and from a tagged text
''' fragment. Each value lives in a private field exposed through a plain get/set property with no
''' checks, so callers can store any value. CreateFromXML calls Clear and then fills every private
''' field from the tagged text, while DataAsXML writes the same set of fields back inside ALARM
''' tags. The two methods must use the same tag names, or a value written by one will not be read
''' back by the other. The public DelayedStart field is neither cleared nor written out, so it lives
''' only in memory.
''' </summary>
Public Class clsAlarm

    Private mvarID As String = ""
    Private mvarRunning As Boolean
    Private mvarPaused As Boolean
    Private mvarRunFile As Boolean
    Private mvarFileToRun As String = ""
    Private mvarSoundAlarm As Boolean
    Private mvarCustomAlarm As Boolean
    Private mvarAlarmFile As String = ""
    Private mvarTitle As String = ""
    Private mvarRepeat As Boolean = False
    Private mvarShowOnTop As Boolean = False
    ''' <summary>
    ''' Starts at -1, and Clear restores -1, so a new or cleared alarm carries -1 here rather than
    ''' zero.
    ''' </summary>
    Private mvarRunOtherID As Integer = -1
    Private mvarAtSpecificTime As Boolean = False
    ''' <summary>
    ''' Unlike EndTime, this is not reset by Clear, so after CreateFromXML it holds whatever the
    ''' SpecificTime tag yields.
    ''' </summary>
    Private mvarSpecificTime As Date
    Private mvarEndTime As Date
    ''' <summary>
    ''' Public field with no property. Clear does not reset it and DataAsXML does not write it, so
    ''' it does not survive a Save and Load through clsAlarms.
    ''' </summary>
    Public DelayedStart As Boolean
    ''' <summary>
    ''' The four duration parts start at zero and are stored separately. Nothing here checks their
    ''' range or combines them, so 90 minutes stays stored as 90.
    ''' </summary>
    Private mvarDays As Integer = 0
    Private mvarHours As Integer = 0
    Private mvarMinutes As Integer = 0
    Private mvarSeconds As Integer = 0


#Region "Public Methods"

    ''' <summary>
    ''' Resets the ID, run state, action flags, paths and title, and sets EndTime to OLE Automation
    ''' date zero. ShowOnTop, SpecificTime, DelayedStart and the four duration parts keep their
    ''' current values. The empty ID matters because clsAlarms.Add treats an empty ID as a request
    ''' for a new one.
    ''' </summary>
    Public Sub Clear()
        mvarID = ""
        mvarRunning = False
        mvarAtSpecificTime = False
        mvarPaused = False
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

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Key under which clsAlarms stores the alarm. Changing it after the alarm has been added does
    ''' not change the key of the existing collection entry.
    ''' </summary>
    Public Property ID() As String
        Get
            ' Assigning to the property name sets the getter's return value, the style used by
            ' every accessor in this class.
            ID = mvarID
        End Get
        Set(ByVal Value As String)
            mvarID = Value
        End Set
    End Property

    Public Property RunOtherID() As Integer
        Get
            RunOtherID = mvarRunOtherID
        End Get
        Set(ByVal Value As Integer)
            mvarRunOtherID = Value
        End Set
    End Property

    Public Property Running() As Boolean
        Get
            Running = mvarRunning
        End Get
        Set(ByVal Value As Boolean)
            mvarRunning = Value
        End Set
    End Property

    Public Property AtSpecificTime() As Boolean
        Get
            AtSpecificTime = mvarAtSpecificTime
        End Get
        Set(ByVal Value As Boolean)
            mvarAtSpecificTime = Value
        End Set
    End Property

    Public Property Paused() As Boolean
        Get
            Paused = mvarPaused
        End Get
        Set(ByVal Value As Boolean)
            mvarPaused = Value
        End Set
    End Property

    Public Property Repeat() As Boolean
        Get
            Repeat = mvarRepeat
        End Get
        Set(ByVal Value As Boolean)
            mvarRepeat = Value
        End Set
    End Property

    Public Property ShowOnTop() As Boolean
        Get
            ShowOnTop = mvarShowOnTop
        End Get
        Set(ByVal Value As Boolean)
            mvarShowOnTop = Value
        End Set
    End Property

    ''' <summary>
    ''' A new instance holds Date.MinValue here, while Clear sets OLE Automation date zero, so an
    ''' unset end time can have either of two different values.
    ''' </summary>
    Public Property EndTime() As Date
        Get
            EndTime = mvarEndTime
        End Get
        Set(ByVal Value As Date)
            mvarEndTime = Value
        End Set
    End Property

    Public Property SpecificTime() As Date
        Get
            SpecificTime = mvarSpecificTime
        End Get
        Set(ByVal Value As Date)
            mvarSpecificTime = Value
        End Set
    End Property

    Public Property RunFile() As Boolean
        Get
            RunFile = mvarRunFile
        End Get
        Set(ByVal Value As Boolean)
            mvarRunFile = Value
        End Set
    End Property

    Public Property FileToRun() As String
        Get
            FileToRun = mvarFileToRun
        End Get
        Set(ByVal Value As String)
            mvarFileToRun = Value
        End Set
    End Property

    Public Property SoundAlarm() As Boolean
        Get
            SoundAlarm = mvarSoundAlarm
        End Get
        Set(ByVal Value As Boolean)
            mvarSoundAlarm = Value
        End Set
    End Property

    Public Property CustomAlarm() As Boolean
        Get
            CustomAlarm = mvarCustomAlarm
        End Get
        Set(ByVal Value As Boolean)
            mvarCustomAlarm = Value
        End Set
    End Property

    Public Property AlarmFile() As String
        Get
            AlarmFile = mvarAlarmFile
        End Get
        Set(ByVal Value As String)
            mvarAlarmFile = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Title = mvarTitle
        End Get
        Set(ByVal Value As String)
            mvarTitle = Value
        End Set
    End Property

    Public Property Days() As Integer
        Get
            Days = mvarDays
        End Get
        Set(ByVal Value As Integer)
            mvarDays = Value
        End Set
    End Property

    Public Property Hours() As Integer
        Get
            Hours = mvarHours
        End Get
        Set(ByVal Value As Integer)
            mvarHours = Value
        End Set
    End Property

    Public Property Minutes() As Integer
        Get
            Minutes = mvarMinutes
        End Get
        Set(ByVal Value As Integer)
            mvarMinutes = Value
        End Set
    End Property

    Public Property Seconds() As Integer
        Get
            Seconds = mvarSeconds
        End Get
        Set(ByVal Value As Integer)
            mvarSeconds = Value
        End Set
    End Property

#End Region

#Region "Create from XML/Return XML"

    ''' <summary>
    ''' Rebuilds the alarm from one ALARM fragment in the form DataAsXML produces. Returns True only
    ''' when every extraction finishes without an exception.
    ''' </summary>
    Public Function CreateFromXML(ByVal XMLData As String) As Boolean

        Dim bReturn As Boolean = False

        ' Clear runs first so that fields it resets keep nothing from an earlier use of this
        ' instance. If an extraction throws, the fields read before the failure keep their new
        ' values and the others keep their cleared or earlier values.
        Clear()

        Try

            ' Each field is read through the shared cHtml helper using the same tag names that
            ' DataAsXML writes, which lets a value make the round trip.
            mvarID = SJVars.clsShared.cHtml.ExtractString(XMLData, "<ID>", "</ID>")
            mvarRunOtherID = SJVars.clsShared.cHtml.ExtractInt(XMLData, "RunOtherID")
            mvarEndTime = SJVars.clsShared.cHtml.ExtractDate(XMLData, "<EndTime>", "</EndTime>")
            mvarFileToRun = SJVars.clsShared.cHtml.ExtractString(XMLData, "<FileToRun>", "</FileToRun>")
            mvarRunning = SJVars.clsShared.cHtml.ExtractBool(XMLData, "<Running>", "</Running>")
            mvarSpecificTime = SJVars.clsShared.cHtml.ExtractDate(XMLData, "<SpecificTime>", "</SpecificTime>")
            mvarAtSpecificTime = SJVars.clsShared.cHtml.ExtractBool(XMLData, "<AtSpecificTime>", "</AtSpecificTime>")
            mvarPaused = SJVars.clsShared.cHtml.ExtractBool(XMLData, "<Paused>", "</Paused>")
            mvarRunFile = SJVars.clsShared.cHtml.ExtractBool(XMLData, "<RunFile>", "</RunFile>")
            mvarRepeat = SJVars.clsShared.cHtml.ExtractBool(XMLData, "<Repeat>", "</Repeat>")
            mvarShowOnTop = SJVars.clsShared.cHtml.ExtractBool(XMLData, "<ShowOnTop>", "</ShowOnTop>")
            mvarSoundAlarm = SJVars.clsShared.cHtml.ExtractBool(XMLData, "<SoundAlarm>", "</SoundAlarm>")
            mvarCustomAlarm = SJVars.clsShared.cHtml.ExtractBool(XMLData, "<CustomAlarm>", "</CustomAlarm>")
            mvarDays = SJVars.clsShared.cHtml.ExtractInt(XMLData, "<Days>", "</Days>")
            mvarHours = SJVars.clsShared.cHtml.ExtractInt(XMLData, "<Hours>", "</Hours>")
            mvarMinutes = SJVars.clsShared.cHtml.ExtractInt(XMLData, "<Minutes>", "</Minutes>")
            mvarSeconds = SJVars.clsShared.cHtml.ExtractInt(XMLData, "<Seconds>", "</Seconds>")
            mvarAlarmFile = SJVars.clsShared.cHtml.ExtractString(XMLData, "<AlarmFile>", "</AlarmFile>")
            mvarTitle = SJVars.clsShared.cHtml.ExtractString(XMLData, "<Title>", "</Title>")

            ' Reached only when no extraction threw. A False result therefore means the alarm is
            ' partly loaded and the error has already been logged.
            bReturn = True

        Catch ex As Exception
            ' The exception is logged together with this method's reflection info and is not
            ' rethrown, so callers learn of the failure only through the False result.
            SJVars.clsShared.cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
        End Try

        Return bReturn

    End Function

    ''' <summary>
    ''' Builds one ALARM fragment. The opening tag sits on a line indented by one tab, each field on
    ''' its own line indented by two tabs, and the closing tag has no line break after it.
    ''' </summary>
    Public Function DataAsXML() As String

        Dim sXML As String
        Dim sb As New System.Text.StringBuilder

        Try

            sb.AppendLine(vbTab & "<ALARM>")
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseString(mvarID, "<ID>", "</ID>")
            sb.AppendLine(sXML)
            ' CLng widens each Integer field to Long before encoding, and widening an Integer
            ' cannot overflow.
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseInt(CLng(mvarRunOtherID), "RunOtherID")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseBool(mvarRunning, "<Running>", "</Running>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseBool(mvarAtSpecificTime, "<AtSpecificTime>", "</AtSpecificTime>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseBool(mvarPaused, "<Paused>", "</Paused>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseDate(mvarEndTime, "<EndTime>", "</EndTime>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseDate(mvarSpecificTime, "<SpecificTime>", "</SpecificTime>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseBool(mvarRunFile, "<RunFile>", "</RunFile>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseBool(mvarShowOnTop, "<ShowOnTop>", "</ShowOnTop>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseString(mvarFileToRun, "<FileToRun>", "</FileToRun>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseBool(mvarSoundAlarm, "<SoundAlarm>", "</SoundAlarm>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseBool(mvarRepeat, "<Repeat>", "</Repeat>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseBool(mvarCustomAlarm, "<CustomAlarm>", "</CustomAlarm>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseString(mvarAlarmFile, "<AlarmFile>", "</AlarmFile>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseInt(CLng(mvarDays), "<Days>", "</Days>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseInt(CLng(mvarHours), "<Hours>", "</Hours>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseInt(CLng(mvarMinutes), "<Minutes>", "</Minutes>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseInt(CLng(mvarSeconds), "<Seconds>", "</Seconds>")
            sb.AppendLine(sXML)
            sXML = vbTab & vbTab & SJVars.clsShared.cHtml.EncloseString(mvarTitle, "<Title>", "</Title>")
            sb.AppendLine(sXML)
            ' Append rather than AppendLine leaves no line break after the closing tag, so in
            ' clsAlarms.Save the next fragment or the closing ALARMS tag continues on the same
            ' line.
            sb.Append(vbTab & "</ALARM>")

        Catch ex As Exception
            ' On an exception the error is logged and the partly built text is still returned, so
            ' the result can end before the closing ALARM tag.
            SJVars.clsShared.cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
        End Try

        Return sb.ToString

    End Function

#End Region

End Class
