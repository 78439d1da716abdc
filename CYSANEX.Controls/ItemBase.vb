Imports CYSANEX.Core

<CLSCompliant(True)> _
Public MustInherit Class ItemBase
    Implements IGraphics, ISeleccionable


    Protected intBrush As SolidBrush
    Protected intBrushSelected As SolidBrush
    Protected intBrushText As SolidBrush
    Protected intPen As Pen
    Protected intFont As Font
    Protected intBackColor As Color
    Protected intForeColor As Color
    Protected WithEvents intParentControl As Control
    Protected intRectangle As Rectangle
    Protected intSelectObj As Seleccionable
    Public MustOverride Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs) Implements CYSANEX.Core.IGraphics.Redraw
    Sub New(ByVal ParentControl As Control)
        intParentControl = ParentControl
        intSelectObj = New Seleccionable
        intSelectObj.IsSelected = False
        intPen = New Pen(Color.LightGray)
        intBrushSelected = New SolidBrush(Color.LightGray)
        intPen.Width = 1
        intBackColor = Color.White
        intForeColor = Color.Black
        intBrush = New SolidBrush(intBackColor)
        intBrushText = New SolidBrush(intForeColor)
        intFont = ParentControl.Font
        ' Every item subscribes to the one shared Seleccionable.Selected event, so a
        ' double-click on any item reaches all items built with this base. The host's end, or
        ' the list that drops the item, releases it, see On_ParentDisposed.
        AddHandler Seleccionable.Selected, AddressOf OnSomeSelected
    End Sub

    ''' <summary>
    ''' When the host control is disposed, or its list drops the item, the item leaves the shared
    ''' event, which would keep it and its host alive, and the host's events, which would keep it
    ''' while the host lives, and frees its pen and brushes.
    ''' </summary>
    Protected Friend Sub On_ParentDisposed(ByVal sender As Object, ByVal e As EventArgs) Handles intParentControl.Disposed
        RemoveHandler Seleccionable.Selected, AddressOf OnSomeSelected
        intPen.Dispose()
        intBrush.Dispose()
        intBrushSelected.Dispose()
        intBrushText.Dispose()
        intParentControl = Nothing
    End Sub

    Public Event Selected(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ItemFocused(ByVal sender As Object, ByVal e As EventArgs)

    Public Overridable ReadOnly Property Height() As Integer
        Get
            Return intRectangle.Height
        End Get
    End Property
    Public Overridable ReadOnly Property Width() As Integer
        Get

            Return intRectangle.Width
        End Get
    End Property
    Public Overridable Property Rectangle() As Rectangle
        Get
            Return intRectangle
        End Get
        Set(ByVal Value As Rectangle)
            intRectangle = Value
        End Set
    End Property
    Public Overridable Property Location() As Point
        Get
            Return intRectangle.Location
        End Get
        Set(ByVal Value As Point)
            ' intRectangle is a structure field, so this changes the stored rectangle rather than a copy.
            intRectangle.Location = Value
        End Set
    End Property
    Public Overridable Property Y() As Integer
        Get
            Return intRectangle.Y
        End Get
        Set(ByVal Value As Integer)
            intRectangle.Y = Value
        End Set
    End Property
    Public Overridable Property X() As Integer
        Get
            Return intRectangle.X
        End Get
        Set(ByVal Value As Integer)
            intRectangle.X = Value
        End Set
    End Property

    Public Property IsSelected() As Boolean Implements CYSANEX.Core.ISeleccionable.IsSelected
        Get
            Return intSelectObj.IsSelected
        End Get
        Set(ByVal Value As Boolean)
            intSelectObj.IsSelected = Value
        End Set
    End Property

    Public Sub Refresh() Implements IGraphics.Refresh
        ' Repaints the whole host control, not only this item's area.
        intParentControl.Refresh()
    End Sub

    Public Overridable Function Contains(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return intRectangle.Contains(x, y)
    End Function
    Protected Sub RaiseSendMessage(ByVal sender As Object, ByVal e As MessageEventArgs)
        MessageManager.Send(sender, e)
    End Sub

    Protected Sub RaiseSelected(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Selected(sender, e)
    End Sub
    Protected Sub RaiseItemFocused(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ItemFocused(sender, e)
    End Sub
    ''' <summary>
    ''' Every item on the same host receives each click and decides by its own rectangle, so at
    ''' most the items under the point become selected.
    ''' </summary>
    Protected Overridable Sub On_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles intParentControl.MouseClick
        If intRectangle.Contains(e.X, e.Y) Then
            'puede ser el caso que el objeto no hubiese estado activo
            If Not intSelectObj.IsSelected Then
                intSelectObj.IsSelected = True
                RaiseItemFocused(Me, New EventArgs)
            End If
        Else
            ' Clicking elsewhere deselects silently, with no event raised.
            If intSelectObj.IsSelected Then intSelectObj.IsSelected = False
        End If
    End Sub
    Protected Overridable Sub On_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles intParentControl.MouseDoubleClick
        If intRectangle.Contains(e.X, e.Y) Then
            ' The shared event goes out first, so every other item clears its selection before
            ' this item's own Selected event fires; OnSomeSelected skips the sender, so this
            ' item keeps its state.
            Seleccionable.RaiseSelected(Me, New EventArgs)
            RaiseSelected(Me, New EventArgs)
        End If
    End Sub

    Public Overridable Sub OnSomeSelected(ByVal sender As Object, ByVal e As EventArgs) Implements ISeleccionable.OnSomeSelected
        ' Compared by reference; only the item that raised the shared event stays selected.
        If Not (sender Is Me) Then intSelectObj.IsSelected = False
    End Sub

End Class
