' Horizontal and vertical scroll bars built from two arrow buttons and a draggable thumb button.
' Each bar overrides ScrollAreaRange and SetMidButtonLocation to map the inherited Single value
' onto pixels along its own axis. Arrow clicks step by SmallChange and clicks on the bar step by
' LargeChange; both then call SetMidButtonLocation so the thumb follows the value. Dragging works
' the other way: the thumb's pixel position sets the value, and the Scroll event type is chosen
' from the result. The thumb's MouseDown must run before its MouseMove, because it stores the grab
' offset the drag arithmetic subtracts.
Imports System

Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

<DesignTimeVisible(true)> _
Partial Public Class HScrollBar

    ''' <summary>
    ''' Point inside the thumb where the left button went down, so the grabbed spot stays under the
    ''' cursor during a drag.
    ''' </summary>
    Private intMidBtnLoc As Point


    ''' <summary>
    ''' Overloads hides the inherited Height by signature, so the clamp to 20..50 applies only when
    ''' Height is set through an HScrollBar reference; 10 becomes 20 and 80 becomes 50.
    ''' </summary>
    Public Overloads Property Height() As Integer
        Get
            Return MyBase.Height
        End Get
        Set(ByVal Value As Integer)
            If (Value > 50) Then MyBase.Height = 50 Else If (Value < 20) Then MyBase.Height = 20 Else MyBase.Height = Value
        End Set
    End Property


#Region "local events"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Without this, Scroll events from this bar would report the VerticalScroll that the
        ' orientation field starts with.
        intOrientation = ScrollOrientation.HorizontalScroll
    End Sub

    ''' <summary>
    ''' A click right of the thumb's left edge pages up by LargeChange, and one at or left of it
    ''' pages down. Increment and Decrement raise Scroll before the thumb is moved.
    ''' </summary>
    Private Sub HScrollBar_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If (e.X > btnMiddle.Location.X) Then
            Increment()
        Else
            Decrement()
        End If
        SetMidButtonLocation()
    End Sub

    Private Sub btnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeft.Click
        SmallDecrement()
        SetMidButtonLocation()
    End Sub

    Private Sub btnMiddle_Down(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMiddle.MouseDown
        If (e.Button = MouseButtons.Left) Then
            intMidBtnLoc.Y = e.Y
            intMidBtnLoc.X = e.X
        End If
    End Sub

    ''' <summary>
    ''' e.X is relative to the thumb, which moves on every event, so e.X minus the stored offset is
    ''' the distance moved since the last event and is added to the thumb's current left.
    ''' </summary>
    Private Sub btnMiddle_Move(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMiddle.MouseMove
        If (e.Button = MouseButtons.Left) Then
            Dim intOldValue As Integer = CInt(intValue)

            Dim intPos As Integer
            ' Clamps the thumb's left to btnLeft.Width..ScrollAreaRange, 22..108 by default, where
            ' SetMidButtonLocation puts Minimum and Maximum. Dragging from 100 by 20 gives 120,
            ' clamped to 108, which maps to 100.
            If (btnMiddle.Location.X + (e.X - intMidBtnLoc.X) < ScrollAreaRange) Then
                If (btnMiddle.Location.X + (e.X - intMidBtnLoc.X) > btnLeft.Width) Then
                    intPos = btnMiddle.Location.X + (e.X - intMidBtnLoc.X)
                Else
                    intPos = btnLeft.Width
                End If
            Else
                intPos = ScrollAreaRange
            End If

            btnMiddle.Location = New System.Drawing.Point(intPos, 0)

            ' Pixel position maps linearly onto Minimum..Maximum, the inverse of
            ' SetMidButtonLocation. With the default 152 wide bar and 22 wide arrows and thumb, a
            ' thumb at 65 gives 0 + 100 * 43 / 86 = 50.
            intValue = intMin + (intMax - intMin) * (intPos - btnLeft.Width) / (ScrollAreaRange - btnMiddle.Width)
            ' The value is a Single and can be fractional: a thumb at 66 gives 100 * 44 / 86,
            ' about 51.16, and Scroll receives it rounded by CInt. Reaching a limit reports First
            ' or Last. Otherwise the direction against the old value picks the event, and an
            ' unchanged value counts as LargeDecrement.
            If (intValue = intMin) Then
                MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.First, intOldValue, CInt(intValue), intOrientation))
            ElseIf (intValue = intMax) Then
                MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.Last, intOldValue, CInt(intValue), intOrientation))
            ElseIf (intValue > intOldValue) Then
                MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.LargeIncrement, intOldValue, CInt(intValue), intOrientation))
            Else
                MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.LargeDecrement, intOldValue, CInt(intValue), intOrientation))
            End If
        End If
    End Sub

    Private Sub btnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRight.Click
        SmallIncrement()
        SetMidButtonLocation()
    End Sub

#End Region


    ''' <summary>
    ''' Length between the arrows, 152 - 22 - 22 = 108 by default. The drag also uses it as the
    ''' thumb's largest left coordinate.
    ''' </summary>
    Protected Overrides ReadOnly Property ScrollAreaRange() As Integer
        Get
            Return (Width - btnLeft.Width - btnRight.Width)
        End Get
    End Property

    ''' <summary>
    ''' Thumb left is the arrow width plus the value's share of Minimum..Maximum of the room left
    ''' after the thumb. Value 50 gives 22 + (50 - 0) * (108 - 22) / (100 - 0) = 65. A Maximum equal
    ''' to Minimum makes the division non-finite and CInt throws.
    ''' </summary>
    Protected Overrides Sub SetMidButtonLocation()
        btnMiddle.Location = New System.Drawing.Point(CInt(btnLeft.Width + (intValue - intMin) * (ScrollAreaRange - btnMiddle.Width) / (intMax - intMin)), 0)
    End Sub

End Class

<DesignTimeVisible(true)> _
<System.CLSCompliant(true)> _
Partial Public Class VScrollBar

    Private intMidBtnLoc As Point


    ''' <summary>
    ''' Same clamp to 20..50 as HScrollBar.Height, applied to the bar's thickness.
    ''' </summary>
    Public Overloads Property Width() As Integer
        Get
            Return MyBase.Width
        End Get
        Set(ByVal Value As Integer)
            If (Value > 50) Then MyBase.Width = 50 Else If (Value < 20) Then MyBase.Width = 20 Else MyBase.Width = Value
        End Set
    End Property


#Region "local events"
    ''' <summary>
    ''' No orientation is assigned, so Scroll events keep the VerticalScroll that the orientation
    ''' field starts with.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A click below the thumb's top edge pages down by LargeChange, and one at or above it pages
    ''' up.
    ''' </summary>
    Private Sub VScrollBar_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If (e.Y > btnMiddle.Location.Y) Then
            Increment()
        Else
            Decrement()
        End If
        SetMidButtonLocation()
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        SmallDecrement()
        SetMidButtonLocation()
    End Sub

    Private Sub btnMiddle_Down(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMiddle.MouseDown
        If (e.Button = MouseButtons.Left) Then
            intMidBtnLoc.Y = e.Y
            intMidBtnLoc.X = e.X
        End If
    End Sub

    ''' <summary>
    ''' Same drag arithmetic as the horizontal bar, on Y. The thumb's top is clamped to
    ''' btnUp.Height..ScrollAreaRange, which is 22..106 for the default 150 tall bar.
    ''' </summary>
    Private Sub btnMiddle_Move(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMiddle.MouseMove
        If (e.Button = MouseButtons.Left) Then
            Dim intOldValue As Integer = CInt(intValue)

            Dim intPos As Integer
            If (btnMiddle.Location.Y + (e.Y - intMidBtnLoc.Y) < ScrollAreaRange) Then
                If (btnMiddle.Location.Y + (e.Y - intMidBtnLoc.Y) > btnUp.Height) Then
                    intPos = btnMiddle.Location.Y + (e.Y - intMidBtnLoc.Y)
                Else
                    intPos = btnUp.Height
                End If
            Else
                intPos = ScrollAreaRange
            End If

            btnMiddle.Location = New System.Drawing.Point(0, intPos)

            ' With the default 150 tall bar and 22 high arrows and thumb, a thumb at 64 gives
            ' 0 + 100 * 42 / 84 = 50.
            intValue = intMin + (intMax - intMin) * (intPos - btnUp.Height) / (ScrollAreaRange - btnMiddle.Height)
            If (intValue = intMin) Then
                MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.First, intOldValue, CInt(intValue), intOrientation))
            ElseIf (intValue = intMax) Then
                MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.Last, intOldValue, CInt(intValue), intOrientation))
            ElseIf (intValue > intOldValue) Then
                MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.LargeIncrement, intOldValue, CInt(intValue), intOrientation))
            Else
                MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.LargeDecrement, intOldValue, CInt(intValue), intOrientation))
            End If
        End If
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        SmallIncrement()
        SetMidButtonLocation()
    End Sub

#End Region

    Protected Overrides ReadOnly Property ScrollAreaRange() As Integer
        Get
            Return (Height - btnUp.Height - btnDown.Height)
        End Get
    End Property

    ''' <summary>
    ''' Same mapping as the horizontal thumb, on Y. A Maximum equal to Minimum makes CInt throw
    ''' here too.
    ''' </summary>
    Protected Overrides Sub SetMidButtonLocation()
        btnMiddle.Location = New System.Drawing.Point(0, CInt(btnUp.Height + (intValue - intMin) * (ScrollAreaRange - btnMiddle.Height) / (intMax - intMin)))
    End Sub

End Class
