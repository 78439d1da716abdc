' Shows a text tooltip inside a PopUpForm: the control adds itself to the form, and both the
' control and the form paint through Redraw. On each paint, a TextArrayWrapper wraps the text
' against the graphics and font. When AutoReSize is on, the wrapped size becomes the control size,
' and OnResize then fits the popup form, wrap width and close button to it. A timer hides the
' popup after Delay, and an interval of 1 means it stays until closed. Setting Parent makes
' Location relative to that control, and that control's disposal disposes the popup through
' DeInitialize.
Imports CYSANEX.Core

<CLSCompliant(True)> Public Class ToolTipText

#Region " Private Fields "

    ''' <summary>
    ''' Form that holds this control and is what Show and Hide actually display; Initialize creates
    ''' it and DeInitialize disposes it.
    ''' </summary>
    Protected WithEvents intPopUpFrm As PopUpForm

    ''' <summary>
    ''' Outline pen used for both the square Default border and the rounded Info border.
    ''' </summary>
    Protected intPen As Pen
    Protected intPenTckr As Pen
    Protected intBrushFont As SolidBrush
    Protected intFont As Font
    Protected img As Image
    Protected intShowTracker As Boolean
    Protected intToolTipStyle As eToolTipStyle
    Protected intUseDefaultColors As Boolean
    Protected intAutoReSize As Boolean

    ''' <summary>
    ''' An interval of 1 marks permanent mode: Show does not start the timer and Delay reads back
    ''' -1.
    ''' </summary>
    Protected WithEvents intTimer As Timer
    Protected WithEvents ctrl As Control
    Protected TxtWrapp As TextArrayWrapper
    ''' <summary>
    ''' Corner radius in pixels for the rounded Info outline.
    ''' </summary>
    Protected intRadio As Integer = 10
    Dim TackingArea As System.Drawing.Rectangle

#End Region

#Region " Constructors "

    Sub New()
        MyBase.New()
        InitializeComponent()
        Initialize()
    End Sub

    ''' <summary>
    ''' Parent is set before Initialize, so the given control's Disposed event is hooked first.
    ''' </summary>
    Sub New(ByVal ParentControl As Control)
        MyBase.New()
        InitializeComponent()
        Me.Parent = ParentControl
        Initialize()
    End Sub

    ''' <summary>
    ''' Order matters here. The pens must exist before SetDefaultColors, because the BackColor
    ''' setter ignores values while intPen is Nothing. The popup form must exist before this control
    ''' is added to it and before any resize reaches OnResize.
    ''' </summary>
    Protected Overridable Sub Initialize()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

        intPopUpFrm = New PopUpForm
        intPopUpFrm.Name = "ToolTipText"
        intPopUpFrm.Text = "ToolTipText"

        Me.Text = "ToolTipText"

        intPen = New Pen(Color.DarkGray)
        intPenTckr = New Pen(Color.DarkGray)

        intBrushFont = New SolidBrush(Color.Black)

        intFont = New Font("Arial", 10)

        intTimer = New Timer()
        intTimer.Interval = 1 'inf

        TxtWrapp = New TextArrayWrapper()
        TxtWrapp.Bounds = New Rectangle(Me.Location.X + 10, Me.Location.Y + 30, Me.Width - 20, Me.Height) 'hacer lugar para los bitmaps y para mostrar facilmente un area que excluyendo los bitmaps

        intUseDefaultColors = True

        intPopUpFrm.Controls.Add(Me)

        intPopUpFrm.Size = Me.Size

        SetDefaultColors()

        intAutoReSize = True

    End Sub

    ''' <summary>
    ''' Runs when the Parent control is disposed. It unhooks the paint handler, disposes the popup
    ''' form, and releases the Parent link along with its Disposed subscription.
    ''' </summary>
    Protected Overridable Sub DeInitialize()
        RemoveHandler intPopUpFrm.Paint, AddressOf Me.Redraw
        intPopUpFrm.Dispose()
        intPopUpFrm = Nothing
        If Not ctrl Is Nothing Then RemoveHandler ctrl.Disposed, AddressOf Ctrl_Dispose
        ctrl = Nothing
    End Sub

    Protected Sub Ctrl_Dispose(ByVal sender As Object, ByVal e As EventArgs)
        DeInitialize()
    End Sub

#End Region

#Region " Properties "

    Public Property ShowCloseButton() As Boolean
        Get
            Return BtnClose.Visible
        End Get
        Set(ByVal Value As Boolean)
            BtnClose.Visible = Value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Seconds, stored in the timer as milliseconds. Zero or less selects permanent mode and reads
    ''' back as -1; values under 0.1 become 100 ms. Otherwise 2.5 becomes 2500, and a stored 2500
    ''' reads back as 2.5.
    ''' </summary>
    Public Property Delay() As Single 'in segunds
        Get
            If intTimer.Interval = 1 Then
                Return -1
            Else
                Return intTimer.Interval / 1000
            End If
        End Get
        Set(ByVal Value As Single)
            If Value <= 0 Then
                intTimer.Interval = 1 'permanent mode
            ElseIf Value < 0.1 Then
                intTimer.Interval = 100 'this is the minimun
            Else
                intTimer.Interval = (Value * 1000)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets the popup form's color rather than the base control's. While intPen is Nothing, that is
    ''' before Initialize has run, assignments are ignored.
    ''' </summary>
    Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As Color)
            If Not intPen Is Nothing Then
                intPopUpFrm.BackColor = Value

                Me.Refresh()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Changing the style reapplies that style's default back color when UseDefaultColor is on,
    ''' then repaints.
    ''' </summary>
    Public Property ToolTipStyle() As eToolTipStyle
        Get
            Return intToolTipStyle
        End Get
        Set(ByVal Value As eToolTipStyle)
            If intToolTipStyle <> Value Then
                intToolTipStyle = Value
                If intUseDefaultColors Then SetDefaultColors()
                Me.Refresh()
            End If
        End Set
    End Property

    Public Property ShowTracker() As Boolean
        Get
            Return intShowTracker
        End Get
        Set(ByVal Value As Boolean)
            If intShowTracker <> Value Then
                intShowTracker = Value
                Me.Refresh()
            End If
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return img
        End Get
        Set(ByVal Value As Image)
            img = Value
        End Set
    End Property

    Public Property AutoReSize() As Boolean
        Get
            Return intAutoReSize
        End Get
        Set(ByVal Value As Boolean)
            intAutoReSize = Value
        End Set
    End Property

    ''' <summary>
    ''' The text lives in the wrapper, not in the base Text. Before the wrapper exists, reads return
    ''' an empty string and writes are dropped.
    ''' </summary>
    Public Overloads Property Text() As String
        Get
            If TxtWrapp Is Nothing Then
                Return ""
            Else
                Return TxtWrapp.Text
            End If

        End Get
        Set(ByVal Value As String)
            If TxtWrapp Is Nothing Then
            Else
                TxtWrapp.Text = Value
                Me.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Moves the Disposed subscription to the new control, so only the current Parent's disposal
    ''' tears the popup down.
    ''' </summary>
    Public Overloads Property Parent() As Control
        Get
            Return ctrl
        End Get
        Set(ByVal Value As Control)
            If Not ctrl Is Nothing Then RemoveHandler ctrl.Disposed, AddressOf Ctrl_Dispose
            ctrl = Value
            If Not ctrl Is Nothing Then AddHandler ctrl.Disposed, AddressOf Ctrl_Dispose
        End Set
    End Property

    ''' <summary>
    ''' With a Parent, the point is read in that control's client coordinates and converted to
    ''' screen coordinates, so (0, 20) lands 20 pixels below the parent's client top-left. Without a
    ''' Parent, it is used as a screen point. The getter returns the screen position in both cases.
    ''' </summary>
    Public Overloads Property Location() As Point

        Get
            Return intPopUpFrm.Location
        End Get
        Set(ByVal Value As Point)
            If ctrl Is Nothing Then
                intPopUpFrm.Location = Value
            Else
                intPopUpFrm.Location = ctrl.PointToScreen(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turning this on applies the style's default color at once; turning it off keeps whatever
    ''' color is current.
    ''' </summary>
    Public Property UseDefaultColor() As Boolean
        Get
            Return intUseDefaultColors
        End Get
        Set(ByVal Value As Boolean)
            intUseDefaultColors = Value
            If intUseDefaultColors Then SetDefaultColors()
        End Set
    End Property

#End Region

#Region " Methods "

    Enum eToolTipStyle
        [Default]
        Info
    End Enum

    ''' <summary>
    ''' Runs for both the control's and the form's Paint event, and draws nothing when the text is
    ''' Nothing or empty.
    ''' </summary>
    Protected Overridable Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs) Handles Me.Paint, intPopUpFrm.Paint
        Dim y As Integer
        If TxtWrapp.Text Is Nothing Then
        ElseIf TxtWrapp.Text Is String.Empty Then
        Else
            ' A 25 by 25 image is drawn at (10, 10) and the text then starts at y 40 below it;
            ' without an image, the text starts at y 0.
            If Not img Is Nothing Then
                y = 10
                p.Graphics.DrawImage(img, 10, y, 25, 25)
                y = 40
            End If
            TxtWrapp.Y = y
            TxtWrapp.WrappText(p.Graphics, intFont)
            ' Setting the size here raises OnResize, which resizes the popup form and moves the
            ' close button.
            If intAutoReSize Then
                Me.Height = TxtWrapp.WrappedTextHeight
                Me.Width = TxtWrapp.WrappWidth
            End If

            Select Case intToolTipStyle


                Case eToolTipStyle.Default
                    'Draw the outline of the form
                    p.Graphics.DrawLine(intPen, 0, 0, Me.Width, 0)
                    p.Graphics.DrawLine(intPen, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
                    p.Graphics.DrawLine(intPen, 0, Me.Height - 1, Me.Width, Me.Height - 1)
                    p.Graphics.DrawLine(intPen, 0, 0, 0, Me.Height)

                ' Info style draws four quarter arcs of radius intRadio, clockwise from the
                ' top-left at 180 degrees, joined by straight edges. With Width 200 and radius 10,
                ' the top-right arc's box starts at x 179.
                Case Else
                    'Draw the outline of the form
                    p.Graphics.DrawArc(intPen, 0, 0, 2 * intRadio, 2 * intRadio, 180, 90)
                    p.Graphics.DrawLine(intPen, intRadio, 0, Me.Width - intRadio, 0)
                    p.Graphics.DrawArc(intPen, Me.Width - 2 * intRadio - 1, 0, 2 * intRadio, 2 * intRadio, 270, 90)
                    p.Graphics.DrawLine(intPen, intRadio, Me.Height - 1, Me.Width - intRadio, Me.Height - 1)
                    p.Graphics.DrawArc(intPen, Me.Width - 2 * intRadio - 1, Me.Height - 2 * intRadio - 1, 2 * intRadio, 2 * intRadio, 0, 90)
                    p.Graphics.DrawLine(intPen, Me.Width - 1, intRadio, Me.Width - 1, Me.Height - intRadio)
                    p.Graphics.DrawArc(intPen, 0, Me.Height - 2 * intRadio - 1, 2 * intRadio, 2 * intRadio, 90, 90)
                    p.Graphics.DrawLine(intPen, 0, intRadio, 0, Me.Height - intRadio)

            End Select

            TxtWrapp.Draw(p.Graphics, intFont, intBrushFont)

            If intShowTracker Then
                Dim pn As Pen
                pn = New Pen(Color.Gray)
                pn.Width = 1

                y = 10

                Dim x1, x2 As Integer
                x1 = Me.Width - 100
                If BtnClose.Visible Then
                    x2 = BtnClose.Location.X - 4 'be carefull, is hidden behin the close button
                Else
                    x2 = Me.Width - 4 'be carefull, can exced the form borders if the screen is very big
                End If

                p.Graphics.DrawLine(pn, x1, y, x2, y)
                x1 += 2 : y += 4 : p.Graphics.DrawLine(pn, x1, y, x2, y)
                x1 += 2 : y += 4 : p.Graphics.DrawLine(pn, x1, y, x2, y)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Goes through the BackColor override, so it colors the popup form: white for Default, the
    ''' system info color for Info.
    ''' </summary>
    Sub SetDefaultColors()
        If intToolTipStyle = eToolTipStyle.Default Then
            Me.BackColor = Color.White
        Else
            Me.BackColor = System.Drawing.SystemColors.Info
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when there is no text. The timer starts only outside permanent mode, and focus
    ''' is handed back to Parent, or failing that to the parent form.
    ''' </summary>
    Public Shadows Sub Show()
        If (TxtWrapp.Text Is Nothing) Or (TxtWrapp.Text Is String.Empty) Then
            Exit Sub
        Else

            MyBase.Show()
            intPopUpFrm.Show()

            If intTimer.Interval > 1 Then intTimer.Start()

            If Not Parent Is Nothing Then
                Parent.Focus()
            ElseIf Not Me.ParentForm Is Nothing Then
                Me.ParentForm.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer first, so a later Show restarts a full countdown; hiding the form hides this
    ''' control with it.
    ''' </summary>
    Public Shadows Sub Hide()
        intTimer.Stop()
        intPopUpFrm.Hide()
    End Sub

    ''' <summary>
    ''' Guarded because resizes can arrive before Initialize creates the popup form. It keeps the
    ''' form's client area equal to the control, the wrap width equal to the control width, and the
    ''' close button 10 pixels in from the top-right corner.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        If Not intPopUpFrm Is Nothing Then
            intPopUpFrm.ClientSize = Me.Size
            TxtWrapp.WrappWidth = Me.Width
            BtnClose.Location = New Point(Me.Width - BtnClose.Width - 10, 10)
        End If

    End Sub

#End Region

#Region " Handlers "

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The timer is stopped before hiding, so each Show produces a single tick.
    ''' </summary>
    Protected Sub OnTick(ByVal sender As Object, ByVal e As EventArgs) Handles intTimer.Tick
        intTimer.Stop()
        Me.Hide()
    End Sub

#End Region

End Class
