Namespace Globals
''' <summary>
''' The one log, XML and file helper shared by every part. LibLorbetoWin.Globals hands out the same
''' objects.
''' </summary>
Public Module modGlobals
    Public cLog As New clsLog
    Public cXML As New clsXML
    Public cFile As New clsFile
End Module
End Namespace
