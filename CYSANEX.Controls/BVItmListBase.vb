' Base list control that stacks items vertically, scrolls them with VScrollBar1 and paints them
' itself. Items sit in intItems under the integer keys 0 to Count-1 and are cast to ItemBase for
' their Height, Y and Redraw. GetInitialItemYPosition sums the heights of the items before an
' index, and GetCurrentItemYPosition shifts that sum by the scroll value. UpdatePositions writes
' the shifted values into each item's Y and repaints, while CheckScrollBar shows or hides the bar
' by comparing the total item height with the control height. Selection is shared across controls:
' a static Seleccionable.Selected event clears this control's flag whenever another sender raises
' it.
Option Explicit On 
Option Strict On


Imports System.Windows.Forms
Imports System.Drawing
Imports CYSANEX.Core

Imports System.Math
Imports System.ComponentModel
Imports System.EventArgs

<CLSCompliant(True), DesignTimeVisible(False)> _
Public Class BVItmListBase
    Implements CYSANEX.Core.ISeleccionable

#Region "events"
    Public Event ItemFocused(ByVal sender As Object, ByVal e As ItmEventArgs)
    Public Event ItemSelected(ByVal sender As Object, ByVal e As ItmEventArgs)

    Public Event Selected(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region "declaración de variables"
    Protected intBrush, intBrushCell, intBrushText As SolidBrush
    Protected intPen As Pen
    Protected intFont As Font

    Protected intItems As BVHashTable

    Protected intDefaultItemSize As Size
    'indica el item seleccionado actualmente
    Protected intSelectedItm As Integer
    Protected intSelectObj As Seleccionable

#End Region

#Region "métodos constructores"
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        Me.Initialize()
    End Sub


    ''' <summary>
    ''' Inicializa el BVItmListBase
    ''' </summary>
    Protected Overridable Sub Initialize()
        Me.intSelectedItm = -1
        ' Only the height gets a default; the width stays 0.
        Me.intDefaultItemSize.Height = 20
        Me.intSelectObj = New Core.Seleccionable
        Me.intSelectObj.IsSelected = False

        'Inicializar la coleccion de llaves
        Me.intItems = New BVHashTable

        ' The control paints everything itself, double buffered, so nothing but Redraw should draw
        ' its background.
        Me.SetStyle(ControlStyles.UserPaint Or _
        ControlStyles.AllPaintingInWmPaint Or _
        ControlStyles.DoubleBuffer, True)

        Me.VScrollBar1.Visible = False

        Me.intPen = New Pen(Drawing.Color.LightGray)
        ' Cells are filled with the same light gray as the grid pen.
        Me.intBrushCell = New SolidBrush(Me.intPen.Color)

        Me.intPen.Width = 1
        Me.intBrush = New SolidBrush(Me.BackColor)
        Me.intBrushText = New SolidBrush(Me.ForeColor)

        Me.intFont = New Font("Arial", 10)

        ' This value holds only until the first Scroll event, which replaces it.
        Me.VScrollBar1.LargeChange = 20

        Me.AllowDrop = True

        ' The static event keeps a reference to this control and calls it for every selection
        ' raised through Seleccionable.
        AddHandler CYSANEX.Core.Seleccionable.Selected, AddressOf Me.OnSomeSelected
        AddHandler Me.VScrollBar1.Scroll, AddressOf Me.vScrollBar1_Scroll

    End Sub

#End Region

#Region "properties"

    Public Overridable Property IsSelected() As Boolean Implements ISeleccionable.IsSelected
        Get
            Return Me.intSelectObj.IsSelected
        End Get
        Set(ByVal Value As Boolean)
            Me.intSelectObj.IsSelected = Value
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property DefaultItemSize() As Size
        Get
            Return Me.intDefaultItemSize
        End Get
    End Property

#End Region

    '
    ' 1. Informaciones de los items
    '

#Region " centralized item position "
    'en píxeles : total de los heights de los items
    Protected Overridable Default ReadOnly Property GetCurrentItemYPosition(ByVal index As Integer) As Integer
        Get
            ' The scroll value is scaled by 0.01 against the overflow height. For example, ten
            ' items of 20 px give 200, and with Height 100 and Value 50 the offset is
            ' (200-100)*0.01*50 = 50, so item 3 moves from 60 to 10.
            Return CInt(Me.GetInitialItemYPosition(index) - (Me.GetTotalItemHeight - Me.Height) * 0.01 * Me.VScrollBar1.Value)
        End Get
    End Property

    'obtiene el valor inicial de la posición 
    Protected Overridable ReadOnly Property GetInitialItemYPosition(ByVal index As Integer) As Integer
        Get
            Dim total As Integer

            ' An index equal to Count is accepted and yields the total height. An index outside
            ' 0..Count pauses an attached debugger and returns 0.
            If Me.intItems.Count = 0 Then
                GetInitialItemYPosition = 0
            ElseIf (index <= Me.intItems.Count And index >= 0) Then
                total = 0

                For Ix As Integer = 0 To index - 1
                    total += CType(Me.intItems.Item(Ix), ItemBase).Height
                Next Ix

                GetInitialItemYPosition = total
            Else : Debugger.Break()
            End If
        End Get
    End Property

    Protected Overridable ReadOnly Property GetTotalItemHeight() As Integer
        Get
            Dim total As Integer = 0

            For I As Integer = 0 To Me.intItems.Count - 1
                total += CType(Me.intItems.Item(I), ItemBase).Height
            Next I
            Return total
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns True only when the bar has just been made visible. It returns False when the bar was
    ''' already shown, when it is hidden, or when there are no items, and in that last case the bar
    ''' is left as it is.
    ''' </summary>
    Protected Overridable Function CheckScrollBar() As Boolean

        If Me.intItems.Count > 0 Then
            ' The bar appears once the items fill the control exactly, not only when they
            ' overflow.
            If Me.Height <= Me.GetTotalItemHeight Then
                If Not Me.VScrollBar1.Visible Then
                    Me.VScrollBar1.Visible = True
                    Me.VScrollBar1.Value = 0
                    Return True
                End If
            Else
                Me.VScrollBar1.Visible = False
                Me.VScrollBar1.Value = 0
                Return False
            End If
        End If

    End Function

    'Actualizar la posición y refrescar
    Protected Overridable Sub UpdatePositions()
        For i As Integer = 0 To Me.intItems.Count - 1
            CType(Me.intItems.Item(i), ItemBase).Y = Me.GetCurrentItemYPosition(i)
        Next
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Handles VScrollBar1.Scroll event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub vScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)

        ' The page step shrinks as the thumb moves down: 30 up to 60, 10 above 60 and 5 above 80.
        If Me.VScrollBar1.Value > 80 Then
            Me.VScrollBar1.LargeChange = 5
        ElseIf Me.VScrollBar1.Value > 60 Then
            Me.VScrollBar1.LargeChange = 10
        Else
            Me.VScrollBar1.LargeChange = 30
        End If

        ' ThumbPosition, EndScroll and the First/Last events do not reposition the items, so only
        ' these step and drag events move them.
        If e.Type = ScrollEventType.LargeDecrement Or _
                e.Type = ScrollEventType.LargeIncrement Or _
                e.Type = ScrollEventType.SmallDecrement Or _
                e.Type = ScrollEventType.SmallIncrement Or _
                e.Type = ScrollEventType.ThumbTrack Then
            Me.UpdatePositions()
        End If

    End Sub

#Region " event functions "

    Protected Overridable Sub RaiseSendMessage(ByVal sender As Object, ByVal e As CYSANEX.Core.MessageEventArgs)
        MessageManager.Send(sender, e)
    End Sub

    ' A quien le interese el evento que estamos generando.
    Protected Overridable Sub RaiseItemFocused(ByVal sender As Object, ByVal e As ItmEventArgs)
        RaiseEvent ItemFocused(sender, e)
    End Sub

    Protected Overridable Sub RaiseItemSelected(ByVal sender As Object, ByVal e As ItmEventArgs)
        RaiseEvent ItemSelected(sender, e)
    End Sub

    Protected Overridable Sub RaiseSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Selected(sender, e)
    End Sub

    ''' <summary>
    '''  Redraws the item canvas layer
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="P"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Redraw(ByVal sender As Object, ByVal P As System.Windows.Forms.PaintEventArgs)
        'borramos el area
        P.Graphics.FillRectangle(Me.intBrush, New Rectangle(0, 0, Me.Width, Me.Height))

        For I As Integer = 0 To intItems.Count - 1
            CType(intItems.Item(I), ItemBase).Redraw(sender, P)
        Next I

    End Sub

    Private DelPtr As simpleDelegate
    Private Delegate Sub simpleDelegate()
    Public Overloads Overrides Sub Refresh()

        ' A call from another thread re-enters Refresh synchronously on the control's thread,
        ' where the isBusy check then applies.
        If Me.InvokeRequired Then
            DelPtr = AddressOf Me.Refresh
            Me.Invoke(DelPtr)
        ElseIf Not Me.isBusy Then
            MyBase.Refresh()
        End If

    End Sub
#End Region

#Region " help-functions for re(control) duplicates "
    ''' <summary>
    ''' While True, Refresh does nothing, so several changes can be made before a single repaint.
    ''' </summary>
    Protected isBusy As Boolean

#End Region

    Protected Overridable Sub OnSomeSelected(ByVal sender As Object, ByVal e As System.EventArgs) Implements Core.ISeleccionable.OnSomeSelected
        ' A selection raised by this control itself leaves its own flag unchanged, while any other
        ' sender clears it.
        If sender IsNot Me Then Me.intSelectObj.IsSelected = False
    End Sub

End Class
