' A numeric up-down control that holds a Single value inside a Min–Max range and is driven by two
' step buttons or by an overlay text box. UpButton and DownButton compute a candidate value
' according to StepType, either a linear step or a BVStepUtil routine. Every change, including
' typed input, goes through the Value setter, which clamps or wraps the number, rebuilds Text with
' BVStrMath.Multiplos and repaints. The string properties parse their input with
' BVStrMath.DecodeMultiplos and check the shared BVStrMath.Error flag afterwards. A message box
' appears on a parse error only when EnableMessages is set.
Imports System.ComponentModel
Imports CYSANEX.Core
Imports CYSANEX.Math
<System.ComponentModel.DefaultProperty("Value")> _
Public Class AdvNumericUpDown
    Inherits System.Windows.Forms.UserControl


    Protected intBrushText As System.Drawing.Brush
    Protected intbrush As System.Drawing.SolidBrush
    Protected intPen As System.Drawing.Pen
    Protected intFont As Font
    Protected intTextAlign As System.Windows.Forms.HorizontalAlignment
    ''' <summary>
    ''' Min and Max bound Value; the Minimum and Maximum setters keep Min below Max by pushing the
    ''' opposite bound one Increment away when needed.
    ''' </summary>
    Private Min As Single
    Private Max As Single
    Private intValue As Single
    ''' <summary>
    ''' Re-entrancy guard for the Value setter: any assignment made while a set is already in
    ''' progress is dropped.
    ''' </summary>
    Private BlnRunning As Boolean
    Private IntIncrement As Single
    Private Cyclic As Boolean
    ''' <summary>
    ''' Positive threshold passed to the exponential step routines; the setters keep it positive
    ''' and, when Min is positive, no larger than Min.
    ''' </summary>
    Private Min2SignChange As Single
    Private intStepType As CYSANEX.Math.TypeOfIncrement
    Private EnableMessages As Boolean
    Private Result As UpDwnStates
    ''' <summary>
    ''' Scratch value shared by the string setters; it holds the last parsed number.
    ''' </summary>
    Private valTmp As Single

#Region " Constructors & Initializer "
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        Initialize()
    End Sub
    ''' <summary>
    ''' Brushes and pen are built from the colours current at this call; the defaults are range
    ''' 0–100, step 1, value 10, linear stepping and messages off.
    ''' </summary>
    Public Sub Initialize()
        Me.BackColor = Color.White
        intbrush = New System.Drawing.SolidBrush(BackColor)      'Crea pincel para dibujar
        intBrushText = New System.Drawing.SolidBrush(ForeColor)  'Crea pincel para dibujar TEXTO
        intFont = New Font("Arial", 10) 'Crea font para dibujar texto
        intPen = New Pen(ForeColor)
        intTextAlign = HorizontalAlignment.Center
        Min = 0
        Max = 100
        IntIncrement = 1
        intValue = 10
        intStepType = CYSANEX.Math.TypeOfIncrement.Linear
        Min2SignChange = 0.1
        Cyclic = False
        EnableMessages = False
    End Sub
#End Region

#Region " Control's Properties required "

    '- Value
    <Description("Valor numerico del control"), _
     RefreshProperties(RefreshProperties.All), _
     DefaultValue("10"), _
     Category("Caracteristicas Numericas")> _
    Public Property Value() As Single
        Get
            Return intValue
        End Get
        Set(ByVal Value As Single)
            ' With Min 0 and Max 100, assigning 120 gives 100, or 0 when Cyclic; assigning -5
            ' gives 0, or 100 when Cyclic. Wrapping jumps to the opposite bound and ignores the
            ' size of the excess.
            If Not BlnRunning Then
                BlnRunning = True
                If Value < Min Then
                    If Cyclic Then intValue = Max Else intValue = Min
                ElseIf Value > Max Then
                    If Cyclic Then intValue = Min Else intValue = Max
                Else
                    intValue = Value
                End If
                ' Text is rebuilt only from the accepted value, so UpdateEditText can parse it
                ' back.
                ValueToText(intValue)
                BlnRunning = False
                Refresh()
            End If
        End Set
    End Property
    Protected Sub ValueToText(ByVal value As Single)
        Text = BVStrMath.Multiplos(value, 5, BVStrMath.TypeOfDecimales.TCifrasSignificativas)
    End Sub
    <Description("Gets/sets the type of Increment.")> _
    Public Property StepType() As CYSANEX.Math.TypeOfIncrement
        Get
            Return intStepType
        End Get
        Set(ByVal Value As CYSANEX.Math.TypeOfIncrement)
            intStepType = Value
        End Set
    End Property
    Public Property MinValToSignChange() As String
        Get
            Return BVStrMath.Multiplos(Min2SignChange, 4, BVStrMath.TypeOfDecimales.TCifrasSignificativas)
        End Get
        Set(ByVal Value As String)
            ' BVStrMath.Error is read after the call, so it must be tested before valTmp is used.
            valTmp = BVStrMath.DecodeMultiplos(Value)
            If BVStrMath.Error Then
                Result = UpDwnStates.EParseError
                SendMessage()
            Else
                ' Only positive thresholds are kept, and with a positive Min the threshold must
                ' not exceed it. With Min 5, "3" is kept and "8" is silently ignored; with Min
                ' -10, any positive value is kept.
                If valTmp > 0 Then
                    If (Min > 0 And valTmp <= Min) Or Min <= 0 Then
                        Min2SignChange = valTmp
                    End If
                End If
            End If
        End Set
    End Property
    Public Property Minimum() As String
        Get
            Return BVStrMath.Multiplos(Min, 2, BVStrMath.TypeOfDecimales.TCifrasSignificativas)
        End Get
        Set(ByVal Value As String)
            valTmp = BVStrMath.DecodeMultiplos(Value)
            If BVStrMath.Error Then
                Result = UpDwnStates.EParseError
                SendMessage()
            Else
                ' With Max 100 and Increment 1, setting Minimum to "150" first moves Max to 151,
                ' then Min becomes 150.
                If valTmp >= Max Then Max = (valTmp + IntIncrement)
                Min = valTmp
                ' Keeps the sign-change threshold within the same rule that the MinValToSignChange
                ' setter applies.
                If Min > 0 And Min2SignChange > Min Then Min2SignChange = Min
            End If
        End Set
    End Property
    Public Property Maximum() As String
        Get
            Return BVStrMath.Multiplos(Max, 2, BVStrMath.TypeOfDecimales.TCifrasSignificativas)
        End Get
        Set(ByVal Value As String)
            valTmp = BVStrMath.DecodeMultiplos(Value)
            If BVStrMath.Error Then
                Result = UpDwnStates.EParseError
                SendMessage()
            Else
                ' With Min 0 and Increment 1, setting Maximum to "-5" gives Min -6 and Max -5.
                If valTmp <= Min Then Min = (valTmp - IntIncrement)
                Max = valTmp
            End If
        End Set
    End Property
    Public Property Increment() As String
        Get
            Return BVStrMath.Multiplos(IntIncrement, 2, BVStrMath.TypeOfDecimales.TCifrasSignificativas)
        End Get
        Set(ByVal Value As String)
            valTmp = BVStrMath.DecodeMultiplos(Value)
            If BVStrMath.Error Then
                Result = UpDwnStates.EParseError
                SendMessage()
            Else
                ' A zero or negative increment is ignored, so a linear step always moves the
                ' value.
                If valTmp > 0 Then IntIncrement = valTmp
            End If
        End Set
    End Property
    Public Property TextAlign() As System.Windows.Forms.HorizontalAlignment
        Get
            Return intTextAlign
        End Get
        Set(ByVal Value As System.Windows.Forms.HorizontalAlignment)
            intTextAlign = Value
            Refresh()
        End Set
    End Property
#End Region
#Region " Class's Functionality "
    ''' <summary>
    ''' The value is laid out in the area left of the buttons, which is Width minus BvBtnDown.Width
    ''' wide.
    ''' </summary>
    Private Sub Redraw(ByVal sender As Object, ByVal P As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim mySize As SizeF, mytextx, mytexty As Integer

        P.Graphics.FillRectangle(intbrush, New System.Drawing.Rectangle(0, 0, Width, Height))
        ControlPaint.DrawBorder3D(P.Graphics, 0, 0, Width - BvBtnDown.Width, Height, Border3DStyle.Flat)
        mySize = P.Graphics.MeasureString(CStr(intValue), intFont)
        If intTextAlign = HorizontalAlignment.Center Then
            ' With Width 100, a button width of 20 and text 30 wide, Center gives x = 0.5 * (100 -
            ' 20 - 30) = 25 and Right gives 100 - 20 - 30 - 1 = 49.
            mytextx = CInt(0.5 * (Width - BvBtnDown.Width - mySize.Width))
        ElseIf intTextAlign = HorizontalAlignment.Left Then
            mytextx = 1
        Else
            mytextx = CInt(Width - BvBtnDown.Width - mySize.Width - 1)
        End If
        ' With Height 20 and text 14 high, y = 3.
        mytexty = CInt((Height - mySize.Height) * 0.5)
        P.Graphics.DrawString(intValue.ToString, Me.intFont, Me.intBrushText, mytextx, mytexty)
    End Sub
    Private Sub SendMessage()
        ' Messages are off after Initialize, so parse errors stay silent unless EnableMessages is
        ' changed.
        If EnableMessages Then MsgBox("Correct and try again")
    End Sub
    Friend Enum UpDwnStates
        ENonInitialized
        EInitialized
        EError
        EParseError
    End Enum
    '*********************************************************************
    Protected Sub UpdateEditText()
        ' Parses the control's Text and assigns the result through Value so that clamping applies;
        ' CSng narrows the Double.
        Dim buffer As String
        Dim valor As Double
        buffer = Text
        valor = BVStrMath.DecodeMultiplos(buffer)
        If BVStrMath.Error Then
            Result = UpDwnStates.EParseError
            Call SendMessage()
        Else
            Value = CSng(valor)
        End If
    End Sub
    Protected Sub DownButton()
        Dim valor As Double

        ' The result always passes through Value, so bounds and Cyclic apply in every mode. A step
        ' type matching no Case leaves valor at 0, which is then clamped.
        Select Case intStepType

            Case CYSANEX.Math.TypeOfIncrement.Linear
                ' With intValue 10 and Increment 1 this gives 9; at Min 0 with Cyclic set, 0 - 1 =
                ' -1 wraps to Max.
                valor = intValue - IntIncrement

            Case CYSANEX.Math.TypeOfIncrement.Degrees45
                valor = BVStepUtil.UpDown45Degrees(intValue, False)

            Case CYSANEX.Math.TypeOfIncrement.Exponential
                valor = BVStepUtil.IncPosToFromNegExp(intValue, False, Min2SignChange)

            Case CYSANEX.Math.TypeOfIncrement.SameOrder
                valor = BVStepUtil.IncSameOrder(intValue, False, False)

            Case CYSANEX.Math.TypeOfIncrement.LowExponential
                valor = BVStepUtil.IncPosToFromNegLowExp(intValue, False, Min2SignChange)

            Case CYSANEX.Math.TypeOfIncrement.PowerOf2
                valor = BVStepUtil.GetPowerOf2(intValue, False)

        End Select
        Value = CSng(valor)
    End Sub
    Protected Sub UpButton()
        Dim valor As Double

        ' Mirrors DownButton, passing True as the direction argument to the same routines.
        Select Case intStepType

            Case CYSANEX.Math.TypeOfIncrement.Linear
                valor = intValue + IntIncrement

            Case CYSANEX.Math.TypeOfIncrement.Degrees45
                valor = BVStepUtil.UpDown45Degrees(intValue, True)

            Case CYSANEX.Math.TypeOfIncrement.Exponential
                valor = BVStepUtil.IncPosToFromNegExp(intValue, True, Min2SignChange)

            Case CYSANEX.Math.TypeOfIncrement.SameOrder
                valor = BVStepUtil.IncSameOrder(intValue, True, False)

            Case CYSANEX.Math.TypeOfIncrement.LowExponential
                valor = BVStepUtil.IncPosToFromNegLowExp(intValue, True, Min2SignChange)

            Case CYSANEX.Math.TypeOfIncrement.PowerOf2
                valor = BVStepUtil.GetPowerOf2(intValue, True)

        End Select
        Value = CSng(valor)
    End Sub
    Public Sub On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' A click opens the overlay box with the current Text; only Enter commits the edit.
        TxtBx1.Text = Text
        TxtBx1.Visible = True
        TxtBx1.Focus()
    End Sub
    Public Sub On_TxtKeyDown(ByVal sender As Object, ByVal k As KeyEventArgs) Handles TxtBx1.KeyDown
        Dim valor As Single
        ' Enter parses the box and commits through Value, while bad input leaves the value
        ' unchanged; the box hides either way. Escape discards the edit.
        If k.KeyCode = Keys.Enter Then
            valor = BVStrMath.DecodeMultiplos(TxtBx1.Text)
            If BVStrMath.Error Then
                Result = UpDwnStates.EParseError
                SendMessage()
            Else
                Value = valor
            End If
            TxtBx1.Visible = False
        ElseIf k.KeyCode = Keys.Escape Then
            TxtBx1.Visible = False
        End If
    End Sub
    Public Sub On_TxtLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtBx1.Leave
        ' Losing focus hides the box without committing.
        TxtBx1.Visible = False
    End Sub
#End Region
#Region " Control's Events "
    Private Sub BvBtnDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BvBtnDown.Click
        Call DownButton()
        Refresh()
    End Sub
    Private Sub BvBtnUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BvBtnUp.Click
        Call UpButton()
        Refresh()
    End Sub
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' The buttons are resized only once the handle exists; each gets half the height minus 1
        ' so the two fit stacked, so Height 40 gives 19 each.
        If Created Then
            BvBtnDown.Height = CInt((Height / 2) - 1)
            BvBtnUp.Height = CInt((Height / 2) - 1)
        End If
    End Sub

#End Region

End Class
