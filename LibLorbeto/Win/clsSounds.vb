Imports System.Media

Namespace Global.LibLorbetoWin
''' <summary>
''' Plays WAV sound without waiting for it to finish.
''' </summary>
Public Class clsSounds
    Public Sub PlayWav(Filename As String)
        Using Player As New SoundPlayer(Filename)
            Player.Play()
        End Using
    End Sub

    ''' <summary>
    ''' The stream is rewound first, so the same resource stream can be played again.
    ''' </summary>
    Public Sub PlayWavData(Data As IO.Stream)
        Data.Position = 0
        Using Player As New SoundPlayer(Data)
            Player.Play()
        End Using
    End Sub
End Class
End Namespace
