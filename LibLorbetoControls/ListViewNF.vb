''' <summary>
''' A ListView that paints off-screen, so it does not flicker while rows change.
''' </summary>
Public Class ListViewNF
    Inherits ListView

    Public Sub New()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub
End Class
