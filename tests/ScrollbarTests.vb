Imports System.Reflection
Imports LibLorbetoControls.CustomControls

''' <summary>
''' SJScrollbar on a shown form, pressed where the pointer really is, as the control reads it.
''' </summary>
Public Class ScrollbarTests
    ''' <summary>
    ''' Calls a protected Control event method by name through reflection, so the bar handles the
    ''' event as if the window had raised it. Invoke on a virtual method still runs the bar's
    ''' override.
    ''' </summary>
    Private Shared Sub Raise(C As Control, Method As String, Args As EventArgs)
        GetType(Control).GetMethod(Method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C, {Args})
    End Sub

    ''' <summary>
    ''' Puts the pointer at (X, Y) in the bar and presses the left button there.
    ''' </summary>
    Private Shared Sub Press(Bar As SJScrollbar, X As Integer, Y As Integer)
        ' The system cursor is moved to the same point that the event carries, so the position the
        ' bar reads agrees with the event's X and Y. The 50 ms pump lets the move be processed
        ' before the press.
        Cursor.Position = Bar.PointToScreen(New Point(X, Y))
        Pump(50)
        Raise(Bar, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0))
    End Sub

    ''' <summary>
    ''' The coordinates are zero because only the button-up matters. The tests use it to end a
    ''' repeat or a drag that Press started.
    ''' </summary>
    Private Shared Sub Release(Bar As SJScrollbar)
        Raise(Bar, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    ''' <summary>
    ''' The bar is 240 px along its scrolling axis and keeps its default thickness across it, which
    ''' later tests read as 17. The form is placed at a fixed spot and shown, and pumped for 200 ms,
    ''' so PointToScreen and painting work on real windows.
    ''' </summary>
    Private Shared Function ShowBar(F As Form, Orientation As Orientation) As SJScrollbar
        Dim Bar As New SJScrollbar With {.Orientation = Orientation, .Location = New Point(10, 10)}
        If Orientation = Orientation.Vertical Then Bar.Height = 240 Else Bar.Width = 240
        F.StartPosition = FormStartPosition.Manual
        F.Location = New Point(50, 50)
        F.ClientSize = New Size(300, 300)
        F.Controls.Add(New TextBox With {.Location = New Point(100, 100)})
        F.Controls.Add(Bar)
        F.Show()
        Pump(200)
        Return Bar
    End Function

    ''' <summary>
    ''' Starts at Value 0 with the bar's default range and step sizes.
    ''' </summary>
    <Fact>
    Public Sub ArrowsAndChannelMoveTheValue()
        Using F As New Form
            Dim Bar As SJScrollbar = ShowBar(F, Orientation.Vertical)
            Dim Events As New List(Of String)
            AddHandler Bar.ValueChanged, Sub() Events.Add("ValueChanged " & Bar.Value)
            AddHandler Bar.Scroll, Sub() Events.Add("Scroll " & Bar.Value)

            Press(Bar, 8, 5)                   ' up arrow, already at the top
            Release(Bar)
            Assert.Equal(0, Bar.Value)
            Press(Bar, 8, Bar.Height - 5)      ' down arrow
            Release(Bar)
            Assert.Equal(1, Bar.Value)
            ' Only the down-arrow press raised events, ValueChanged before Scroll and once each.
            ' The press at the top raised nothing because the value did not change.
            Assert.Equal({"ValueChanged 1", "Scroll 1"}, Events.ToArray)
            Press(Bar, 8, Bar.Height - 30)     ' channel below the thumb
            Release(Bar)
            ' A channel press pages rather than steps. Going from 1 to 11 and back to 1 means a
            ' page of 10 with these defaults.
            Assert.Equal(11, Bar.Value)
            Press(Bar, 8, 20)                  ' channel above the thumb
            Release(Bar)
            Assert.Equal(1, Bar.Value)
        End Using
    End Sub

    <Fact>
    Public Sub PressingTheThumbNearItsEndDoesNotPage()
        ' Both orientations are tried because X and Y swap roles. 8 is across the bar, inside its
        ' 17 px thickness.
        For Each Way In {Orientation.Vertical, Orientation.Horizontal}
            Using F As New Form
                Dim Bar As SJScrollbar = ShowBar(F, Way)
                ' At Value 0 the 56 px thumb runs from 17 to 73, so 67 is on it.
                If Way = Orientation.Vertical Then Press(Bar, 8, 67) Else Press(Bar, 67, 8)
                Release(Bar)
                ' Value 0 shows the press was taken as a grab of the thumb, not as a page into the
                ' channel.
                Assert.Equal(0, Bar.Value)
            End Using
        Next Way
    End Sub

    <Fact>
    Public Sub HoldingRepeatsUntilReleaseAndAManualRepeatOutlivesFocus()
        Using F As New Form
            Dim Bar As SJScrollbar = ShowBar(F, Orientation.Vertical)

            Press(Bar, 8, Bar.Height - 5)
            ' Holding for 400 ms lets the repeat fire several times. The count depends on timer
            ' timing, so only a range is checked.
            Pump(400)
            Release(Bar)
            Dim Held As Integer = Bar.Value
            Assert.InRange(Held, 2, 90)
            ' No further change after the release shows that the repeat stopped with it.
            Pump(200)
            Assert.Equal(Held, Bar.Value)

            ' A repeat from a press stops when focus leaves ...
            Press(Bar, 8, Bar.Height - 5)
            ' The button is still held here, so only the focus loss can have stopped this repeat.
            Raise(Bar, "OnLostFocus", EventArgs.Empty)
            Dim Stopped As Integer = Bar.Value
            Pump(300)
            Assert.Equal(Stopped, Bar.Value)
            Release(Bar)

            ' ... one started by the parent does not, and runs until StopRepeatTimer.
            Bar.StartRepeatTimer(ArrowDirection.Up, 1, True)
            Raise(Bar, "OnLostFocus", EventArgs.Empty)
            Pump(300)
            Bar.StopRepeatTimer()
            Dim Manual As Integer = Bar.Value
            ' An upward repeat lowers the value. A result below Stopped shows that the manual
            ' repeat kept running through the focus loss.
            Assert.True(Manual < Stopped)
            ' After StopRepeatTimer the value stays fixed.
            Pump(200)
            Assert.Equal(Manual, Bar.Value)
        End Using
    End Sub

    <Fact>
    Public Sub DraggingTheThumbMovesTheValue()
        Using F As New Form
            Dim Bar As SJScrollbar = ShowBar(F, Orientation.Horizontal)

            ' The grab is 10 px into the thumb, so a move of 84 px should shift the thumb by 84
            ' px, keeping the offset rather than jumping to the pointer.
            Press(Bar, 17 + 10, 8)             ' on the thumb, 10 px in
            Raise(Bar, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 17 + 10 + 84, 8, 0))
            Release(Bar)
            ' Track 240 - 34 + 1 = 207, thumb 56: a pixel range of 151, so 84 px is 84 / 151 of 91.
            Assert.Equal(CInt(CSng(84) / 151 * 91), Bar.Value)
            ' A move with no button pressed after the release must not drag, so the value is
            ' unchanged.
            Raise(Bar, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 200, 8, 0))
            Assert.Equal(CInt(CSng(84) / 151 * 91), Bar.Value)
        End Using
    End Sub

    <Fact>
    Public Sub ValueIsClampedToMinimumAndTheLastPage()
        ' This bar is never shown, so the clamping below works without a form or handle.
        Dim Bar As New SJScrollbar With {.Minimum = 5, .Maximum = 200, .LargeChange = 20, .SmallChange = 2}

        Bar.Value = 0
        Assert.Equal(5, Bar.Value)
        Bar.Value = 500
        ' Here the last page puts the value at 182, since 200 - (20 - 2) = 182.
        Assert.Equal(200 - (20 - 2), Bar.Value)

        Using F As New Form
            ' The unshown bar is replaced by a shown one. Minimum is set before Value so that 5 is
            ' accepted.
            Bar = ShowBar(F, Orientation.Vertical)
            Bar.Minimum = 5
            Bar.Value = 5
            Press(Bar, 8, 5)                   ' up arrow, already at Minimum
            Release(Bar)
            ' The up arrow stops at Minimum 5, not at zero.
            Assert.Equal(5, Bar.Value)
        End Using
    End Sub

    <Fact>
    Public Sub OrientationKeysColourAndPainting()
        Using F As New Form
            Dim Bar As SJScrollbar = ShowBar(F, Orientation.Vertical)
            Dim Keys As New List(Of Keys)
            AddHandler Bar.KeyDownCustom, Sub(K) Keys.Add(K)

            Assert.Equal(17, Bar.Width)
            For Each K In {Windows.Forms.Keys.PageUp, Windows.Forms.Keys.PageDown, Windows.Forms.Keys.Home, Windows.Forms.Keys.End,
                           Windows.Forms.Keys.Up, Windows.Forms.Keys.Down, Windows.Forms.Keys.A, Windows.Forms.Keys.Left Or Windows.Forms.Keys.Shift}
                Raise(Bar, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(K))
            Next K
            ' Only A is dropped. The navigation keys, and Left with Shift held, are passed on
            ' through KeyDownCustom in the order they arrived.
            Assert.Equal({Windows.Forms.Keys.PageUp, Windows.Forms.Keys.PageDown, Windows.Forms.Keys.Home, Windows.Forms.Keys.End,
                          Windows.Forms.Keys.Up, Windows.Forms.Keys.Down, Windows.Forms.Keys.Left Or Windows.Forms.Keys.Shift}, Keys.ToArray)

            ' At Value 0 the thumb ends at 73 and the down arrow starts at 223, so (8, 200) lies
            ' in the channel.
            Dim Before As Color = Snapshot(Bar).GetPixel(8, 200)
            Bar.SetBarBG(Color.Red)
            Dim Painted As Bitmap = Snapshot(Bar)
            Assert.NotEqual(Before, Painted.GetPixel(8, 200))
            ' Red above green shows that the new background reached the channel, not merely that
            ' the pixel changed.
            Assert.True(Painted.GetPixel(8, 200).R > Painted.GetPixel(8, 200).G)

            ' Changing orientation swaps the thickness. The minimum width then fits two 17 px
            ' arrows and the 56 px thumb.
            Bar.Orientation = Orientation.Horizontal
            Bar.Width = 240
            Assert.Equal(17, Bar.Height)
            Assert.Equal(17 + 17 + 56, Bar.MinimumSize.Width)
            Painted = Snapshot(Bar)
            Assert.True(Painted.GetPixel(200, 8).R > Painted.GetPixel(200, 8).G)
            ' (5, 8) is on the left arrow, which paints differently from the red channel.
            Assert.NotEqual(Painted.GetPixel(200, 8), Painted.GetPixel(5, 8))
        End Using
    End Sub

    ''' <summary>
    ''' DrawToBitmap renders the control into an off-screen bitmap, so pixels are read without
    ''' capturing the screen.
    ''' </summary>
    Private Shared Function Snapshot(C As Control) As Bitmap
        Dim B As New Bitmap(C.Width, C.Height)
        C.DrawToBitmap(B, New Rectangle(0, 0, C.Width, C.Height))
        Return B
    End Function
End Class
