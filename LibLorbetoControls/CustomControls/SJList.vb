Namespace CustomControls
''' <summary>
''' A list box that draws its own rows, so the selected row can take the theme's colours: one pair
''' while the list has focus and another while it does not. The header colours are kept for
''' themes and repaint the list like the others.
''' </summary>
Public Class SJList
    Inherits ListBox

    ''' <summary>
    ''' The first pair colours the selected row while the list has focus and the second pair while
    ''' it does not. All of them start from system colours, so an unthemed list looks like a
    ''' standard one.
    ''' </summary>
    Private mvarHighlightBG As Color = SystemColors.Highlight
    Private mvarHighlightFG As Color = SystemColors.HighlightText
    Private mvarUnfocusedRowBG As Color = SystemColors.InactiveCaption
    Private mvarUnfocusedRowFG As Color = SystemColors.InactiveCaptionText
    Private mvarListHeaderBG As Color = SystemColors.ButtonFace
    Private mvarListHeaderFG As Color = SystemColors.ControlText

    Public Sub New()
        ' OwnerDrawFixed gives every row the same height and makes the list raise OnDrawItem for
        ' each row. Without it the override below never runs and none of the colour properties has
        ' any effect.
        DrawMode = DrawMode.OwnerDrawFixed
    End Sub

    Public Property HighlightBG As Color
        Get
            Return mvarHighlightBG
        End Get
        Set(value As Color)
            ' Invalidate makes the new colour show at once instead of at the next repaint. Every
            ' setter in this class does the same.
            mvarHighlightBG = value
            Invalidate()
        End Set
    End Property

    Public Property HighlightFG As Color
        Get
            Return mvarHighlightFG
        End Get
        Set(value As Color)
            mvarHighlightFG = value
            Invalidate()
        End Set
    End Property

    Public Property UnfocusedRowBG As Color
        Get
            Return mvarUnfocusedRowBG
        End Get
        Set(value As Color)
            mvarUnfocusedRowBG = value
            Invalidate()
        End Set
    End Property

    Public Property UnfocusedRowFG As Color
        Get
            Return mvarUnfocusedRowFG
        End Get
        Set(value As Color)
            mvarUnfocusedRowFG = value
            Invalidate()
        End Set
    End Property

    Public Property ListHeaderBG As Color
        Get
            Return mvarListHeaderBG
        End Get
        Set(value As Color)
            mvarListHeaderBG = value
            Invalidate()
        End Set
    End Property

    Public Property ListHeaderFG As Color
        Get
            Return mvarListHeaderFG
        End Get
        Set(value As Color)
            mvarListHeaderFG = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        ' Index is -1 when there is no row to draw, as in an empty list, and Items(-1) would
        ' throw.
        If e.Index < 0 Then Return
        Dim BG As Color = BackColor
        Dim FG As Color = ForeColor

        ' State is a set of flags, so Selected can arrive together with Focus and others. The
        ' Selected bit is masked out rather than compared with the whole value.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            ' Focus is read at draw time, which is why the focus overrides below must repaint the
            ' list.
            BG = If(Focused, mvarHighlightBG, mvarUnfocusedRowBG)
            FG = If(Focused, mvarHighlightFG, mvarUnfocusedRowFG)
        End If
        Using B As New SolidBrush(BG)
            ' The whole row is filled before the text is drawn, so no colour from an earlier
            ' selection is left behind.
            e.Graphics.FillRectangle(B, e.Bounds)
        End Using
        ' GetItemText applies DisplayMember and formatting, so each row reads as it would in a
        ' standard ListBox.
        TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), Font, e.Bounds, FG, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
    End Sub

    ''' <summary>
    ''' The selected row changes colour with focus.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        Invalidate()
    End Sub
End Class
End Namespace
