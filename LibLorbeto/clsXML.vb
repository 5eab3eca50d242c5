Imports System.Globalization
Imports System.Text

''' <summary>
''' Builds and reads simple XML elements as text. Values are escaped on the way in and unescaped on
''' the way out, so any text round-trips. Dates are written in a fixed, culture-independent form to
''' the second.
''' </summary>
Public Class clsXML
    Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"

    Public ReadOnly Property XMLHeaderV6 As String
        Get
            Return "<?xml version=""1.0"" encoding=""utf-8""?>"
        End Get
    End Property

    Public Function Escape(Value As String) As String
        Dim SB As New StringBuilder(Value)
        SB.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&apos;")
        Return SB.ToString
    End Function

    ''' <summary>
    ''' &amp;amp; is replaced last, so an escaped "&amp;lt;" comes back as "&amp;lt;" and not "&lt;".
    ''' </summary>
    Public Function Unescape(Value As String) As String
        Dim SB As New StringBuilder(Value)
        SB.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", """").Replace("&apos;", "'").Replace("&amp;", "&")
        Return SB.ToString
    End Function

#Region "Writing"
    Public Function Enclose(Value As String, Name As String) As String
        Return EncloseString(Value, "<" & Name & ">", "</" & Name & ">")
    End Function

    Public Function EncloseString(Value As String, OpenTag As String, CloseTag As String) As String
        Return OpenTag & Escape(If(Value, "")) & CloseTag
    End Function

    Public Function EncloseBool(Value As Boolean, OpenTag As String, CloseTag As String) As String
        Return OpenTag & If(Value, "True", "False") & CloseTag
    End Function

    Public Function EncloseDate(Value As Date, OpenTag As String, CloseTag As String) As String
        Return OpenTag & Value.ToString(DateFormat, CultureInfo.InvariantCulture) & CloseTag
    End Function

    Public Function EncloseInt(Value As Integer, OpenTag As String, CloseTag As String) As String
        Return OpenTag & Value.ToString(CultureInfo.InvariantCulture) & CloseTag
    End Function

    Public Function EncloseInt(Value As Integer, Name As String) As String
        Return EncloseInt(Value, "<" & Name & ">", "</" & Name & ">")
    End Function

    ''' <summary>
    ''' Known and system colours are written by name, so they come back as the same named colour.
    ''' Any other colour is written as its ARGB number.
    ''' </summary>
    Public Function EncloseColour(Colour As Color, Name As String) As String
        If Colour.IsNamedColor Then
            Return Enclose(Colour.Name, Name)
        Else
            Return Enclose(Colour.ToArgb.ToString(CultureInfo.InvariantCulture), Name)
        End If
    End Function
#End Region

#Region "Reading"
    Public Function ContainsTag(XML As String, Name As String) As Boolean
        Return XML.Contains("<" & Name & ">") AndAlso XML.Contains("</" & Name & ">")
    End Function

    ''' <summary>
    ''' Returns the raw text between the first OpenTag and the CloseTag after it, or "" when either
    ''' is missing.
    ''' </summary>
    Public Function ExtractRaw(XML As String, OpenTag As String, CloseTag As String) As String
        Dim Start As Integer = XML.IndexOf(OpenTag, StringComparison.Ordinal)
        If Start < 0 Then Return ""
        Start += OpenTag.Length
        Dim Finish As Integer = XML.IndexOf(CloseTag, Start, StringComparison.Ordinal)
        If Finish < 0 Then Return ""
        Return XML.Substring(Start, Finish - Start)
    End Function

    Public Function Extract(XML As String, Name As String) As String
        Return ExtractString(XML, "<" & Name & ">", "</" & Name & ">")
    End Function

    Public Function ExtractString(XML As String, OpenTag As String, CloseTag As String) As String
        Return Unescape(ExtractRaw(XML, OpenTag, CloseTag))
    End Function

    ''' <summary>
    ''' A missing element reads as False.
    ''' </summary>
    Public Function ExtractBool(XML As String, OpenTag As String, CloseTag As String) As Boolean
        Return ExtractRaw(XML, OpenTag, CloseTag).Trim.Equals("True", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' A missing element reads as Date's default value. A malformed date throws.
    ''' </summary>
    Public Function ExtractDate(XML As String, OpenTag As String, CloseTag As String) As Date
        Dim Raw As String = ExtractRaw(XML, OpenTag, CloseTag).Trim
        If Raw = "" Then Return Nothing
        Return Date.ParseExact(Raw, DateFormat, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' A missing element reads as 0. A malformed number throws.
    ''' </summary>
    Public Function ExtractInt(XML As String, OpenTag As String, CloseTag As String) As Integer
        Dim Raw As String = ExtractRaw(XML, OpenTag, CloseTag).Trim
        If Raw = "" Then Return 0
        Return Integer.Parse(Raw, CultureInfo.InvariantCulture)
    End Function

    Public Function ExtractInt(XML As String, Name As String) As Integer
        Return ExtractInt(XML, "<" & Name & ">", "</" & Name & ">")
    End Function

    Public Function ExtractColour(XML As String, Name As String) As Color
        Dim Raw As String = Extract(XML, Name).Trim
        Dim Argb As Integer

        If Integer.TryParse(Raw, NumberStyles.Integer, CultureInfo.InvariantCulture, Argb) Then
            Return Color.FromArgb(Argb)
        Else
            Return Color.FromName(Raw)
        End If
    End Function

    ''' <summary>
    ''' Fills Array with the pieces of text between OpenTag and CloseTag, split at Separator. The
    ''' separator itself is dropped, so "&lt;A&gt;x&lt;/B&gt;y&lt;/B&gt;&lt;/A&gt;" split at "&lt;/B&gt;" gives
    ''' "x", "y" and "". Missing outer tags give one empty piece.
    ''' </summary>
    Public Sub ExtractXMLArray(XML As String, OpenTag As String, CloseTag As String, Separator As String, ByRef Array() As String)
        Array = ExtractRaw(XML, OpenTag, CloseTag).Split(New String() {Separator}, StringSplitOptions.None)
    End Sub
#End Region
End Class
