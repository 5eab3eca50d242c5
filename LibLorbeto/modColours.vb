Namespace cColours
Public Module modColours
    ''' <summary>
    ''' Amount is a percentage: 20 leaves each of red, green and blue at 80% of its value. Alpha is
    ''' kept.
    ''' </summary>
    Public Function Darken(Colour As Color, Amount As Integer) As Color
        Dim Factor As Double = (100 - Amount) / 100

        Return Color.FromArgb(Colour.A, CInt(Colour.R * Factor), CInt(Colour.G * Factor), CInt(Colour.B * Factor))
    End Function
End Module
End Namespace
