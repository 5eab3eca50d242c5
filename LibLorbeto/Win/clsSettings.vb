Imports System.IO
Imports LibLorbetoWin.Globals.modGlobals

Namespace Global.LibLorbetoWin
''' <summary>
''' Settings kept in memory and stored as a plain text file of Name=Value lines.
''' </summary>
Public Class clsSettings
    Private colSettings As New SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Replaces the settings held with those in the file. A missing file leaves none.
    ''' </summary>
    Public Function LoadSettings(Filename As String) As Boolean
        colSettings.Clear()
        If Not File.Exists(Filename) Then Return False
        For Each Line As String In File.ReadAllLines(Filename)
            Dim Pos As Integer = Line.IndexOf("="c)
            If Pos > 0 Then colSettings(Line.Substring(0, Pos).Trim) = Line.Substring(Pos + 1)
        Next Line
        Return True
    End Function

    Public Function SaveSettings(Filename As String) As Boolean
        Try
            File.WriteAllLines(Filename, colSettings.Select(Function(S) S.Key & "=" & S.Value))
            Return True
        Catch ex As Exception
            cLog.AddAction(ex, Reflection.MethodBase.GetCurrentMethod())
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored value in the type of Default (Boolean, Integer or String), or Default when
    ''' the name is missing or its value does not convert.
    ''' </summary>
    Public Function sGet(Name As String, [Default] As Object) As Object
        If Not colSettings.ContainsKey(Name) Then Return [Default]
        Try
            Return Convert.ChangeType(colSettings(Name), [Default].GetType, Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            Return [Default]
        End Try
    End Function

    Public Sub sSet(Name As String, Value As Object)
        colSettings(Name) = Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)
    End Sub
End Class
End Namespace
