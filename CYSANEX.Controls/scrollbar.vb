' Shared logic for the scroll bars: it keeps the limits, the step sizes and a Single value. The
' value changes by large or small steps or by the mouse wheel, is clamped at Minimum and Maximum,
' and each change goes to MyBase.OnScroll with old and new values rounded by CInt. The step
' methods change only the value. Thumb placement belongs to the overridable SetMidButtonLocation
' and ScrollAreaRange, which do nothing and return 0 here, so callers of a step must call
' SetMidButtonLocation afterward. The Value setter and the wheel handler call it themselves.
Imports Microsoft.VisualBasic
Imports System


Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

<DesignTimeVisible(false)> _
<System.CLSCompliant(true)> _
Partial Public Class [ScrollBar]

#Region "module privates"
    ''' <summary>
    ''' The limits are Integer, but the value and the steps are Single, so drags and wheel moves can
    ''' leave fractional values.
    ''' </summary>
    Protected intMax As Integer = 100
    Protected intMin As Integer
    Protected intStep As Single = 20
    Protected intSmallStep As Single = 5
    Protected intValue As Single
    Protected intOrientation As ScrollOrientation = ScrollOrientation.VerticalScroll

#End Region

#Region "local events"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The defaults 20/5/100/0 are the fields' initial values, so the steps and limits set by
    ''' InitializeComponent of a derived control or by the caller are kept.
    ''' </summary>
    Protected Sub on_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetMidButtonLocation()
    End Sub
#End Region


#Region " properties "
    ''' <summary>
    ''' Setting either limit neither clamps the current value nor moves the thumb.
    ''' </summary>
    Public Property Maximum() As Integer
        Get
            Return intMax
        End Get
        Set(ByVal Value As Integer)
            intMax = Value
        End Set
    End Property

    Public Property Minimum() As Integer
        Get
            Return intMin
        End Get
        Set(ByVal Value As Integer)
            intMin = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero or negative steps throw, and setting the current step again changes nothing.
    ''' </summary>
    <DefaultValueAttribute(20)> _
    Public Property LargeChange() As Single
        Get
            Return intStep
        End Get
        Set(ByVal Value As Single)
            If (Value > 0) Then
                If (intStep <> Value) Then
                    intStep = Value
                End If
            Else
                Throw New Exception("Step muts be greater than zero")
            End If
        End Set
    End Property

    Public Property Value() As Single
        Get
            Return intValue
        End Get
        Set(ByVal Value As Single)
            ' Input outside the limits is clamped to Minimum or Maximum rather than rejected. This
            ' setter moves the thumb but raises no Scroll.
            If (Value >= intMin) And (Value <= intMax) Then
                intValue = Value
            ElseIf (Value < intMin) Then
                intValue = intMin
            Else
                intValue = (intMax)
            End If
            SetMidButtonLocation()
        End Set
    End Property

    ''' <summary>
    ''' Same rule as LargeChange.
    ''' </summary>
    <DefaultValueAttribute(5)> _
    Public Property SmallChange() As Single
        Get
            Return intSmallStep
        End Get
        Set(ByVal Value As Single)
            If (Value > 0) Then
                If (intSmallStep <> Value) Then
                    intSmallStep = Value
                End If
            Else
                Throw New Exception("SmallStep muts be greater than zero")
            End If
        End Set
    End Property

#End Region

    Protected Overridable ReadOnly Property ScrollAreaRange() As Integer
        Get
            Return 0
        End Get
    End Property

#Region "methods"
    ''' <summary>
    ''' Adds LargeChange only while below Maximum, then clamps: 90 + 20 = 110 becomes 100 and
    ''' reports Last. At 100 nothing is added, yet LargeIncrement is still raised with old and new
    ''' both 100.
    ''' </summary>
    Public Sub Increment()
        Dim intOldValue As Integer = CInt(intValue)
        If (intValue < intMax) Then intValue += intStep
        If (intValue > intMax) Then
            intValue = intMax
            MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.Last, intOldValue, CInt(intValue), intOrientation))
        Else
            MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.LargeIncrement, intOldValue, CInt(intValue), intOrientation))
        End If
    End Sub

    ''' <summary>
    ''' With SmallChange 5, 98 becomes 103, is clamped to 100 and reports Last.
    ''' </summary>
    Public Sub SmallIncrement()
        Dim intOldValue As Integer = CInt(intValue)
        If (intValue < intMax) Then intValue += intSmallStep
        If (intValue > intMax) Then
            intValue = intMax
            MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.Last, intOldValue, CInt(intValue), intOrientation))
        Else
            MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.SmallIncrement, intOldValue, CInt(intValue), intOrientation))
        End If
    End Sub

    Public Sub SmallDecrement()
        Dim intOldValue As Integer = CInt(intValue)
        If (intValue > intMin) Then intValue -= intSmallStep
        If (intValue < intMin) Then
            intValue = intMin
            MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.First, intOldValue, CInt(intValue), intOrientation))
        Else
            MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.SmallDecrement, intOldValue, CInt(intValue), intOrientation))
        End If
    End Sub

    ''' <summary>
    ''' Mirror of Increment: 10 - 20 = -10 clamps to 0 with First. At Minimum it raises
    ''' LargeDecrement with no change.
    ''' </summary>
    Public Sub Decrement()
        Dim intOldValue As Integer = CInt(intValue)
        If (intValue > intMin) Then intValue -= intStep
        If (intValue < intMin) Then
            intValue = intMin
            MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.First, intOldValue, CInt(intValue), intOrientation))
        Else
            MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.LargeDecrement, intOldValue, CInt(intValue), intOrientation))
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Draws an inset border in ForeColor around the whole control rectangle.
    ''' </summary>
    Protected Overridable Sub Redraw(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim myGraphics As Graphics = e.Graphics
        Dim myRectangle As Rectangle = New Rectangle(0, 0, Width, Height)
        ControlPaint.DrawBorder(myGraphics, myRectangle, ForeColor, ButtonBorderStyle.Inset)
    End Sub

    ''' <summary>
    ''' Empty here, so the thumb only moves in bars that override it.
    ''' </summary>
    Protected Overridable Sub SetMidButtonLocation()
    End Sub

    ''' <summary>
    ''' Delta is positive when the wheel rolls away from the user, and that lowers the value: one
    ''' 120 notch with LargeChange 20 subtracts 24. Unlike Increment, the change is applied first
    ''' and clamped after, so 10 - 24 = -14 becomes 0 with First.
    ''' </summary>
    Protected Sub On_MouseScroll(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        Dim intOldValue As Integer = CInt(intValue)
        intValue -= (e.Delta() * intStep / 100)
        If (intValue < intMin) Then
            intValue = intMin
            MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.First, intOldValue, CInt(intValue), intOrientation))
        ElseIf (intValue > intMax) Then
            intValue = intMax
            MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.Last, intOldValue, CInt(intValue), intOrientation))
        Else
            ' Inside the limits, the sign of Delta picks the event: positive means the value fell,
            ' so LargeDecrement is raised.
            If (e.Delta() > 0) Then
                MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.LargeDecrement, intOldValue, CInt(intValue), intOrientation))
            Else
                MyBase.OnScroll(New ScrollEventArgs(ScrollEventType.LargeIncrement, intOldValue, CInt(intValue), intOrientation))
            End If
        End If
        SetMidButtonLocation()
    End Sub

End Class
