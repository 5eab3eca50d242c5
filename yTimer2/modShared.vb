''' <summary>
''' The program's shared state. DataPath and AlarmsFile are set by frmMain_Load; the registration
''' fields by frmMain.CheckReg.
''' </summary>
Module modShared
    Public cAlarms As New clsAlarms
    Public DataPath As String = ""
    Public AlarmsFile As String = ""
    Public Registered As Boolean = False
    Public RegName As String = ""
    Public RegSerial As String = ""
End Module
