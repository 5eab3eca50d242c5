Imports System.Text
Imports LibLorbeto.Globals.modGlobals

Namespace XMLClasses
''' <summary>
''' Named values kept as text and written as one &lt;Fields&gt; block, which CreateFromXML finds
''' again inside a larger XML document.
''' </summary>
Public Class clsFields
    Public Const OpenTag As String = "<Fields>"
    Public Const CloseTag As String = "</Fields>"

    Private colFields As New Dictionary(Of String, String)

    Public ReadOnly Property Count As Integer
        Get
            Return colFields.Count
        End Get
    End Property

    ''' <summary>
    ''' A name that was never set reads as 0.
    ''' </summary>
    Public Property Int(Name As String) As Integer
        Get
            If colFields.ContainsKey(Name) Then Return CInt(colFields(Name))
            Return 0
        End Get
        Set(value As Integer)
            colFields(Name) = CStr(value)
        End Set
    End Property

    Public Sub Clear()
        colFields.Clear()
    End Sub

    Public Function DataAsXML() As String
        Dim SB As New StringBuilder()

        SB.AppendLine(OpenTag)
        For Each F In colFields
            SB.AppendLine("<Field>" & cXML.Enclose(F.Key, "Name") & cXML.Enclose(F.Value, "Value") & "</Field>")
        Next F
        SB.Append(CloseTag)

        Return SB.ToString
    End Function

    ''' <summary>
    ''' Reads the first &lt;Fields&gt; block in XML. With ClearFirst False, the fields read are added
    ''' to those already held. XML without the block adds nothing.
    ''' </summary>
    Public Function CreateFromXML(XML As String, ClearFirst As Boolean) As Boolean
        Dim Pieces() As String = Nothing

        If ClearFirst Then Clear()
        cXML.ExtractXMLArray(XML, OpenTag, CloseTag, "</Field>", Pieces)
        For Each Piece As String In Pieces
            If Piece.Contains("<Field>") Then
                colFields(cXML.Extract(Piece, "Name")) = cXML.Extract(Piece, "Value")
            End If
        Next Piece

        Return True
    End Function
End Class
End Namespace
