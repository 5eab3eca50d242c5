Namespace Global.LibLorbetoWin
Public Class clsMath
    ''' <summary>
    ''' The remainder of A divided by B, e.g. 95 and 60 give 35.
    ''' </summary>
    Public Function Modulus(A As Integer, B As Integer) As Integer
        Return A Mod B
    End Function
End Class
End Namespace
