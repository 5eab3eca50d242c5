Namespace Global.LibLorbetoWin
''' <summary>
''' Waits that keep the windows answering.
''' </summary>
Public Class clsDelay
    Public Sub Delay(Seconds As Double)
        Dim Until As Date = Now.AddSeconds(Seconds)

        Do While Now < Until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Public Sub DoEventsForced()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Blocks the calling thread; windows do not repaint meanwhile.
    ''' </summary>
    Public Sub Sleep(Milliseconds As Integer)
        Threading.Thread.Sleep(Milliseconds)
    End Sub
End Class
End Namespace
