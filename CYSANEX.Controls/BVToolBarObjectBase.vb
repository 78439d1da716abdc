' Holds what bands and buttons share: a name, an enabled flag, a visibility flag, a rectangle and
' the owning toolbar, with Redraw left for each kind to paint itself. The toolbar field is
' declared WithEvents so subclasses can handle its mouse events with Handles clauses. Changes to
' Enabled repaint the toolbar, while changes to Visible are only announced through
' VisibilityChange.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Runtime.InteropServices.Marshal
Imports System.ComponentModel

<DesignTimeVisible(False)> _
<CLSCompliant(True)> _
Partial Public MustInherit Class BVToolBarObjectBase
    Inherits Component

    Protected intName As String
    Protected intEnabled As Boolean
    Protected intRec As Rectangle
    ''' <summary>
    ''' Subclasses attach Handles clauses to this field, so reassigning it moves their event
    ''' handlers to the new toolbar.
    ''' </summary>
    Protected WithEvents intParent As BVToolBar
    Protected intVisible As Boolean
    Protected intBrush As SolidBrush

    Public MustOverride Sub Redraw(ByVal sender As Object, ByVal P As PaintEventArgs)
    Public Event VisibilityChange(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        MyBase.New()
        Initialize()
    End Sub

    Public Sub New(ByVal Name As String)
        MyBase.New()
        Me.Name = Name
        Initialize()
    End Sub

    ''' <summary>
    ''' Bands and buttons start enabled and visible.
    ''' </summary>
    Private Sub Initialize()
        intEnabled = True
        intVisible = True
    End Sub

    Public Property Name() As String
        Get
            Return intName
        End Get
        Set(ByVal Value As String)
            intName = Value
        End Set
    End Property

    ''' <summary>
    ''' Repaints the toolbar only when the value changes and a toolbar is attached.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return intEnabled
        End Get
        Set(ByVal Value As Boolean)
            If intEnabled <> Value Then
                intEnabled = Value
                If Not intParent Is Nothing Then intParent.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only a band is removed from its old toolbar's Bands; a button just points at the new
    ''' toolbar.
    ''' </summary>
    <Browsable(False)> _
    Public Overridable Property Parent() As BVToolBar
        Get
            Return intParent
        End Get
        Set(ByVal Value As BVToolBar)
            If Not intParent Is Nothing AndAlso intParent IsNot Value AndAlso TypeOf Me Is BVToolBarBand Then
                intParent.Bands.Remove(Me)
            End If
            intParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain storage here; BVToolBarBand overrides it to lay out its buttons.
    ''' </summary>
    <Browsable(False)> _
    Public Overridable Property Rectangle() As Rectangle
        Get
            Return intRec
        End Get
        Set(ByVal Value As Rectangle)
            intRec = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overridable Property Location() As Point
        Get
            Return intRec.Location
        End Get
        Set(ByVal Value As Point)
            intRec.Location = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overridable Property Size() As Size
        Get
            Return intRec.Size
        End Get
        Set(ByVal Value As Size)
            intRec.Size = Value
        End Set
    End Property

    ''' <summary>
    ''' Raises VisibilityChange only on a real change and does not repaint by itself.
    ''' </summary>
    Public Overridable Property Visible() As Boolean
        Get
            Return intVisible
        End Get
        Set(ByVal Value As Boolean)
            If intVisible <> Value Then
                intVisible = Value
                RaiseEvent VisibilityChange(Me, New EventArgs)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Re-raises the event with the given sender and arguments.
    ''' </summary>
    Protected Overridable Sub OnVisibilityChange(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent VisibilityChange(sender, e)
    End Sub

End Class
