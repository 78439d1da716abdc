' Holds the state of one toolbar button (its style, images, pushed state, menu and tooltip text),
' which the owning band reads to lay out, paint and handle clicks. Setters for values that change
' the picture repaint the parent toolbar, and only when the value actually changes. Each button
' takes a number from a counter shared by all buttons.
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports BVMath
Imports CYSANEX.Core.Counter
Imports CYSANEX.Core

<Designer("BVToolBarButtonDesigner")> _
<CLSCompliant(True)> _
<DesignTimeVisible(False)> _
Partial Public Class BVToolBarButton
    Inherits BVToolBarObjectBase

    Protected intDropDownMenu As Menu
    Protected intImageIndex As Integer
    Protected intPushedImageIndex As Integer
    Protected intPartialPush As Boolean
    Protected intPushed As Boolean
    Protected intStyle As ToolBarButtonStyle
    Protected intText As String
    Protected intToolTipText As String

    ''' <summary>
    ''' Shared by every button, so ids keep counting across all instances.
    ''' </summary>
    Protected Shared intId As New Counter
    Protected intIdint As Integer

    Public Sub New()
        MyBase.New()
        Initialize()
        ' Runs after Initialize so the id is already set: the default name is the type's full name
        ' with the id appended.
        MyBase.intName = Me.GetType.ToString & intIdint
    End Sub

    ''' <summary>
    ''' A named button still takes an id from the counter.
    ''' </summary>
    Public Sub New(ByVal Name As String)
        MyBase.New()
        MyBase.Name = Name
        Initialize()
    End Sub

    ''' <summary>
    ''' Takes the next id; no image, no pushed image, and the PushButton style.
    ''' </summary>
    Protected Sub Initialize()
        intIdint = CInt(intId.Increment())
        intImageIndex = -1
        intPushedImageIndex = -1
        intStyle = ToolBarButtonStyle.PushButton
    End Sub

    ''' <summary>
    ''' Read by the band when the arrow part of a drop-down is pressed; setting it repaints nothing.
    ''' </summary>
    Public Property DropDownMenu() As Menu
        Get
            Return intDropDownMenu
        End Get
        Set(ByVal Value As Menu)
            intDropDownMenu = Value
        End Set
    End Property

    ''' <summary>
    ''' -1 means no image; the band also skips any index outside its image list.
    ''' </summary>
    Public Property ImageIndex() As Integer
        Get
            Return intImageIndex
        End Get
        Set(ByVal Value As Integer)
            If intImageIndex <> value Then
                intImageIndex = Value
                If Not intParent Is Nothing Then intParent.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Used instead of ImageIndex while an enabled toggle button is pushed.
    ''' </summary>
    Public Property PushedImageIndex() As Integer
        Get
            Return intPushedImageIndex
        End Get
        Set(ByVal Value As Integer)
            If intPushedImageIndex <> value Then
                intPushedImageIndex = Value
                If Not intParent Is Nothing Then intParent.Refresh()
            End If
        End Set
    End Property


    Public Property PartialPush() As Boolean
        Get
            Return intPartialPush
        End Get
        Set(ByVal Value As Boolean)
            intPartialPush = Value
        End Set
    End Property

    ''' <summary>
    ''' The band flips this on each press of a ToggleButton and paints a pushed toggle as pressed.
    ''' </summary>
    Public Property Pushed() As Boolean
        Get
            Return intPushed
        End Get
        Set(ByVal Value As Boolean)
            If intPushed <> value Then
                intPushed = Value
                If Not intParent Is Nothing Then intParent.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decides how the band sizes, paints and handles this button.
    ''' </summary>
    Public Property Style() As ToolBarButtonStyle
        Get
            Return intStyle
        End Get
        Set(ByVal Value As ToolBarButtonStyle)
            If intStyle <> Value Then
                intStyle = Value
                If Not intParent Is Nothing Then intParent.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The id from the shared counter, not the button's position in its collection.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property Index() As Integer
        Get
            Return intIdint
        End Get
    End Property

    Public Property Text() As String
        Get
            Return intText
        End Get
        Set(ByVal Value As String)
            intText = Value
        End Set
    End Property

    ''' <summary>
    ''' The band shows this after a delay when the pointer rests on the button; empty text or
    ''' Nothing shows no tooltip.
    ''' </summary>
    Public Property ToolTipText() As String
        Get
            Return intToolTipText
        End Get
        Set(ByVal Value As String)
            intToolTipText = value
        End Set
    End Property

    ''' <summary>
    ''' Set by the band's layout as an absolute position on the toolbar.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property Location() As Point
        Get
            Return intRec.Location
        End Get
        Set(ByVal Value As Point)
            intRec.Location = Value
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Width() As Integer
        Get
            Return intRec.Width
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Height() As Integer
        Get
            Return intRec.Height
        End Get
    End Property

    ''' <summary>
    ''' Draws a plain frame over the whole rectangle, inactive when disabled.
    ''' </summary>
    Public Overrides Sub Redraw(ByVal sender As Object, ByVal P As PaintEventArgs)
        If intEnabled Then
            ControlPaint.DrawButton(P.Graphics, intRec, ButtonState.Normal)
        Else
            ControlPaint.DrawButton(P.Graphics, intRec, ButtonState.Inactive)
        End If
    End Sub


End Class
