' A scrollable Windows Forms list control that shows one thumbnail per caller object in a vertical
' column and, for the selected entry, a larger preview with wrapped description text at the right.
' Each object is stored twice: in a dictionary for lookup by object, and in a list whose order
' sets display order and the integer indexes used for selection and hover. Adding or removing runs
' the layout path: resize the preview (which also sets scroll bar visibility), reposition the
' items, then repaint. Item Selected/ItemFocused events and the object's DataChanged event are
' hooked on add and unhooked on remove or clear. The paint, mouse and key overrides all read the
' shared selection and hover indexes, and the Delete key removes the selection as AllowDeletions
' permits.
Imports CYSANEX.Core
Imports CYSANEX.TopLevel.Parsing
Imports GraphicsObjects


<System.CLSCompliant(True), System.Drawing.ToolboxBitmap("Plus.bmp"), System.ComponentModel.DesignTimeVisible(True)> Public Class ImageViewer
    Inherits BVItmListBase
    ''' <summary>
    ''' Read by OnKeyDown: None ignores Delete, All removes any selected item, and Yes removes it
    ''' only when that item's own AllowDeletions flag is set.
    ''' </summary>
    Public Enum EAllowDeletions
        None
        Yes
        All
    End Enum

    ''' <summary>
    ''' Signatures for the three public collection events; add and remove pass both the ImageItem
    ''' and the caller's object.
    ''' </summary>
    Public Delegate Sub ItemAddedEventHandler(ByVal sender As Object, ByVal e As ItmEventArgs)
    Public Delegate Sub ItemRemovedEventHandler(ByVal sender As Object, ByVal e As ItmEventArgs)
    Public Delegate Sub ItemsClearedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

#Region " Internal"
    ''' <summary>
    ''' Indexes held in intSelectedItm and intMouseOver are positions in AList; Remove moves
    ''' intSelectedItm with its item, while intMouseOver may refer to another item once an earlier
    ''' item is removed.
    ''' </summary>
    Protected AList As List(Of ImageItem)

    Protected intToolTipText As ToolTipText 'ToolTipText
    'Configuration parameters
    Protected intThumbSize As Size 'New thumbnail Size
    ''' <summary>
    ''' Derived by ResizePreviewImage and used by Redraw and OnResize to place the preview and the
    ''' description text.
    ''' </summary>
    Protected intPreviewSize As Size 'New Preview Size (calculated)
    Protected intEnablePreview As Boolean 'Enable/Disable the preview of selected image
    ''' <summary>
    ''' Thumbnail width over height, 64/48 ≈ 1.333 by default; the preview height is its width
    ''' divided by this, so the preview keeps the thumbnail's shape.
    ''' </summary>
    Protected intWHFactor As Single 'W/H relation
    Protected intAllowDeletions As EAllowDeletions 'Permite remociones
    Protected intBorders As FrameBorders 'Adds internal borders
    ''' <summary>
    ''' Holds the selected item's description, wrapped to the preview width and placed under the
    ''' preview by OnResize.
    ''' </summary>
    Protected intTxtWrapper As TextArrayWrapper
    ''' <summary>
    ''' Maps each caller object to its ImageItem; the object itself is the key, so the same object
    ''' cannot be added twice.
    ''' </summary>
    Protected HTbl As Dictionary(Of Object, ImageItem)
#End Region


    Public Sub New()
        'Call the designer generated Init.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs once, from the base constructor: 64x48 thumbnails 10 px from the left edge with 5 px
    ''' between them, the preview on and no item under the pointer.
    ''' </summary>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        AList = New List(Of ImageItem)
        HTbl = New Dictionary(Of Object, ImageItem)
        intBorders = New FrameBorders(0, 0, Width, Height)
        intBorders.Reset(10, 5, 5, 5)
        intTxtWrapper = New TextArrayWrapper
        intToolTipText = New ToolTipText(Me)
        intThumbSize = New Size(64, 48)
        intWHFactor = CSng(intThumbSize.Width / intThumbSize.Height)
        intEnablePreview = True
        intMouseOver = -1
        AddHandler Me.Paint, AddressOf Redraw
        AddHandler Seleccionable.AfterDeSelection, AddressOf OnDeSellection
    End Sub

    ''' <summary>
    ''' ItemAdded is raised only after the item is in both collections, laid out and hooked;
    ''' ItemRemoved is raised after the layout closes the gap.
    ''' </summary>
    Public Event ItemRemoved As ItemRemovedEventHandler
    Public Event ItemAdded As ItemAddedEventHandler
    Public Event ItemsCleared As ItemsClearedEventHandler


    ''' <summary>
    ''' Shared working reference. The position and height helpers loop with their own local, so
    ''' the item set by Add or Remove survives the layout in AddCommon.
    ''' </summary>
    Private iitm As ImageItem
    ''' <summary>
    ''' List index of the thumbnail under the pointer, or -1; Redraw draws a button frame behind
    ''' that item.
    ''' </summary>
    Private intMouseOver As Integer
    ''' <summary>
    ''' ToArray returns a new array, so changing it leaves the control's list untouched; Items
    ''' returns the same kind of copy.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property ImageItems() As ImageItem()
        Get
            Return AList.ToArray
        End Get
    End Property

    'Index externo
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property Item(ByVal Obj As Object) As ImageItem
        Get
            ' Checked first because indexing a Dictionary with a missing key throws; an unknown
            ' object gives Nothing with no message.
            If HTbl.ContainsKey(Obj) Then
                Return HTbl.Item(Obj)
            Else : Return Nothing
            End If
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property Item(ByVal Index As Integer) As ImageItem
        Get
            ' Out of range gives Nothing and an Error message through the base class instead of an
            ' exception.
            If Index > -1 AndAlso Index < AList.Count Then
                Return AList(Index)
            Else
                MyBase.RaiseSendMessage(Me, New MessageEventArgs("Index Out of bounds", MessageEventArgs.EMessageType.Error))
                Return Nothing
            End If
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property Count() As Integer
        Get
            Return AList.Count
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property Items() As ImageItem()
        Get
            Return AList.ToArray()
        End Get
    End Property
    ''' <summary>
    ''' The dictionary's key view, so it follows later adds and removes; its order is not guaranteed
    ''' to match the display order of AList.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property Objects() As System.Collections.ICollection
        Get
            Return HTbl.Keys
        End Get
    End Property
#Region " Options"
#Region " Preview "
    Public Property EnablePreview() As Boolean
        Get
            Return intEnablePreview
        End Get
        Set(ByVal Value As Boolean)
            intEnablePreview = Value
        End Set
    End Property
#End Region
#Region " Deletions "
    Public Property AllowDeletions() As EAllowDeletions
        Get
            Return intAllowDeletions
        End Get
        Set(ByVal Value As EAllowDeletions)
            intAllowDeletions = Value
        End Set
    End Property
#End Region
#End Region
    Public ReadOnly Property GetObject(ByVal index As Integer) As Object
        Get
            ' HTbl and AList are always changed together, so their counts agree and this bound
            ' also fits AList.
            If index >= 0 And index < HTbl.Count Then
                Return AList(index).objPtr
            Else
                MyBase.RaiseSendMessage(Me, New MessageEventArgs("Index out of bounds", MessageEventArgs.EMessageType.Warning))
                Return Nothing
            End If
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property GetSelectedObject() As Object
        Get
            ' -1, or an index past the end, means nothing is selected.
            ' Callers get Nothing plus an Information message.
            If intSelectedItm >= 0 And intSelectedItm < AList.Count Then
                Return AList(intSelectedItm).objPtr
            Else
                MyBase.RaiseSendMessage(Me, New MessageEventArgs("No Object was selected", MessageEventArgs.EMessageType.Information))
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' List index of the selected item, or -1 when nothing is selected.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property SelectedItem() As Integer
        Get
            Return intSelectedItm
        End Get
    End Property
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property DefaultThumbSize() As Size
        Get
            Return intThumbSize
        End Get
    End Property


    ''' <summary>
    ''' Passes through the DataRectangle of intBorders, the border frame built in Initialize from
    ''' the control's size.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Friend ReadOnly Property InternalBorders() As Rectangle
        Get
            Return intBorders.DataRectangle
        End Get
    End Property


#Region " Acciones "
    'Agrega Un control que implementa la clase IIconnable
    Public Overloads Sub Add(ByVal o As IIconnable)
        ' Uses the icon's bitmap as the thumbnail through the general object overload, so only the
        ' IDataChangeEvent check there can hook change notifications.
        Add(o, o.Icon.ToBitmap())
    End Sub
    'Agrega Un tipo que implementa la clase TGrafImageCh
    Public Overloads Sub Add(ByVal o As IImageChange)
        ' The duplicate check comes before HTbl.Add, which would throw on an existing key; a
        ' Nothing object makes ContainsKey throw.
        If Not HTbl.ContainsKey(o) Then
            Dim r As Rectangle
            If AList.Count < 1 Then
                ' The new thumbnail goes below the existing ones at X = XLabelsWidth; both
                ' branches give the same Y, since for an empty list AList.Count is 0.
                r = New Rectangle(intBorders.XLabelsWidth, GetInitialItemYPosition(0), intThumbSize.Width, intThumbSize.Height)
            Else
                r = New Rectangle(intBorders.XLabelsWidth, GetInitialItemYPosition(AList.Count), intThumbSize.Width, intThumbSize.Height)
            End If

            ' The thumbnail comes from GetPreviewImage, and On_ImageChange calls it again each
            ' time DataChanged fires.
            iitm = New ImageItem(Me, o, o.GetPreviewImage(), r)
            HTbl.Add(o, iitm)
            AList.Add(iitm)
            ' AddCommon reads the shared iitm, so iitm must be set and the item already in AList
            ' before this call or the layout leaves it out.
            AddCommon()
            AddHandler o.DataChanged, AddressOf On_ImageChange
            RaiseEvent ItemAdded(Me, New ItmEventArgs(iitm, o))
        Else
            MyBase.RaiseSendMessage(Me, New MessageEventArgs("Object was added before", MessageEventArgs.EMessageType.Information))
        End If
    End Sub

    'Agrega Un objeto cualquiera (Object) e imagen asociada
    Public Overloads Sub Add(ByVal o As Object, ByVal img As System.Drawing.Image)
        If Not HTbl.ContainsKey(o) Then
            Dim r As Rectangle
            If AList.Count < 1 Then
                r = New Rectangle(intBorders.XLabelsWidth, GetInitialItemYPosition(0), intThumbSize.Width, intThumbSize.Height)
            Else
                r = New Rectangle(intBorders.XLabelsWidth, GetInitialItemYPosition(AList.Count), intThumbSize.Width, intThumbSize.Height)
            End If
            iitm = New ImageItem(Me, o, img, r)
            HTbl.Add(o, iitm)
            AList.Add(iitm)
            AddCommon()
            ' Only objects that report changes get the handler; other objects keep their first
            ' image until removed.
            If TypeOf (o) Is IDataChangeEvent Then AddHandler CType(o, IDataChangeEvent).DataChanged, AddressOf On_ImageChange
            RaiseEvent ItemAdded(Me, New ItmEventArgs(iitm, o))
        Else
            MyBase.RaiseSendMessage(Me, New MessageEventArgs("Object was added before", MessageEventArgs.EMessageType.Information))
        End If
    End Sub

    'Agrega Un objeto cualquiera (Object) e imagen asociada
    Public Overloads Sub Add(ByVal o As Object, ByVal img As System.Drawing.Image, ByVal Description As String)
        If Not HTbl.ContainsKey(o) Then
            Dim r As Rectangle
            If AList.Count < 1 Then
                r = New Rectangle(intBorders.XLabelsWidth, GetInitialItemYPosition(0), intThumbSize.Width, intThumbSize.Height)
            Else
                r = New Rectangle(intBorders.XLabelsWidth, GetInitialItemYPosition(AList.Count), intThumbSize.Width, intThumbSize.Height)
            End If
            iitm = New ImageItem(Me, o, img, r)
            ' Set before AddCommon and ItemAdded so the first repaint and any listener already see
            ' the description.
            iitm.Description = Description
            HTbl.Add(o, iitm)
            AList.Add(iitm)
            AddCommon()
            If TypeOf (o) Is IDataChangeEvent Then AddHandler CType(o, IDataChangeEvent).DataChanged, AddressOf On_ImageChange
            RaiseEvent ItemAdded(Me, New ItmEventArgs(iitm, o))
        Else
            MyBase.RaiseSendMessage(Me, New MessageEventArgs("Object was added before", MessageEventArgs.EMessageType.Information))
        End If
    End Sub

    ''' <summary>
    ''' Shared tail of every Add: the preview size and scroll bar are recalculated for the larger
    ''' list, items are repositioned and repainted, then the item in iitm gets its Selected and
    ''' ItemFocused handlers.
    ''' </summary>
    Protected Sub AddCommon()
        Me.ResizePreviewImage()
        Me.UpdatePositions() 'Adecua la posicion de los tips
        Me.Refresh()
        AddHandler iitm.Selected, AddressOf On_ItemSelected
        AddHandler iitm.ItemFocused, AddressOf On_ItemFocused
    End Sub

    Public Sub Remove(ByVal o As Object)
        If HTbl.ContainsKey(o) Then
            ' Only IImageChange senders are unhooked here before the item is looked up.
            If TypeOf (o) Is IImageChange Then RemoveHandler CType(o, IImageChange).DataChanged, AddressOf On_ImageChange
            iitm = HTbl.Item(o)

            ' Detached before the item is released so it can no longer call back into this
            ' control.
            RemoveHandler iitm.Selected, AddressOf On_ItemSelected
            RemoveHandler iitm.ItemFocused, AddressOf On_ItemFocused

            ' The selection stays on its item: it is dropped with it, or moves up one place when an
            ' earlier item goes.
            If intSelectedItm = AList.IndexOf(iitm) Then
                intSelectedItm = -1
            ElseIf intSelectedItm > AList.IndexOf(iitm) Then
                intSelectedItm -= 1
            End If
            ' Taken out of both collections before the layout is recalculated, so the remaining
            ' items close the gap. Only the layout of AddCommon: its hooks are for added items.
            AList.Remove(iitm)
            HTbl.Remove(o)

            ' Same layout steps as AddCommon, without the handler hooks.
            Me.ResizePreviewImage()
            Me.UpdatePositions()
            RaiseEvent ItemRemoved(Me, New ItmEventArgs(iitm, o))
            ' Runs after ItemRemoved so listeners get the item before it is told its parent is
            ' gone; iitm is then cleared.
            iitm.On_ParentDisposed(Me, EventArgs.Empty)
            iitm = Nothing
        Else
            MyBase.RaiseSendMessage(Me, New MessageEventArgs("Object don't finded", MessageEventArgs.EMessageType.Information))
        End If
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        ' Indexes out of range are ignored with no message, unlike Remove by object.
        If Index >= 0 And Index < AList.Count Then
            Remove(AList(Index).objPtr)
        End If
    End Sub

    ''' <summary>
    ''' Unhooks every handler and releases each item before emptying the collections. ItemsCleared
    ''' is raised even when the list was already empty.
    ''' </summary>
    Public Sub Clear()
        ' Items are released through the same call Remove uses, with their handlers detached
        ' first.
        For i As Integer = 0 To AList.Count - 1
            RemoveHandler AList(i).Selected, AddressOf On_ItemSelected
            RemoveHandler AList(i).ItemFocused, AddressOf On_ItemFocused
            AList(i).On_ParentDisposed(Me, EventArgs.Empty)
        Next
        Dim o As Object
        For Each o In HTbl.Keys
            If TypeOf (o) Is IImageChange Then
                RemoveHandler CType(o, IImageChange).DataChanged, AddressOf On_ImageChange
            End If
        Next
        AList.Clear()
        HTbl.Clear()
        intSelectedItm = -1

        ' With the list empty the scroll bar is hidden and its Value reset to 0; the preview size
        ' is left as it was.
        CheckScrollBar()
        Me.Refresh()
        RaiseEvent ItemsCleared(Me, New EventArgs())
    End Sub

    Public Function ContainsObject(ByVal obj As Object) As Boolean
        Return HTbl.ContainsKey(obj)
    End Function

    Public Function IndexOf(ByVal obj As Object) As Integer
        If HTbl.ContainsKey(obj) Then
            ' Goes through the dictionary to find the item, then through the list for its
            ' position; unknown objects give -1.
            Return AList.IndexOf(HTbl.Item(obj))
        Else
            Return -1
        End If
    End Function
#End Region

#Region " Redraw "
    Protected Overrides Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs)
        ' isBusy stops a nested paint while one is running; it is set back at the end.
        If isBusy Then Exit Sub
        isBusy = True

        'Offset, set X offset

        Dim i As Integer  '(R) 
        Dim Offset As Integer
        Offset = intBorders.TopBorder
        For i = 0 To AList.Count - 1
            ' The hover frame is drawn before the item's own Redraw, so the thumbnail paints over
            ' the button face.
            If intMouseOver = i Then
                ControlPaint.DrawButton(p.Graphics, AList(intMouseOver).Rectangle, ButtonState.All)
            End If
            AList(i).Redraw(sender, p)
            If i = intSelectedItm Then 'draw Preview
                If intEnablePreview Then
                    ' The preview sits against the right border, moved left by the scroll bar's
                    ' width when the bar is shown.
                    If VScrollBar1.Visible Then
                        p.Graphics.DrawImage(AList(i).Image, Me.Width - intPreviewSize.Width - intBorders.RightBorder - VScrollBar1.Width, intBorders.TopBorder, intPreviewSize.Width, intPreviewSize.Height)
                    Else
                        p.Graphics.DrawImage(AList(i).Image, Me.Width - intPreviewSize.Width - intBorders.RightBorder, intBorders.TopBorder, intPreviewSize.Width, intPreviewSize.Height)
                    End If

                    ' The wrapper's position and width were set in OnResize; here it only gets the
                    ' text, wraps it for the current Graphics and font, and draws it.
                    If AList(i).Description <> "" Then
                        intTxtWrapper.Text = AList(i).Description
                        intTxtWrapper.WrappText(p.Graphics, intFont)
                        intTxtWrapper.Draw(p.Graphics, intFont, intBrushText)
                    End If
                End If
            End If
        Next
        ControlPaint.DrawBorder3D(p.Graphics, 0, 0, Me.Width, Me.Height, Border3DStyle.Etched)
        isBusy = False
    End Sub
#End Region

#Region " Seleccion "
    'Deselecciona el item seleccionado
    Public Sub SelectNone()
        ' The bounds check skips a stale or -1 index before clearing the old item's flag.
        If intSelectedItm >= 0 And intSelectedItm < AList.Count Then AList(intSelectedItm).IsSelected = False
        iitm = Nothing
        intSelectedItm = -1
        MyBase.Refresh()
    End Sub

    'Selecciona el objeto, bloqueando los restantes
    Public Function SelectItem(ByVal o As Object) As Boolean
        If HTbl.ContainsKey(o) Then
            ' The previous item is unmarked first so at most one item carries IsSelected.
            If intSelectedItm >= 0 And intSelectedItm < AList.Count Then AList(intSelectedItm).IsSelected = False
            iitm = HTbl.Item(o)
            iitm.IsSelected = True
            intSelectedItm = AList.IndexOf(iitm)
            MyBase.Refresh()
            Return True
        Else
            Return False
        End If
    End Function

    'Selecciona el objeto, bloqueando los restantes
    Public Function SelectItem(ByVal index As Integer) As Boolean
        ' Out-of-range indexes return False and leave the current selection unchanged.
        If index < AList.Count And index >= 0 Then
            If intSelectedItm >= 0 And intSelectedItm < AList.Count Then AList(intSelectedItm).IsSelected = False
            iitm = AList.Item(index)
            iitm.IsSelected = True
            intSelectedItm = index
            MyBase.Refresh()
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region " Resize "

    ''' <summary>
    ''' Example with no scroll bar: width 400, thumbnail 64, XLabelsWidth 10, RightBorder 5 gives
    ''' 400 - 64 - 20 - 5 = 311 wide, and CInt(311 / 1.333) = 233 high.
    ''' </summary>
    Protected Sub ResizePreviewImage()
        Dim NewWidth As Integer, NewHeight As Integer
        ' CheckScrollBar also shows or hides the bar, so the width is computed with its final
        ' visibility.
        If CheckScrollBar() Then
            NewWidth = Me.Width - intThumbSize.Width - 2 * intBorders.XLabelsWidth - intBorders.RightBorder - VScrollBar1.Width
        Else
            NewWidth = Me.Width - intThumbSize.Width - 2 * intBorders.XLabelsWidth - intBorders.RightBorder
        End If
        NewHeight = Me.Height - intThumbSize.Height - intBorders.TopBorder - intBorders.YLabelsHeight
        intPreviewSize.Width = NewWidth
        intPreviewSize.Height = CInt(NewWidth / intWHFactor)
    End Sub


#End Region

    'Devuelve la posiscion en el eje y, relativa al orden del item
    Protected Overrides ReadOnly Property GetInitialItemYPosition(ByVal index As Integer) As Integer
        Get
            Dim offset As Integer
            ' index may equal AList.Count, which gives the slot just after the last item; larger
            ' values break into the debugger and throw.
            If index <= AList.Count Then
                Dim i As Integer 'R
                Dim iitm As ImageItem
                For i = 0 To index - 1
                    iitm = AList(i)
                    offset += iitm.Height()
                Next
                ' Each item before index adds its height, and each slot up to and including index
                ' adds one TopBorder. Example with TopBorder 5 and two items 48 high: index 2
                ' gives 96 + 3 * 5 = 111.
                Return offset + (index + 1) * intBorders.TopBorder
            Else
                Diagnostics.Debugger.Break()
                Throw New System.Exception("Index out of Bounds")
            End If
        End Get

    End Property

    'Devuelve la posiscion total en el eje y, de todos los items
    Protected Overrides ReadOnly Property GetTotalItemHeight() As Integer
        Get
            Dim i As Integer 'R
            Dim offset As Integer
            Dim iitm As ImageItem
            For i = 0 To AList.Count - 1
                iitm = AList(i)
                offset += iitm.Height()
            Next
            ' Same sum as the initial position over all items, plus one TopBorder per item and one
            ' more below the last.
            Return offset + (AList.Count + 1) * intBorders.TopBorder
        End Get

    End Property


    'Detect if the Item List is greater than the Height of the control
    'and According to first condition, enab(disable)
    Protected Overrides Function CheckScrollBar() As Boolean
        Dim MaxY As Integer = GetTotalItemHeight()
        ' The bar is shown when the items' total height reaches or exceeds the control's height;
        ' when it is hidden, Value goes back to 0 so no scroll offset remains.
        If Not Me.Height > MaxY Then
            VScrollBar1.Visible = True
            Return True
        Else
            VScrollBar1.Visible = False
            VScrollBar1.Value = 0 'return to upper-left corner
            Return False
        End If
    End Function
    Protected Overrides Sub UpdatePositions()
        Dim i As Integer 'R
        For i = 0 To AList.Count - 1
            ' Each Y comes from the base class's GetCurrentItemYPosition helper, which the wheel
            ' and scroll handlers rely on after Value changes.
            AList(i).Y = GetCurrentItemYPosition(i)
        Next
        MyBase.Refresh()
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim i As Integer ' R
        For i = 0 To AList.Count - 1
            ' The first item under the pointer wins. Repaint and the tooltip happen only when the
            ' pointer moves onto a different item, not on every move inside one.
            If AList(i).Contains(e.X, e.Y) Then
                If intMouseOver <> i Then
                    intMouseOver = i
                    Refresh()
                    intToolTipText.Text = AList(i).Description
                    intToolTipText.Location = New Point(AList(i).X, AList(i).Y + AList(i).Height)
                    intToolTipText.Show()
                End If
                Exit Sub
            End If
        Next
        ' Reached only when no item is under the pointer: the tooltip is hidden and the hover
        ' highlight is cleared with one repaint.
        intToolTipText.Hide()
        If intMouseOver <> -1 Then
            intMouseOver = -1
            Refresh()
        End If
    End Sub

    Dim iTm As ImageItem
    Private intBegingDrag As Boolean
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' A left press on any thumbnail sets intBegingDrag; OnMouseUp clears it.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            For Each iTm In HTbl.Values
                If iTm.Contains(e.X, e.Y) Then
                    intBegingDrag = True
                    Exit For
                End If
            Next
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        intBegingDrag = False
        ' A release with nothing selected still raises the base Selected event.
        If intSelectedItm < 0 Then RaiseSelected(Me, New EventArgs())
    End Sub


    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        intToolTipText.Hide()
    End Sub
    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        ' With no scroll bar there is nothing to scroll, so the base wheel handling is skipped
        ' too.
        If Not VScrollBar1.Visible Then Exit Sub
        intToolTipText.Hide()
        MyBase.OnMouseWheel(e)
        Dim NewVal As Integer
        ' One notch (Delta 120) moves 0.03 * 120 = 3.6 SmallChange steps up or down; with
        ' SmallChange 1 and Value 10 this gives CInt(6.4) = 6, then the value is clamped to
        ' Minimum..Maximum.
        NewVal = CInt(VScrollBar1.Value - (0.03 * e.Delta) * VScrollBar1.SmallChange)
        If NewVal <= VScrollBar1.Maximum And NewVal >= VScrollBar1.Minimum Then
            VScrollBar1.Value = NewVal
        ElseIf NewVal > VScrollBar1.Maximum Then
            VScrollBar1.Value = VScrollBar1.Maximum
        ElseIf NewVal < VScrollBar1.Minimum Then
            VScrollBar1.Value = VScrollBar1.Minimum
        End If
        UpdatePositions()
    End Sub
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)

        ' Resize can arrive before Initialize has built the collections; nothing is laid out then.
        If AList Is Nothing Then Exit Sub
        ' relocate child controls on resize
        CheckScrollBar()
        ' Preview sizing needs more than 160 x 150 pixels. Smaller sizes switch the preview off,
        ' and growing the control again does not switch it back on; only EnablePreview does.
        If Me.Width > 160 And Me.Height > 150 Then
            Me.ResizePreviewImage()
        Else
            intEnablePreview = False
        End If

        ' The description area sits directly under the preview, with the same left edge and wrap
        ' width.
        intTxtWrapper.Y = intBorders.TopBorder + intPreviewSize.Height
        If VScrollBar1.Visible Then
            intTxtWrapper.X = Me.Width - intPreviewSize.Width - intBorders.RightBorder - VScrollBar1.Width
        Else
            intTxtWrapper.X = Me.Width - intPreviewSize.Width - intBorders.RightBorder
        End If
        intTxtWrapper.WrappWidth = intPreviewSize.Width

        UpdatePositions() 'Adecua la posicion de los tips

    End Sub

    Protected Overrides Sub vScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)
        UpdatePositions()
    End Sub
    ''' <summary>
    ''' Looks up the sender's item and refreshes its thumbnail from GetPreviewImage or the icon;
    ''' senders not in the list are ignored.
    ''' </summary>
    Protected Sub On_ImageChange(ByVal sender As Object, ByVal e As EventArgs)
        If HTbl.ContainsKey(sender) Then
            iitm = HTbl.Item(sender)
            If TypeOf (sender) Is IImageChange Then
                iitm.Image = CType(sender, IImageChange).GetPreviewImage()
            ElseIf TypeOf (sender) Is IIconnable Then
                iitm.Image = CType(sender, IIconnable).Icon.ToBitmap
            End If
            Me.Refresh()
        End If
    End Sub

    Protected Sub On_ItemFocused(ByVal sender As Object, ByVal e As EventArgs)
        ' Focus changes the selection index to the focused item before the base ItemFocused event
        ' is raised with that item and its object.
        If HTbl.ContainsValue(CType(sender, ImageItem)) Then
            iitm = CType(sender, ImageItem)
            ' IndexOf finds the item's current position, so the index stays right after earlier
            ' removals.
            intSelectedItm = AList.IndexOf(CType(sender, ImageItem))
            RaiseItemFocused(Me, New ItmEventArgs(iitm, CType(sender, ImageItem).objPtr))
            Me.Refresh()
        Else
            Diagnostics.Debugger.Break()
        End If
    End Sub

    ''' <summary>
    ''' Unlike focus, this only passes the event on with the item and its object; intSelectedItm is
    ''' left unchanged.
    ''' </summary>
    Protected Sub On_ItemSelected(ByVal sender As Object, ByVal e As EventArgs)
        If HTbl.ContainsValue(CType(sender, ImageItem)) Then
            iitm = CType(sender, ImageItem)
            RaiseItemSelected(Me, New ItmEventArgs(iitm, CType(sender, ImageItem).objPtr))
        Else
            Diagnostics.Debugger.Break()
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal k As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(k)
        If k.KeyCode = System.Windows.Forms.Keys.Delete Then
            If Not intAllowDeletions = EAllowDeletions.None Then
                If intAllowDeletions = EAllowDeletions.All Then
                    If intSelectedItm >= 0 Then
                        ' The selected index is passed to Remove, which resolves it to the object
                        ' and removes that object.
                        Remove(intSelectedItm)
                        intSelectedItm = -1
                    End If
                ElseIf intAllowDeletions = EAllowDeletions.Yes Then
                    If intSelectedItm >= 0 Then
                        ' Under Yes, the item's own flag decides; items without it stay put.
                        iitm = AList(intSelectedItm)
                        If iitm.AllowDeletions Then
                            Remove(intSelectedItm)
                            intSelectedItm = -1
                        End If

                    End If
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Handler for the base Seleccionable.AfterDeSelection event, wired in Initialize; it only
    ''' repaints.
    ''' </summary>
    Protected Sub OnDeSellection(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.Refresh()
    End Sub

End Class
