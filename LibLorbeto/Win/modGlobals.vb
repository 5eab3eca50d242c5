Namespace Global.LibLorbetoWin.Globals
''' <summary>
''' The Windows-side helpers. cLog, cXML and cFile are the very objects of LibLorbeto.Globals, so
''' both parts write one log.
''' </summary>
Public Module modGlobals
    Public cLog As LibLorbeto.clsLog = LibLorbeto.Globals.modGlobals.cLog
    Public cXML As LibLorbeto.clsXML = LibLorbeto.Globals.modGlobals.cXML
    Public cFile As LibLorbeto.clsFile = LibLorbeto.Globals.modGlobals.cFile
    Public cSettings As New clsSettings
    Public cSettingsW As New clsSettingsW
    Public cSounds As New clsSounds
    Public cMath As New clsMath
    Public cDelay As New clsDelay
    Public cDecrypt As New clsDecrypt
    Public cReg As New clsReg
End Module
End Namespace
