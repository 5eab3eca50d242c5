Imports System.IO
Imports System.Reflection

''' <summary>
''' Collects timestamped actions and appends them to the log file. Plain actions wait until
''' WriteActionsToLog, or until an action is added with WriteNow True; errors are written at once.
''' </summary>
Public Class clsLog
    Private colPending As New List(Of String)
    Private mvarLogFilename As String = Path.Combine(App.App.Path, "Log.txt")

    Public ReadOnly Property CurrentLogFilename As String
        Get
            Return mvarLogFilename
        End Get
    End Property

    Public Sub OverrideLogFilename(Filename As String)
        mvarLogFilename = Filename
    End Sub

    Public Sub AddAction(Text As String)
        AddAction(Text, False)
    End Sub

    Public Sub AddAction(Text As String, WriteNow As Boolean)
        colPending.Add(Format(Now, "yyyy-MM-dd HH:mm:ss") & "  " & Text)
        If WriteNow Then WriteActionsToLog(vbCrLf)
    End Sub

    ''' <summary>
    ''' Example: "ERROR in clsThemeNew.SetTheme: Object reference not set to an instance of an object."
    ''' </summary>
    Public Sub AddAction(ex As Exception, Method As MethodBase)
        Dim Where As String = ""

        If Method IsNot Nothing Then Where = Method.DeclaringType.Name & "." & Method.Name
        AddAction("ERROR in " & Where & ": " & ex.Message, True)
    End Sub

    ''' <summary>
    ''' Appends each pending action followed by Separator. On failure the actions stay pending and
    ''' False is returned.
    ''' </summary>
    Public Function WriteActionsToLog(Separator As String) As Boolean
        Try
            File.AppendAllText(mvarLogFilename, String.Join(Separator, colPending) & Separator)
            colPending.Clear()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
