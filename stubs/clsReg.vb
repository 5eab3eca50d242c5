' STAND-IN for the product's licence check. The real check is not rebuilt: every name and serial
' is refused, so the program always runs unregistered.
Namespace Global.LibLorbetoWin
Public Class clsReg
    Public Function PassedReg(ProgramCode As String, RegName As String, RegSerial As String) As Boolean
        Return False
    End Function
End Class
End Namespace
