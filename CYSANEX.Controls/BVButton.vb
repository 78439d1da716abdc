Option Strict On
Option Explicit On 


Imports CYSANEX.Core
Imports System.Drawing


''' <summary>
''' A user control that paints either the assigned image or a standard caption or scroll-arrow
''' glyph, and shows a pushed state while pressed.
''' </summary>
Public Class BVButton
    Implements CYSANEX.Core.IGraphics

    '
    'Botón general, o de control genérico
    '
    'Estilos
    '   Triangulos
    '   Botones-scroll derecho, izquierdo, abajo, arriba.
    '   Botones caption : cerrar, ayuda, maximizar, minimizar, restaurar.
    '
    ' implementa las siguientes funcionalidades:
    '  Imprimir icono - o personalizar el que ya tiene
    '

    'Estilos para stCaptionStyleButton
    Enum BtnStyle
        ''' <summary>
        ''' Values below 10 draw as caption buttons and values 10 to 19 as scroll buttons, as Draw
        ''' tests, so renumbering moves a style to the other glyph family. Max and Min follow on as
        ''' 14 and 15, so they draw as scroll buttons.
        ''' </summary>
        Minimize '= 0
        Maximize
        Close
        Help
        Restore

        'scroll bars
        TriangleDown = 10
        TriangleUp
        TriangleLeft
        TriangleRight
        Max
        Min

    End Enum

#Region "declaración de variables"
    ''' <summary>
    ''' With the parameterless constructor this stays 0, which is Minimize.
    ''' </summary>
    Protected intStyle As BtnStyle           'Estilo de esto
    Protected intIcon As Image                  'ícono que le muestra
    Protected intToolTipTex As String
    Protected intbrush As SolidBrush
    Protected intBtnState As ButtonState
    Protected intReleasedState As ButtonState
    Protected intButtonStyle As EButtonStyle
    Protected intPushed As Boolean
    Protected intPushedIcon As Image
    Protected WithEvents intHost As Control
#End Region

#Region "métodos constructores"
    Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Me.Initialize()
    End Sub

    Public Sub New(ByVal Style As BtnStyle)
        MyBase.New()
        Me.InitializeComponent()
        Me.intStyle = Style
        Me.Initialize()
    End Sub

    ''' <summary>
    ''' The file is looked up in the current directory. When it is not found, the button falls back
    ''' to the Close glyph and keeps its current size.
    ''' </summary>
    Public Sub New(ByVal ImageName As String)
        MyBase.New()
        Me.InitializeComponent()

        'le presenta la imagen solicitada
        'verifica si existe, o, si no tiene imagen
        If Dir(Environment.CurrentDirectory & "\" & ImageName, FileAttribute.Archive) = ImageName Then
            Me.intIcon = New Bitmap(ImageName)
            Me.Size = Me.intIcon.Size
        Else
            Me.intStyle = BtnStyle.Close
        End If

        Me.Initialize()
    End Sub

    ''' <summary>
    ''' A button that its host paints, by forwarding its Paint to Redraw, and clicks, through its
    ''' own mouse clicks at the button's place. Image shows while not pushed, PushedImage while
    ''' pushed.
    ''' </summary>
    Public Sub New(ByVal Host As Control, ByVal Location As Point, ByVal Image As Bitmap, ByVal PushedImage As Bitmap)
        MyBase.New()
        Me.intHost = Host
        Me.intIcon = Image
        Me.intPushedIcon = PushedImage
        Me.Bounds = New Rectangle(Location, Image.Size)
        Me.Initialize()
    End Sub

    ''' <summary>
    ''' Every constructor calls this once, so Redraw is attached to Paint only once. Redraw gives the
    ''' fill brush the BackColor of the moment.
    ''' </summary>
    Protected Sub Initialize()
        Me.intbrush = New SolidBrush(Me.BackColor)
        Me.intBtnState = ButtonState.Normal

        AddHandler Me.Paint, AddressOf Me.Redraw
    End Sub
#End Region

#Region "poperties"
    Public Property Icon() As Image
        Get
            Return Me.intIcon
        End Get
        Set(ByVal Value As Image)
            Me.intIcon = Value
            Me.Refresh()
        End Set
    End Property
    Public Property Style() As BtnStyle
        Get
            Return Me.intStyle
        End Get
        Set(ByVal Value As BtnStyle)
            Me.intStyle = Value
            Me.Refresh()
        End Set
    End Property
    Public Property BtnState() As ButtonState
        Get
            Return Me.intBtnState
        End Get
        Set(ByVal Value As ButtonState)
            Me.intBtnState = Value
            Me.Refresh()
        End Set
    End Property
    Public Property ButtonStyle() As EButtonStyle
        Get
            Return Me.intButtonStyle
        End Get
        Set(ByVal Value As EButtonStyle)
            Me.intButtonStyle = Value
        End Set
    End Property
    ''' <summary>
    ''' The icon and the pushed image change places, so the icon shows the current state.
    ''' </summary>
    Public Property Pushed() As Boolean
        Get
            Return Me.intPushed
        End Get
        Set(ByVal Value As Boolean)
            If Me.intPushed <> Value Then
                Me.intPushed = Value
                Dim img As Image = Me.intIcon
                Me.intIcon = Me.intPushedIcon
                Me.intPushedIcon = img
            End If
        End Set
    End Property
    Public Property ToolTipTex() As String
        Get
            Return Me.intToolTipTex
        End Get
        Set(ByVal value As String)
            Me.intToolTipTex = value
        End Set
    End Property
#End Region

#Region "Event functions"
    'retorna la equivalencia en el tipo de botón existente en windows.
    Protected Sub RetrieveEquivalence(ByVal InStyle As BtnStyle, ByRef OutStyle As Integer)
        ' Values match the CaptionButton enum (Close 0, Minimize 1, Maximize 2, Restore 3, Help 4)
        ' and the ScrollButton enum (Up 0, Down 1, Left 2, Right 3). A style not listed leaves
        ' OutStyle as it was passed in.
        If InStyle = BtnStyle.TriangleDown Then OutStyle = ScrollButton.Down
        If InStyle = BtnStyle.TriangleUp Then OutStyle = ScrollButton.Up
        If InStyle = BtnStyle.TriangleLeft Then OutStyle = ScrollButton.Left
        If InStyle = BtnStyle.TriangleRight Then OutStyle = ScrollButton.Right
        If InStyle = BtnStyle.Min Then OutStyle = ScrollButton.Min
        If InStyle = BtnStyle.Max Then OutStyle = ScrollButton.Max

        If InStyle = BtnStyle.Maximize Then OutStyle = CaptionButton.Maximize
        If InStyle = BtnStyle.Minimize Then OutStyle = CaptionButton.Minimize
        If InStyle = BtnStyle.Close Then OutStyle = CaptionButton.Close
        If InStyle = BtnStyle.Restore Then OutStyle = CaptionButton.Restore
        If InStyle = BtnStyle.Help Then OutStyle = CaptionButton.Help

    End Sub

    'Dibuja el estilo del botón
    Protected Sub Draw(ByVal g As Graphics, ByVal Location As Point, ByVal Style As BtnStyle, ByVal BtnState As ButtonState)
        ' Starts at 0, so an unmapped style draws as Close or Up.
        Dim x As Integer

        RetrieveEquivalence(Style, x)

        ' Styles from 20 up get no glyph, only the background fill done by the caller.
        If Style < 10 Then
            System.Windows.Forms.ControlPaint.DrawCaptionButton(g, Location.X, Location.Y, Me.Width, Me.Height, CType(x, System.Windows.Forms.CaptionButton), BtnState)
        ElseIf Style < 20 Then
            System.Windows.Forms.ControlPaint.DrawScrollButton(g, Location.X, Location.Y, Me.Width, Me.Height, CType(x, System.Windows.Forms.ScrollButton), BtnState)
        Else
        End If
    End Sub


    Public Sub Redraw(ByVal sender As Object, ByVal P As System.Windows.Forms.PaintEventArgs) Implements IGraphicsBase.Redraw
        Dim equivalence As Integer
        Dim origin As Point
        Me.intbrush.Color = Me.BackColor

        ' When another control forwards its Paint here, drawing happens at this button's Location
        ' in that control's coordinates. On its own Paint it draws from the origin.
        If sender IsNot Me Then
            'dibujar la imagen
            If Not (Me.intIcon Is Nothing) Then
                P.Graphics.DrawImage(Me.intIcon, Me.Location.X, Me.Location.Y)
            Else
                'borramos
                P.Graphics.FillRectangle(Me.intbrush, Me.Location.X, Me.Location.Y, Me.Width, Me.Height)

                'dibujamos el botón
                Me.RetrieveEquivalence(Me.intStyle, equivalence)
                Me.Draw(P.Graphics, Me.Location, Me.intStyle, Me.intBtnState)
            End If

        Else

            If Not Me.intIcon Is Nothing Then
                P.Graphics.DrawImage(Me.intIcon, 0, 0)
            Else
                origin = New Point(0, 0)
                P.Graphics.FillRectangle(Me.intbrush, 0, 0, Me.Width, Me.Height)
                Me.Draw(P.Graphics, origin, Me.intStyle, Me.intBtnState)
            End If

        End If
    End Sub

    ''' <summary>
    ''' The release gives back the state the button had before the press, Normal or the Flat a
    ''' designer set.
    ''' </summary>
    Protected Sub On_MouseDown(ByVal sender As Object, ByVal m As MouseEventArgs) Handles Me.MouseDown
        Me.intReleasedState = Me.intBtnState
        Me.intBtnState = ButtonState.Pushed
        Me.Refresh()
    End Sub
    Protected Sub On_MouseUp(ByVal sender As Object, ByVal m As MouseEventArgs) Handles Me.MouseUp
        Me.intBtnState = Me.intReleasedState
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' A click of the host on this button flips a toggle, repaints the button there and raises
    ''' Click.
    ''' </summary>
    Protected Sub On_HostMouseClick(ByVal sender As Object, ByVal m As MouseEventArgs) Handles intHost.MouseClick
        If Me.Bounds.Contains(m.Location) Then
            If Me.intButtonStyle = EButtonStyle.BVToggle Then Me.Pushed = Not Me.Pushed
            Me.intHost.Invalidate(Me.Bounds)
            Me.OnClick(m)
        End If
    End Sub

    Public Overrides Sub Refresh() Implements IGraphics.Refresh
        MyBase.Refresh()
    End Sub
#End Region

End Class

''' <summary>
''' BVToggle makes a BVButton flip Pushed on each click.
''' </summary>
Public Enum EButtonStyle
    BVPush
    BVToggle
End Enum
