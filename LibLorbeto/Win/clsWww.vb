Imports LibLorbetoWin.Globals.modGlobals

Namespace Global.LibLorbetoWin
''' <summary>
''' Addresses on the product's web site. The base address is the setting UpdateServer, so a local
''' server can stand in for the site.
''' </summary>
Public Class clsWww
    Public Const DefaultServer As String = "http://www.lorbeto.com/"

    Public ReadOnly Property BaseAddress As String
        Get
            Dim Base As String = cSettings.sGet("UpdateServer", DefaultServer)
            If Not Base.EndsWith("/") Then Base &= "/"
            Return Base
        End Get
    End Property

    ''' <summary>
    ''' The text file holding the newest version, e.g. "yTimer2.txt" or "yTimer2Beta.txt".
    ''' </summary>
    Public Function GenVersionLink(ProgName As String, Beta As Boolean) As String
        Return BaseAddress & ProgName & If(Beta, "Beta", "") & ".txt"
    End Function

    ''' <summary>
    ''' The page describing the newest version, e.g. "yTimer2.html" or "yTimer2Beta.html".
    ''' </summary>
    Public Function GenDetailsLink(ProgName As String, Beta As Boolean) As String
        Return BaseAddress & ProgName & If(Beta, "Beta", "") & ".html"
    End Function

    Public Function VisitLorbetoCom(Page As String) As Boolean
        Return cFile.RunFile(BaseAddress & Page)
    End Function
End Class
End Namespace
