Namespace App
Public Module App
    ''' <summary>
    ''' The running program's folder, without a trailing separator.
    ''' </summary>
    Public ReadOnly Property Path As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar)
        End Get
    End Property
End Module
End Namespace
