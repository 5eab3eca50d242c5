' STAND-IN for the cipher that hides the stored registration. The cipher is not rebuilt: every
' stored text reads back as empty.
Namespace Global.LibLorbetoWin
Public Class clsDecrypt
    Public Function DecryptWithUnwrapW(Data As String) As String
        Return ""
    End Function
End Class
End Namespace
