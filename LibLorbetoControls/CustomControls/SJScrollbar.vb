' Draws a skinnable vertical or horizontal scrollbar from arrow and thumb images, and keeps an
' integer Value in step with the thumb's pixel offset. SetThumbTop and SetThumbLeft turn a value
' into an offset, while MoveThumbUD and MoveThumbLR turn a dragged offset back into a value.
' Presses are hit-tested against the arrows, the thumb and the channel on either side of it. Arrow
' and channel presses step through PerformChange and then a repeat timer that runs until the mouse
' is released or a step stops changing the value. Value, the thumb offset fields and the timer's
' direction and amount are the state these paths share.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Design

Namespace CustomControls
<Designer(GetType(ScrollbarControlDesigner))>
Public Class SJScrollbar
    Inherits UserControl

    ''' <summary>
    ''' When True, DebugPrint assembles a text of the thumb and range measurements during a vertical
    ''' drag; when False it does nothing.
    ''' </summary>
    Private DebugOutput As Boolean = False
    ''' <summary>
    ''' Shadows the inherited KeyUp so the control exposes its own event; CustomScrollbar_KeyUp
    ''' re-raises every base KeyUp through it with the same sender and arguments.
    ''' </summary>
    Public Shadows Event KeyUp(sender As Object, e As KeyEventArgs)
    Public Delegate Sub KeyDownCustomEventHandler(Keycode As Keys)
    ''' <summary>
    ''' Raised from PreviewKeyDown for the paging, Home/End and arrow keys, carrying the full
    ''' KeyData (key plus modifiers) so a parent can do the scrolling itself.
    ''' </summary>
    Public Event KeyDownCustom As KeyDownCustomEventHandler

    ''' <summary>
    ''' Delay in milliseconds before the first repeat step while an arrow or the channel is held;
    ''' the tick handler switches to the shorter SubsequentRepeatInterval after each step that moves
    ''' the value.
    ''' </summary>
    Private Const FirstRepeatInterval = 120
    Private Const SubsequentRepeatInterval = 40
    ''' <summary>
    ''' True while the repeat timer was started through the public StartRepeatTimer with ManualStart
    ''' set; LostFocus leaves such a timer running, whereas MouseUp stops any timer.
    ''' </summary>
    Private ParentStartedTimer As Boolean = False

    ''' <summary>
    ''' Lower bound in pixels for the thumb length along the track; GetThumbHeight and GetThumbWidth
    ''' apply it after the upper clamp to the track length, so a track shorter than 56 still gets a
    ''' 56-pixel thumb.
    ''' </summary>
    Const MinThumbHeight = 56
    Const MinThumbWidth = 56
    Private DefaultChannelColor As Color = SystemColors.ControlLight
    ''' <summary>
    ''' Semi-transparent overlay brush painted across the control at the end of OnPaint;
    ''' SetupBrushTint disposes and replaces it whenever the channel colour is applied through
    ''' SetBarBG or the constructor.
    ''' </summary>
    Private ThumbBrush As SolidBrush = New SolidBrush(Color.Empty)

    ' local variable(s) to hold property value(s)
    Private mvarOrientation As Orientation = Orientation.Vertical
    Protected mvarChannelColor As Color = Color.Empty
    Protected mvarUpArrowImage As Image = Nothing
    Protected mvarDownArrowImage As Image = Nothing
    Protected mvarRightArrowImage As Image = Nothing
    Protected mvarLeftArrowImage As Image = Nothing
    Protected mvarThumbTopImage As Image = Nothing
    Protected mvarThumbLeftImage As Image = Nothing
    Protected mvarThumbBottomImage As Image = Nothing
    Protected mvarThumbRightImage As Image = Nothing
    Protected mvarThumbTopSpanImage As Image = Nothing
    Protected mvarThumbBottomSpanImage As Image = Nothing
    Protected mvarThumbLeftSpanImage As Image = Nothing
    Protected mvarThumbRightSpanImage As Image = Nothing
    Protected mvarThumbMiddleImageLR As Image = Nothing
    Protected mvarThumbMiddleImageUD As Image = Nothing
    ''' <summary>
    ''' With the defaults the real range is 100 - (10 - 1) = 91, which is the largest Value that the
    ''' setter, PerformChange and thumb dragging will produce.
    ''' </summary>
    Protected mvarLargeChange As Integer = 10
    Protected mvarSmallChange As Integer = 1
    Protected mvarMinimum As Integer = 0
    Protected mvarMaximum As Integer = 100
    Private UserMin As Integer = mvarMinimum
    Private UserMax As Integer = mvarMaximum
    Protected mvarValue As Integer = 0
    ''' <summary>
    ''' Distance in pixels from the thumb's leading edge to where the mouse pressed it, so dragging
    ''' keeps the same spot of the thumb under the cursor.
    ''' </summary>
    Dim mvarClickPoint As Integer
    ''' <summary>
    ''' Thumb offset in pixels measured from the start of the track, just past the up (or left)
    ''' arrow image, not from the control edge.
    ''' </summary>
    Protected mvarThumbTop As Integer = 0
    Protected mvarThumbLeft As Integer = 0
    Protected mvarAutoSize As Boolean = False

    ''' <summary>
    ''' Set when a press lands inside the thumb and cleared on MouseUp; MouseMove only drags while
    ''' it is set.
    ''' </summary>
    Dim mvarThumbHeld As Boolean = False

    ''' <summary>
    ''' Set on each MouseMove while the thumb is held, cleared by MouseUp and LostFocus.
    ''' </summary>
    Dim mvarThumbDragging As Boolean = False
    ''' <summary>
    ''' Both events are raised together, ValueChanged first, by PerformChange when a step moves the
    ''' value and by MouseMove on every move while the thumb is held; setting Value directly raises
    ''' neither.
    ''' </summary>
    Event Scroll As EventHandler
    Event ValueChanged As EventHandler

    ''' <summary>
    '''  Orientate the scrollbar, horizontal or vertical
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Behavior"), Description("Orientation")>
    Public Property Orientation As Orientation
        Get
            Return mvarOrientation
        End Get
        Set(ByVal value As Orientation)
            ' Only an actual change reapplies the minimum size and the pinned cross dimension, so
            ' assigning the same orientation does not resize the control.
            If mvarOrientation <> value Then
                mvarOrientation = value
                SetupForOrientation()
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A Windows Forms timer, so its Tick runs on the UI thread and can call PerformChange and
    ''' Invalidate directly.
    ''' </summary>
    Private WithEvents TimerRepeat As New Timer

    ''' <summary>
    ''' The thumb length is LargeChange's share of Maximum applied to the track; '/' gives a
    ''' floating result that is rounded on assignment. With LargeChange 10, Maximum 100 and a
    ''' 361-pixel track: 0.1 * 361 = 36.1 -&gt; 36, which is then raised to the 56 minimum. A
    ''' Maximum of 0 returns 0 before the division.
    ''' </summary>
    Private Function GetThumbHeight() As Integer
        If mvarMaximum = 0 Then Return 0
        Dim TrackHeight As Integer = GetTrackHeight()
        Dim r As Integer = (LargeChange / mvarMaximum) * TrackHeight
        If r > TrackHeight Then r = TrackHeight
        If r < MinThumbHeight Then r = MinThumbHeight
        Return r
    End Function

    ''' <summary>
    ''' Same calculation as GetThumbHeight along the track width, with the MinThumbWidth floor.
    ''' </summary>
    Private Function GetThumbWidth() As Integer
        If mvarMaximum = 0 Then Return 0
        Dim TrackWidth As Integer = GetTrackWidth()
        Dim r As Integer = (LargeChange / mvarMaximum) * TrackWidth
        If r > TrackWidth Then r = TrackWidth
        If r < MinThumbWidth Then r = MinThumbWidth
        Return r
    End Function

    ''' <summary>
    ''' Refresh repaints at once after layout, so a size or docking change never shows a thumb drawn
    ''' for the old dimensions.
    ''' </summary>
    Protected Overrides Sub OnLayout(e As LayoutEventArgs)
        MyBase.OnLayout(e)
        Refresh()
    End Sub

    ''' <summary>
    ''' Applies a channel colour fully: it stores the colour, rebuilds the translucent overlay brush
    ''' from it and repaints.
    ''' </summary>
    Public Sub SetBarBG(NewBG As Color)
        mvarChannelColor = NewBG
        SetupBrushTint()
        Invalidate()
    End Sub

    Private Sub SetupBrushTint()
        ' Alpha 90 of 255 keeps the channel colour's RGB but makes the overlay roughly one-third
        ' opaque, so the drawing beneath shows through.
        Dim newtint = Color.FromArgb(90, mvarChannelColor)
        ' The old brush is disposed before it is replaced, so each call leaves one live brush; the
        ' null-conditional covers a field that was never assigned.
        ThumbBrush?.Dispose()
        ThumbBrush = New SolidBrush(newtint)
    End Sub

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        ' AllPaintingInWmPaint together with DoubleBuffer paints in one pass to an off-screen
        ' buffer, which avoids flicker as the thumb moves; ResizeRedraw repaints the whole control
        ' on every resize.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)

        ' The tint brush is built from the default channel colour before any paint can run.
        mvarChannelColor = DefaultChannelColor
        SetupBrushTint()

        ' LOAD DEFAULTS FROM RESOURCES
        UpArrowImage = My.Resources.uparrow
        DownArrowImage = My.Resources.downarrow
        LeftArrowImage = My.Resources.leftarrow
        RightArrowImage = My.Resources.rightarrow
        ThumbBottomImage = My.Resources.thumbbottom
        ThumbRightImage = My.Resources.thumbsideR
        ThumbLeftImage = My.Resources.thumbsideL
        ThumbTopImage = My.Resources.thumbtop
        ThumbBottomSpanImage = My.Resources.thumbspanbottom
        ThumbTopSpanImage = My.Resources.thumbspantop
        ThumbRightSpanImage = My.Resources.thumbspanR
        ThumbLeftSpanImage = My.Resources.thumbspanL
        ThumbMiddleImageUD = My.Resources.thumbmiddle
        ThumbMiddleImageLR = My.Resources.thumbmiddleLR

        ' Runs after the image assignments because it reads the arrow sizes to set MinimumSize and
        ' to pin the control's width (vertical) or height (horizontal).
        SetupForOrientation()
        ' StartRepeatTimer also resets this on every start, so each press begins with the longer
        ' first delay.
        TimerRepeat.Interval = FirstRepeatInterval

    End Sub

    ''' <summary>
    ''' The minimum length is both arrows plus one thumb, so the control cannot shrink below room
    ''' for a whole thumb; the cross dimension is forced to the arrow image size, so a vertical
    ''' scrollbar's width follows UpArrowImage.Width.
    ''' </summary>
    Sub SetupForOrientation()
        If Orientation = Orientation.Vertical Then
            Me.MinimumSize = New Size(UpArrowImage.Width, UpArrowImage.Height + DownArrowImage.Height + GetThumbHeight())
            Width = UpArrowImage.Width
        Else
            Me.MinimumSize = New Size(LeftArrowImage.Width + RightArrowImage.Width + GetThumbWidth(), LeftArrowImage.Height)
            Height = LeftArrowImage.Height
        End If
    End Sub

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Behavior"), Description("LargeChange")>
    Public Property LargeChange As Integer
        Get
            Return mvarLargeChange
        End Get
        Set(ByVal value As Integer)
            ' LargeChange feeds both the thumb length and the real range, yet the current Value
            ' and thumb offset are not recomputed here; they change on the next Value assignment,
            ' step or resize.
            mvarLargeChange = value
            Invalidate()
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Behavior"), Description("SmallChange")>
    Public Property SmallChange As Integer
        Get
            Return mvarSmallChange
        End Get
        Set(ByVal value As Integer)
            ' SmallChange is the arrow step and also widens the real range: with LargeChange 10
            ' and Maximum 100, SmallChange 1 gives a top of 91 and SmallChange 5 gives 95.
            mvarSmallChange = value
            Invalidate()

        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Behavior"), Description("Minimum")>
    Public Property Minimum As Integer
        Get
            Return mvarMinimum
        End Get
        Set(ByVal value As Integer)
            ' Minimum is the floor applied by the Value setter and by upward or leftward steps;
            ' the thumb position maths divides Value by the real range without subtracting
            ' Minimum.
            mvarMinimum = value
            UserMin = value
            Invalidate()
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Behavior"), Description("Maximum")>
    Public Property Maximum As Integer
        Get
            Return mvarMaximum
        End Get
        Set(ByVal value As Integer)
            ' Maximum sets the thumb length ratio and, through GetRealRange, the largest reachable
            ' Value.
            mvarMaximum = value
            UserMax = value
            Invalidate()
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Behavior"), Description("Value")>
    Public Property Value As Integer
        Get
            Return mvarValue
        End Get
        Set(ByVal value As Integer)
            ' Clamps to Minimum below and to the real range above rather than to Maximum: with the
            ' defaults, assigning 95 stores 91.
            If value < Minimum Then
                value = Minimum
            Else
                Dim r = GetRealRange()
                If value > r Then value = r
            End If
            mvarValue = value
            ' The thumb offset is recomputed from the new value along the current axis; this
            ' setter raises no ValueChanged or Scroll event.
            If Orientation = Orientation.Vertical Then
                SetThumbTop()
            Else
                SetThumbLeft()
            End If
            Invalidate()
        End Set
    End Property

#Region "Custom Skin and Image Settings"

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Channel Color")>
    Public Property ChannelColor As Color
        Get
            Return mvarChannelColor
        End Get
        Set(ByVal value As Color)
            ' Only the colour field changes here; the overlay brush keeps its old tint and no
            ' repaint is requested.
            mvarChannelColor = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Up Arrow Graphic")>
    Public Property UpArrowImage As Image
        Get
            Return mvarUpArrowImage
        End Get
        Set(ByVal value As Image)
            ' The image setters only store the reference and request no layout or repaint; the
            ' sizes are read on the next measure or paint.
            mvarUpArrowImage = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Up Arrow Graphic")>
    Public Property DownArrowImage As Image
        Get
            Return mvarDownArrowImage
        End Get
        Set(ByVal value As Image)
            mvarDownArrowImage = value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Up Arrow Graphic")>
    Public Property ThumbTopImage As Image
        Get
            Return mvarThumbTopImage
        End Get
        Set(ByVal value As Image)
            mvarThumbTopImage = value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Up Arrow Graphic")>
    Public Property ThumbTopSpanImage As Image
        Get
            Return mvarThumbTopSpanImage
        End Get
        Set(ByVal value As Image)
            mvarThumbTopSpanImage = value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Up Arrow Graphic")>
    Public Property ThumbBottomImage As Image
        Get
            Return mvarThumbBottomImage
        End Get
        Set(ByVal value As Image)
            mvarThumbBottomImage = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Up Arrow Graphic")>
    Public Property ThumbBottomSpanImage As Image
        Get
            Return mvarThumbBottomSpanImage
        End Get
        Set(ByVal value As Image)
            mvarThumbBottomSpanImage = value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Up Arrow Graphic")>
    Public Property ThumbMiddleImageUD As Image
        Get
            Return mvarThumbMiddleImageUD
        End Get
        Set(ByVal value As Image)
            mvarThumbMiddleImageUD = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Left Arrow Graphic")>
    Public Property LeftArrowImage As Image
        Get
            Return mvarLeftArrowImage
        End Get
        Set(ByVal value As Image)
            mvarLeftArrowImage = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Left Arrow Graphic")>
    Public Property RightArrowImage As Image
        Get
            Return mvarRightArrowImage
        End Get
        Set(ByVal value As Image)
            mvarRightArrowImage = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Up Arrow Graphic")>
    Public Property ThumbLeftImage As Image
        Get
            Return mvarThumbLeftImage
        End Get
        Set(ByVal value As Image)
            mvarThumbLeftImage = value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Up Arrow Graphic")>
    Public Property ThumbLeftSpanImage As Image
        Get
            Return mvarThumbLeftSpanImage
        End Get
        Set(ByVal value As Image)
            mvarThumbLeftSpanImage = value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Up Arrow Graphic")>
    Public Property ThumbRightImage As Image
        Get
            Return mvarThumbRightImage
        End Get
        Set(ByVal value As Image)
            mvarThumbRightImage = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Up Arrow Graphic")>
    Public Property ThumbRightSpanImage As Image
        Get
            Return mvarThumbRightSpanImage
        End Get
        Set(ByVal value As Image)
            mvarThumbRightSpanImage = value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DefaultValue(False), Category("Skin"), Description("Up Arrow Graphic")>
    Public Property ThumbMiddleImageLR As Image
        Get
            Return mvarThumbMiddleImageLR
        End Get
        Set(ByVal value As Image)
            mvarThumbMiddleImageLR = value
        End Set
    End Property

#End Region

    'handle changing values value and ensure we know how to handle 
    'changes to it.
    Private Sub SetThumbTop()
        ' The thumb offset is the value's fraction of the real range, scaled to the travel left
        ' after subtracting the thumb. Example: a 361-pixel track and a 56-pixel thumb give 305
        ' pixels of travel, and Value 45 of a real range of 91 gives 45/91 * 305 = 150.8, stored
        ' as 151.
        Dim PixelRange = GetPixelRangeHeight()
        Dim RealRange = GetRealRange()
        Dim ThumbPos As Single = 0.0!
        ' A zero real range leaves the thumb at the start instead of dividing by zero.
        If RealRange <> 0 Then ThumbPos = (mvarValue / RealRange)
        Dim NewThumbTopSingle As Single = ThumbPos * PixelRange
        Dim ThumbHeight = GetThumbHeight()
        Dim TrackHeight = GetTrackHeight()
        ' The end clamp keeps the thumb inside the track when a minimum-length thumb or a large
        ' value would push it past the down arrow; the offset is floored at 0 when the thumb is
        ' longer than the track.
        If NewThumbTopSingle + ThumbHeight > TrackHeight Then
            NewThumbTopSingle = TrackHeight - ThumbHeight
            If NewThumbTopSingle < 0.0 Then NewThumbTopSingle = 0.0
        End If
        ' The Single to Integer assignment rounds to the nearest pixel, with ties going to even.
        mvarThumbTop = NewThumbTopSingle
    End Sub
    'handle changing values value and ensure we know how to handle 
    'changes to it.
    Private Sub SetThumbLeft()
        ' Horizontal counterpart of SetThumbTop without the end clamp: the offset is Value / real
        ' range times the width travel.
        Dim PixelRange = GetPixelRangeWidth()
        Dim RealRange = GetRealRange()
        Dim ThumbPos As Single = 0.0!
        If RealRange <> 0 Then ThumbPos = (mvarValue / RealRange)
        Dim NewThumbLeftSingle As Single = ThumbPos * PixelRange
        mvarThumbLeft = NewThumbLeftSingle
    End Sub
    Private Function GetRealRange() As Integer
        ' Value runs up to Maximum minus the part of a page beyond one small step; with the
        ' defaults, 100 - (10 - 1) = 91. This is the upper clamp everywhere and the divisor when
        ' mapping between value and pixels.
        Return mvarMaximum - (LargeChange - SmallChange)
    End Function

    Private Function GetTrackHeight() As Integer
        ' Without either arrow image the track is 0, which makes the travel range negative, so
        ' drag handling, which requires a positive range, does nothing.
        If UpArrowImage Is Nothing Or DownArrowImage Is Nothing Then
            Return 0
        End If
        Try
            ' The track length is the height between the arrows plus one: a 400-pixel control with
            ' two 20-pixel arrows has 361. Any exception while reading the sizes yields 0.
            Return (Me.Height - (UpArrowImage.Height + DownArrowImage.Height)) + 1
        Catch ex As Exception
            Return 0

        End Try
    End Function

    Private Function GetPixelRangeHeight() As Integer
        ' Travel available to the thumb's leading edge is the track minus the thumb. Value / real
        ' range is scaled onto this range, and it is 0 or negative when the thumb fills the track.
        Return GetTrackHeight() - GetThumbHeight()
    End Function


    Private Function GetTrackWidth() As Integer
        If LeftArrowImage Is Nothing Or RightArrowImage Is Nothing Then
            Return 0
        End If
        Try
            ' Same as GetTrackHeight along X: the width between the left and right arrows plus
            ' one, or 0 on a missing image or exception.
            Return (Me.Width - (LeftArrowImage.Width + RightArrowImage.Width)) + 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Private Function GetPixelRangeWidth() As Integer
        Return GetTrackWidth() - GetThumbWidth()
    End Function

    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        ' Nearest-neighbour interpolation keeps the skin images' pixels sharp when they are
        ' stretched across the control.
        e.Graphics.InterpolationMode = InterpolationMode.NearestNeighbor
        If Orientation = Orientation.Vertical Then
            ' The paint order sets the layering: up arrow, channel border and fill, thumb, down
            ' arrow, then the translucent tint over everything, so the down arrow covers any part
            ' of the thumb that reaches it.
            If UpArrowImage IsNot Nothing Then e.Graphics.DrawImage(UpArrowImage, New Rectangle(New Point(0, 0), New Size(Me.Width, UpArrowImage.Height)))
            Dim BGBrush = New SolidBrush(mvarChannelColor)
            ' The border is the channel colour darkened by 20 through the library colour helper,
            ' drawn as a 1-pixel column at each side with the fill between them.
            Dim BorderBrush = New SolidBrush(LibLorbeto.cColours.modColours.Darken(mvarChannelColor, 20))
            e.Graphics.FillRectangle(BorderBrush, New Rectangle(0, UpArrowImage.Height, 1, Me.Height - (DownArrowImage.Height)))
            e.Graphics.FillRectangle(BorderBrush, New Rectangle(Me.Width - 1, UpArrowImage.Height, 1, Me.Height - (DownArrowImage.Height)))
            e.Graphics.FillRectangle(BGBrush, New Rectangle(1, UpArrowImage.Height, Me.Width - 2, Me.Height - (DownArrowImage.Height)))
            BGBrush.Dispose()
            BorderBrush.Dispose()
            DrawThumb(e)
            If DownArrowImage IsNot Nothing Then e.Graphics.DrawImage(DownArrowImage, New Rectangle(New Point(0, Me.Height - DownArrowImage.Height), New Size(Me.Width, DownArrowImage.Height)))
            ' The tint covers a rectangle the size of the clip region anchored at the origin, so a
            ' full repaint tints the whole control with the alpha-90 channel colour.
            e.Graphics.FillRectangle(ThumbBrush, New RectangleF(0.0F, 0.0F, e.ClipRectangle.Width, e.ClipRectangle.Height))
        Else
            e.Graphics.InterpolationMode = InterpolationMode.NearestNeighbor

            ' Horizontal mirror of the vertical branch: left arrow, border rows at top and bottom,
            ' fill, thumb, right arrow, then the tint.
            If LeftArrowImage IsNot Nothing Then e.Graphics.DrawImage(LeftArrowImage, New Rectangle(New Point(0, 0), New Size(LeftArrowImage.Width, Me.Height)))
            Dim BGBrush = New SolidBrush(mvarChannelColor)

            Dim BorderBrush = New SolidBrush(LibLorbeto.cColours.modColours.Darken(mvarChannelColor, 20))
            e.Graphics.FillRectangle(BorderBrush, New Rectangle(LeftArrowImage.Width, 0, Me.Width - RightArrowImage.Width, 1))
            e.Graphics.FillRectangle(BorderBrush, New Rectangle(LeftArrowImage.Width, Me.Height - 1, Me.Width - RightArrowImage.Width, 1))
            e.Graphics.FillRectangle(BGBrush, New Rectangle(LeftArrowImage.Width, 1, Me.Width - RightArrowImage.Width, Me.Height - 2))
            BGBrush.Dispose()
            BorderBrush.Dispose()
            DrawThumb(e)
            If RightArrowImage IsNot Nothing Then e.Graphics.DrawImage(RightArrowImage, New Rectangle(New Point(Me.Width - RightArrowImage.Width, 0), New Size(RightArrowImage.Width, Me.Height)))
            e.Graphics.FillRectangle(ThumbBrush, New RectangleF(0.0F, 0.0F, e.ClipRectangle.Width, e.ClipRectangle.Height))

        End If

    End Sub

    Public Overrides Property AutoSize As Boolean
        Get
            Return MyBase.AutoSize
        End Get
        Set(ByVal value As Boolean)
            ' Turning AutoSize on snaps only the cross dimension to the arrow image (width for
            ' vertical, height for horizontal); the length along the track is left alone.
            MyBase.AutoSize = value
            If AutoSize Then
                If Orientation = Orientation.Vertical Then
                    Width = mvarUpArrowImage.Width
                Else
                    Height = mvarLeftArrowImage.Height
                End If

            End If
        End Set
    End Property

    Private Sub DrawThumb(e As System.Windows.Forms.PaintEventArgs)
        If Orientation = Orientation.Vertical Then
            DrawThumbVertical(e)
        Else
            DrawThumbHorizontal(e)
        End If

    End Sub

    Private Sub DrawThumbVertical(e As System.Windows.Forms.PaintEventArgs)
        'middle image will consist of greylinear/image/greylineat/image/greylinear in blocks from by half the remaining thumb height
        'so we know how much of the thumb is 'the middle'
        Dim SpanHeight As Integer = ((GetThumbHeight() - (ThumbMiddleImageUD.Height + ThumbTopImage.Height + ThumbBottomImage.Height)) / 2)
        ' SpanHeight is half of the thumb length left after the top, middle and bottom images,
        ' rounded to an integer; drawing starts at the thumb offset plus the up arrow height,
        ' which is in control coordinates.
        Dim CurrentY = mvarThumbTop + UpArrowImage.Height
        ' Each piece is drawn Me.Width - 2 wide from x = 1, so the 1-pixel border columns stay
        ' visible.
        e.Graphics.DrawImage(ThumbTopImage, New Rectangle(1, CurrentY, Me.Width - 2, ThumbTopImage.Height))
        CurrentY = CurrentY + ThumbTopImage.Height
        ' Later pieces paint over earlier ones. The top span is drawn 2 * SpanHeight tall but
        ' CurrentY advances only SpanHeight, so the middle image sits over its lower half. The
        ' bottom span then takes SpanHeight, and the bottom cap starts half a span further down
        ' and is stretched to SpanHeight rather than to its own height.
        e.Graphics.DrawImage(ThumbTopSpanImage, 1, CurrentY, Me.Width - 2.0F, SpanHeight * 2)
        CurrentY = CurrentY + SpanHeight
        e.Graphics.DrawImage(ThumbMiddleImageUD, New Rectangle(1, CurrentY, Me.Width - 2, ThumbMiddleImageUD.Height))
        CurrentY = CurrentY + ThumbMiddleImageUD.Height
        Dim Rect = New Rectangle(1, CurrentY, Me.Width - 2, SpanHeight)
        e.Graphics.DrawImage(ThumbBottomSpanImage, Rect)
        CurrentY = CurrentY + SpanHeight / 2
        e.Graphics.DrawImage(ThumbBottomImage, New Rectangle(1, CurrentY, Me.Width - 2, SpanHeight))

    End Sub

    'horizontal thumb, note same logic but width for just about everything
    Private Sub DrawThumbHorizontal(e As System.Windows.Forms.PaintEventArgs)
        'middle image will consist of greylinear/image/greylineat/image/greylinear in blocks from by half the remaining thumb height
        'so we know how much of the thumb is 'the middle'
        Dim SpanWidth As Integer = ((GetThumbWidth() - (ThumbMiddleImageLR.Width + ThumbLeftImage.Width + ThumbRightImage.Width)) / 2)
        ' Same layout along X, starting at the thumb offset plus the left arrow width, with each
        ' piece Me.Height - 2 tall from y = 1 inside the border rows; the left span is drawn twice
        ' SpanWidth wide and the middle image overlays its right half.
        Dim CurrentX = mvarThumbLeft + LeftArrowImage.Width
        e.Graphics.DrawImage(ThumbLeftImage, New Rectangle(CurrentX, 1, ThumbLeftImage.Width, Me.Height - 2))
        CurrentX = CurrentX + ThumbLeftImage.Width
        e.Graphics.DrawImage(ThumbLeftSpanImage, CurrentX, 1, SpanWidth * 2, Me.Height - 2.0F)
        CurrentX = CurrentX + SpanWidth
        e.Graphics.DrawImage(ThumbMiddleImageLR, New Rectangle(CurrentX, 1, ThumbMiddleImageLR.Width, Me.Height - 2))
        CurrentX = CurrentX + ThumbMiddleImageLR.Width
        Dim Rect = New Rectangle(CurrentX, 1, SpanWidth, Me.Height - 2)
        e.Graphics.DrawImage(ThumbRightSpanImage, Rect)
        CurrentX = CurrentX + SpanWidth / 2
        e.Graphics.DrawImage(ThumbRightImage, New Rectangle(CurrentX, 1, SpanWidth, Me.Height - 2))

    End Sub

    Private Sub CustomScrollbar_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If Orientation = Orientation.Vertical Then
            ' The helpers re-read the press position from Cursor.Position rather than from the
            ' event arguments.
            MouseDownVertical()
        Else
            MouseDownHorizontal()
        End If

    End Sub

    Private Sub MouseDownVertical()
        ' Cursor.Position is in screen coordinates; PointToClient converts it to the client space
        ' that the hit rectangles use.
        Dim pos = Me.PointToClient(Cursor.Position)
        Dim OffsetY As Integer
        Dim TrackHeight = GetTrackHeight()
        Dim ThumbHeight = GetThumbHeight()
        Dim RealRange = GetRealRange()

        Dim ThumbRect As Rectangle
        Dim ArrowUpRect As Rectangle
        Dim ArrowDownRect As Rectangle
        Dim CoverUpRect As Rectangle
        Dim CoverDownRect As Rectangle
        ' Adding the up arrow height converts the thumb offset from track space to control space.
        OffsetY = mvarThumbTop + UpArrowImage.Height

        ' The thumb hit box is as wide as the middle image and as long as GetThumbHeight, starting
        ' one pixel in. A thumb press only records the grab offset and sets mvarThumbHeld; the
        ' drag itself happens in MouseMove.
        ThumbRect = New Rectangle(New Point(1, OffsetY), New Size(ThumbMiddleImageUD.Width, ThumbHeight))
        If ThumbRect.Contains(pos) Then
            mvarClickPoint = pos.Y - OffsetY
            mvarThumbHeld = True
        End If
        ' Arrow and channel presses are ignored when the real range is 0 or below, because no step
        ' could move the value; thumb grabs are still recorded above.
        If RealRange > 0 Then

            ArrowUpRect = New Rectangle(New Point(1, 0), New Size(UpArrowImage.Width, UpArrowImage.Height))
            ' The down-arrow box starts where the track ends (up arrow height + track height) and
            ' uses the up arrow's size.
            ArrowDownRect = New Rectangle(New Point(1, UpArrowImage.Height + TrackHeight), New Size(UpArrowImage.Width, UpArrowImage.Height))
            CoverUpRect = New Rectangle(New Point(1, UpArrowImage.Height), New Size(UpArrowImage.Width, mvarThumbTop))
            ' The channel boxes run from the track start to the thumb top and from the thumb
            ' bottom onward. The lower box is given ArrowDownRect.Top as its height, so it reaches
            ' past the down arrow, but the ElseIf order below tests the arrows first, so arrow
            ' presses never count as channel presses.
            CoverDownRect = New Rectangle(New Point(1, mvarThumbTop + UpArrowImage.Height + GetThumbHeight()), New Size(UpArrowImage.Width, ArrowDownRect.Top))

            If ArrowUpRect.Contains(pos) Then
                ' Each branch steps once immediately and starts repeating only if that step moved
                ' the value, so a press at an end starts no timer. Arrows step by SmallChange and
                ' channel presses by LargeChange.
                If PerformChange(ArrowDirection.Up, SmallChange) = True Then
                    StartRepeatTimer(ArrowDirection.Up, SmallChange)
                End If
            ElseIf ArrowDownRect.Contains(pos) Then
                If PerformChange(ArrowDirection.Down, SmallChange) = True Then StartRepeatTimer(ArrowDirection.Down, SmallChange)
            ElseIf CoverUpRect.Contains(pos) Then
                If PerformChange(ArrowDirection.Up, LargeChange) = True Then StartRepeatTimer(ArrowDirection.Up, LargeChange)
            ElseIf CoverDownRect.Contains(pos) Then
                If PerformChange(ArrowDirection.Down, LargeChange) = True Then StartRepeatTimer(ArrowDirection.Down, LargeChange)

            End If

        End If
    End Sub

    Private Sub MouseDownHorizontal()
        Dim pos = Me.PointToClient(Cursor.Position)
        Dim OffsetX As Integer
        Dim TrackWidth = GetTrackWidth()
        Dim ThumbWidth = GetThumbWidth()
        Dim RealRange = GetRealRange()

        Dim ThumbRect As Rectangle
        Dim ArrowLeftRect As Rectangle
        Dim ArrowRightRect As Rectangle
        Dim CoverLeftRect As Rectangle
        Dim CoverRightRect As Rectangle
        OffsetX = mvarThumbLeft + LeftArrowImage.Width

        ' Mirror of MouseDownVertical: the thumb box spans ThumbWidth along X and the middle
        ' image's height.
        ThumbRect = New Rectangle(New Point(OffsetX, 1), New Size(ThumbWidth, ThumbMiddleImageLR.Height))
        If ThumbRect.Contains(pos) Then
            mvarClickPoint = pos.X - OffsetX
            mvarThumbHeld = True
        End If
        If RealRange > 0 Then
            ArrowLeftRect = New Rectangle(New Point(0, 1), New Size(LeftArrowImage.Width, LeftArrowImage.Height))
            ArrowRightRect = New Rectangle(New Point(LeftArrowImage.Width + TrackWidth, 1), New Size(LeftArrowImage.Width, LeftArrowImage.Height))
            CoverLeftRect = New Rectangle(New Point(LeftArrowImage.Width, 1), New Size(mvarThumbLeft, LeftArrowImage.Height))
            ' As in the vertical case, CoverRightRect's width is the right arrow's left edge, and
            ' the ElseIf order gives the arrows precedence.
            CoverRightRect = New Rectangle(New Point(mvarThumbLeft + LeftArrowImage.Width + GetThumbWidth(), 1), New Size(ArrowRightRect.Left, LeftArrowImage.Height))
            If ArrowLeftRect.Contains(pos) Then
                If PerformChange(ArrowDirection.Left, SmallChange) = True Then StartRepeatTimer(ArrowDirection.Left, SmallChange)
            ElseIf ArrowRightRect.Contains(pos) Then
                If PerformChange(ArrowDirection.Right, SmallChange) = True Then StartRepeatTimer(ArrowDirection.Right, SmallChange)
            ElseIf CoverLeftRect.Contains(pos) Then
                If PerformChange(ArrowDirection.Left, LargeChange) = True Then StartRepeatTimer(ArrowDirection.Left, LargeChange)
            ElseIf CoverRightRect.Contains(pos) Then
                If PerformChange(ArrowDirection.Right, LargeChange) = True Then StartRepeatTimer(ArrowDirection.Right, LargeChange)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Internal presses start the timer as not parent-started, so losing focus stops it.
    ''' </summary>
    Private Sub StartRepeatTimer(Dir As ArrowDirection, ScrollAmount As Integer)

        StartRepeatTimer(Dir, ScrollAmount, False)
    End Sub
    ''' <summary>
    ''' Public entry that lets a parent handling keys itself (see KeyDownCustom) drive continuous
    ''' scrolling. A running timer is left untouched, so the direction and amount from the first
    ''' start stay in force until it stops.
    ''' </summary>
    Public Sub StartRepeatTimer(Dir As ArrowDirection, ScrollAmount As Integer, ManualStart As Boolean)

        If TimerRepeat.Enabled Then Exit Sub
        If ManualStart Then
            ParentStartedTimer = True
        Else
            ParentStartedTimer = False
        End If

        TimerRepeat.Interval = FirstRepeatInterval
        RepeatAmount = ScrollAmount
        RepeatDirection = Dir
        TimerRepeat.Start()
    End Sub

    ''' <summary>
    ''' Public counterpart for a parent-started timer; MouseUp and LostFocus stop the timer through
    ''' TimerRepeat directly.
    ''' </summary>
    Public Sub StopRepeatTimer()
        If Not TimerRepeat.Enabled Then Exit Sub
        TimerRepeat.Stop()
    End Sub


    ''' <summary>
    ''' Steps the value once, clamped to Minimum or the real range, and returns whether it actually
    ''' changed; that result arms the repeat timer and stops it at an end. Example with the defaults
    ''' at Value 88: Down by LargeChange 10 gives 98 &gt; 91, so Value becomes 91 and True is
    ''' returned; the next step leaves 91 and returns False.
    ''' </summary>
    Private Function PerformChange(Dir As ArrowDirection, ScrollAmount As Integer) As Boolean
        Dim oldval = mvarValue

        If Dir = ArrowDirection.Up Or Dir = ArrowDirection.Left Then
            ' The value is clamped to Minimum below and to the real range above.
            If (mvarValue - ScrollAmount) < Minimum Then mvarValue = Minimum Else mvarValue -= ScrollAmount
        ElseIf Dir = ArrowDirection.Down Or Dir = ArrowDirection.Right Then
            If (mvarValue + ScrollAmount) > GetRealRange() Then mvarValue = GetRealRange() Else mvarValue += ScrollAmount
        End If
        ' Only a real change updates the thumb offset, raises ValueChanged and then Scroll, and
        ' repaints.
        If oldval <> mvarValue Then
            If Orientation = Orientation.Vertical Then
                SetThumbTop()
            Else
                SetThumbLeft()
            End If
            RaiseEvent ValueChanged(Me, New EventArgs())
            RaiseEvent Scroll(Me, New EventArgs())
            Invalidate()
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub CustomScrollbar_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp

        ' Releasing the mouse ends any drag and stops the repeat timer regardless of who started
        ' it.
        mvarThumbHeld = False
        mvarThumbDragging = False
        TimerRepeat.Stop()
    End Sub

    ''' <summary>
    ''' Converts a mouse Y during a thumb drag back into a value. The thumb offset is the mouse
    ''' position minus the up arrow and the grab offset, clamped to 0..PixelRange; the value is that
    ''' offset's share of the travel times the real range. Example: 151 of 305 travel with a real
    ''' range of 91 gives 151/305 * 91 = 45.05, stored as 45.
    ''' </summary>
    Private Sub MoveThumbUD(Y As Integer)
        Dim RealRange = GetRealRange()
        Dim OffsetPoint = mvarClickPoint
        Dim PixelRange = GetPixelRangeHeight()

        ' Nothing moves unless the thumb is held and both ranges are positive, which also keeps
        ' the division below away from a zero pixel range.
        If mvarThumbHeld AndAlso RealRange > 0 AndAlso PixelRange > 0 Then
            Dim CalcThumbTop As Integer = (Y - (UpArrowImage.Height + OffsetPoint))
            If CalcThumbTop < 0 Then
                CalcThumbTop = 0
            ElseIf CalcThumbTop > PixelRange Then
                CalcThumbTop = PixelRange
            Else
                CalcThumbTop = (Y - (UpArrowImage.Height + OffsetPoint))
            End If
            ' The value is derived from the offset, so the thumb follows the mouse pixel for
            ' pixel; the field is written directly, so the Value setter's clamps and thumb
            ' recalculation are not run.
            If CalcThumbTop <> mvarThumbTop Then
                mvarThumbTop = CalcThumbTop
                DebugPrint()
                Dim RealValSng As Single = ((CSng(mvarThumbTop) / PixelRange) * RealRange)
                mvarValue = RealValSng

                ' DoEvents lets pending messages, including paints, be processed during the drag
                ' before this repaint is queued.
                Application.DoEvents()
                Invalidate()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Horizontal counterpart of MoveThumbUD, using X, the left arrow width and the width travel.
    ''' </summary>
    Private Sub MoveThumbLR(X As Integer)
        Dim RealRange = GetRealRange()
        Dim OffsetPoint = mvarClickPoint
        Dim PixelRange = GetPixelRangeWidth()

        If mvarThumbHeld AndAlso RealRange > 0 AndAlso PixelRange > 0 Then
            Dim CalcThumbLeft As Integer = (X - (LeftArrowImage.Width + OffsetPoint))
            If CalcThumbLeft < 0 Then
                CalcThumbLeft = 0
            ElseIf CalcThumbLeft > PixelRange Then
                CalcThumbLeft = PixelRange
            Else
                CalcThumbLeft = (X - (LeftArrowImage.Width + OffsetPoint))
            End If
            If CalcThumbLeft <> mvarThumbLeft Then
                mvarThumbLeft = CalcThumbLeft
                Dim RealValSng As Single = ((CSng(mvarThumbLeft) / PixelRange) * RealRange)
                mvarValue = RealValSng
                Application.DoEvents()
                Invalidate()
            End If
        End If

    End Sub

    Private Sub DebugPrint()
        If DebugOutput Then
            Dim str As String = "ThumbHeight = " & GetThumbHeight() & " ThumbTop = " & mvarThumbTop &
                " GetRealRange = " & GetRealRange() & " GetPixelRange = " & GetPixelRangeHeight()
            str = str & " Me.height = " & Height & " Thumbheight + pixelrange = " & GetThumbHeight() + GetPixelRangeHeight() &
                " Value= " & Value
            str = str & " Maximum = " & Maximum & " Minimum = " & Minimum
        End If

    End Sub

    ''' <summary>
    ''' While the thumb is held, every mouse move drags it and raises ValueChanged and Scroll, even
    ''' when the position and value did not change.
    ''' </summary>
    Private Sub CustomScrollbar_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If mvarThumbHeld Then
            If Orientation = Orientation.Vertical Then
                mvarThumbDragging = True
                MoveThumbUD(e.Y)
                RaiseEvent ValueChanged(Me, New EventArgs())
                RaiseEvent Scroll(Me, New EventArgs())
            Else
                mvarThumbDragging = True
                MoveThumbLR(e.X)
                RaiseEvent ValueChanged(Me, New EventArgs())
                RaiseEvent Scroll(Me, New EventArgs())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Losing focus clears the drag flag and stops an internally started repeat, but a timer the
    ''' parent started through StartRepeatTimer keeps running.
    ''' </summary>
    Private Sub CustomScrollbar_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        mvarThumbDragging = False
        If TimerRepeat.Enabled Then If ParentStartedTimer = False Then TimerRepeat.Stop()
    End Sub

    ''' <summary>
    ''' Direction and step size for the repeat timer, set by StartRepeatTimer and reused on every
    ''' tick.
    ''' </summary>
    Dim RepeatAmount As Integer
    Dim RepeatDirection As ArrowDirection
    ''' <summary>
    ''' Each tick repeats the step; after a successful step the interval drops from 120 to 40 ms,
    ''' and the timer stops itself as soon as a step no longer changes the value.
    ''' </summary>
    Private Sub TimerRepeat_Tick(sender As Object, e As EventArgs) Handles TimerRepeat.Tick
        If PerformChange(RepeatDirection, RepeatAmount) = False Then
            TimerRepeat.Stop()
        Else
            TimerRepeat.Interval = SubsequentRepeatInterval
        End If
    End Sub

    Private Sub CustomScrollbar_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        RaiseEvent KeyUp(sender, e)
    End Sub

    ''' <summary>
    ''' Steps through the Value setter, which clamps and moves the thumb; no ValueChanged or Scroll
    ''' is raised.
    ''' </summary>
    Private Sub Decrement(Amount As Integer)
        Value = Value - Amount
        If Value < Minimum Then Value = Minimum
    End Sub

    ''' <summary>
    ''' The setter first caps at the real range, so the following Maximum check can act only when
    ''' SmallChange exceeds LargeChange, which makes the real range larger than Maximum.
    ''' </summary>
    Private Sub Increment(Amount As Integer)
        Value = Value + Amount
        If Value > Maximum Then Value = Maximum

    End Sub

    ''' <summary>
    ''' The track length depends on the control size, so the thumb offset is recomputed from the
    ''' unchanged value on every resize.
    ''' </summary>
    Private Sub CustomScrollbar_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Orientation = Orientation.Vertical Then
            SetThumbTop()
        Else
            SetThumbLeft()
        End If
        Invalidate()
    End Sub
    'picks up some keys we may want to handle in the parent class
    Private Sub SJScrollbar_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) _
        Handles Me.PreviewKeyDown
        ' Matches on KeyValue but forwards KeyData, so modifiers such as Shift come along; the
        ' control does not scroll for these keys itself, and other keys are not forwarded.
        Select Case e.KeyValue
            Case Keys.PageUp, Keys.PageDown, Keys.End, Keys.Home, Keys.Left, Keys.Up, Keys.Right, Keys.Down
                RaiseEvent KeyDownCustom(e.KeyData)

        End Select
    End Sub

    Private Sub SJScrollbar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

End Class
End Namespace
