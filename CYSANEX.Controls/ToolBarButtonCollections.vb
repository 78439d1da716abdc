' Keeps the bands and buttons of a BVToolBar in two typed collections built on
' BVToolBarCollectionBase, whose Alist holds the items. Each collection subscribes its OnChange to
' item events when items are placed, and unsubscribes when items are replaced or removed. A change
' inside an item therefore surfaces as a change of the collection. The band collection also relays
' band button clicks and drop-down presses upward. The button collection pairs buttons with
' delegates, so Execute can run the delegate for a button, or for a button found by name.
Imports CYSANEX.Core

''' <summary>
''' Listens to each band's Change and VisibilityChange as its own change and passes band button
''' clicks on as ButtonClick and drop-down presses as ButtonDropDown.
''' </summary>
<CLSCompliant(True)> Public Class BVToolBarBandCollection
    Inherits BVToolBarCollectionBase

#Region " Events "

    ''' <summary>
    ''' Raised by OnButtonClick with the band's own sender and arguments, so one listener on the
    ''' collection hears clicks from every attached band.
    ''' </summary>
    Public Shadows Event ButtonClick(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)

    ''' <summary>
    ''' Raised by OnButtonDropDown, relaying a band's drop-down press with the band's sender and
    ''' arguments unchanged.
    ''' </summary>
    Public Shadows Event ButtonDropDown(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)

#End Region

    Public Sub New(ByVal owner As BVToolBar)
        MyBase.New(owner)
    End Sub

    ''' <summary>
    ''' Replacing a band first detaches all four handlers from the old band, so it stops reaching
    ''' this collection. Assigning the same instance again returns early and raises nothing.
    ''' </summary>
    Default Public Shadows Property Item(ByVal index As Integer) As BVToolBarBand
        Get
            Return CType(MyBase.Item(index), BVToolBarBand)
        End Get
        Set(ByVal Value As BVToolBarBand)
            If MyBase.Item(index) Is Value Then Return
            If Not MyBase.Item(index) Is Nothing Then
                RemoveHandler CType(MyBase.Item(index), BVToolBarBand).Change, AddressOf OnChange
                RemoveHandler CType(MyBase.Item(index), BVToolBarBand).VisibilityChange, AddressOf OnChange
                RemoveHandler CType(MyBase.Item(index), BVToolBarBand).ButtonClick, AddressOf OnButtonClick
                RemoveHandler CType(MyBase.Item(index), BVToolBarBand).ButtonDropDown, AddressOf OnButtonDropDown
            End If
            MyBase.Item(index) = Value
            ' The collection change is raised before the new band's handlers are attached.
            OnChange(Me, New EventArgs())
            AddHandler Value.Change, AddressOf OnChange
            AddHandler Value.VisibilityChange, AddressOf OnChange
            AddHandler Value.ButtonClick, AddressOf OnButtonClick
            AddHandler Value.ButtonDropDown, AddressOf OnButtonDropDown
        End Set
    End Property

    ''' <summary>
    ''' Linear search by Name: the first band whose name matches exactly is returned, and Nothing
    ''' comes back when none matches.
    ''' </summary>
    Default Public Shadows ReadOnly Property Item(ByVal BndName As String) As BVToolBarBand
        Get
            For i As Integer = 0 To Me.Alist.Count - 1
                If CType(Me.Alist(i), BVToolBarBand).Name = BndName Then Return CType(Me.Alist(i), BVToolBarBand)
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Raises one collection change after the base add.
    ''' </summary>
    Public Shadows Function Add(ByVal band As BVToolBarBand) As Integer
        MyBase.Add(band)
        OnChange(Me, New EventArgs())
    End Function

    ''' <summary>
    ''' Add and IList.Add place a band through here too, so each band placed is joined once.
    ''' </summary>
    Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
        MyBase.Insert(index, value)
        AddHandler CType(value, BVToolBarBand).Change, AddressOf OnChange
        AddHandler CType(value, BVToolBarBand).VisibilityChange, AddressOf OnChange
        AddHandler CType(value, BVToolBarBand).ButtonClick, AddressOf OnButtonClick
        AddHandler CType(value, BVToolBarBand).ButtonDropDown, AddressOf OnButtonDropDown
    End Sub

    ''' <summary>
    ''' The change is raised after the band has left the list but before its handlers are detached.
    ''' </summary>
    Public Overrides Sub Remove(ByVal value As Object)
        Dim band As BVToolBarBand = CType(value, BVToolBarBand)
        MyBase.Remove(band)
        OnChange(Me, New EventArgs())
        RemoveHandler band.Change, AddressOf OnChange
        RemoveHandler band.VisibilityChange, AddressOf OnChange
        RemoveHandler band.ButtonClick, AddressOf OnButtonClick
        RemoveHandler band.ButtonDropDown, AddressOf OnButtonDropDown
    End Sub

    ''' <summary>
    ''' Each band gets tlbar as its Parent and all four handlers, then a single change is raised for
    ''' the whole range rather than one per band.
    ''' </summary>
    Public Shadows Sub AddRange(ByVal bands() As BVToolBarBand)
        MyBase.AddRange(bands)
        For i As Integer = 0 To bands.GetUpperBound(0)
            bands(i).Parent = tlbar
            AddHandler bands(i).Change, AddressOf OnChange
            AddHandler bands(i).VisibilityChange, AddressOf OnChange
            AddHandler bands(i).ButtonClick, AddressOf OnButtonClick
            AddHandler bands(i).ButtonDropDown, AddressOf OnButtonDropDown
        Next
        OnChange(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Relays a band's click unchanged, keeping the band as sender rather than this collection.
    ''' </summary>
    Protected Shadows Sub OnButtonClick(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)
        RaiseEvent ButtonClick(sender, e)
    End Sub

    Protected Sub OnButtonDropDown(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)
        RaiseEvent ButtonDropDown(sender, e)
    End Sub

End Class


''' <summary>
''' Button collection that follows only each button's VisibilityChange, and pairs buttons with
''' delegates in intDelHtbl for Execute.
''' </summary>
<CLSCompliant(True)> Public Class BVToolBarButtonCollection
    Inherits BVToolBarCollectionBase
    ''' <summary>
    ''' Maps a button instance to the delegate given with it by the two-argument Add overloads.
    ''' Remove drops the entry, and Execute(String) searches its keys.
    ''' </summary>
    Private intDelHtbl As CYSANEX.Core.DelegateHashTable

    Sub New(ByVal owner As BVToolBar)
        MyBase.New(owner)
        intDelHtbl = New CYSANEX.Core.DelegateHashTable
    End Sub

    ''' <summary>
    ''' Same first-match search by Name as the band collection, over buttons; Nothing when no name
    ''' matches.
    ''' </summary>
    Default Public Shadows ReadOnly Property Item(ByVal BtnName As String) As BVToolBarButton
        Get
            For i As Integer = 0 To Me.Alist.Count - 1
                If CType(Me.Alist(i), BVToolBarButton).Name = BtnName Then Return CType(Me.Alist(i), BVToolBarButton)
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Only VisibilityChange is moved from the old button to the new one; no other button event is
    ''' followed.
    ''' </summary>
    Default Public Shadows Property Item(ByVal index As Integer) As BVToolBarButton
        Get
            Return CType(MyBase.Item(index), BVToolBarButton)
        End Get
        Set(ByVal Value As BVToolBarButton)
            If MyBase.Item(index) Is Value Then Return
            If Not MyBase.Item(index) Is Nothing Then
                RemoveHandler CType(MyBase.Item(index), BVToolBarButton).VisibilityChange, AddressOf OnChange
            End If
            MyBase.Item(index) = Value
            OnChange(Me, New EventArgs())
            AddHandler Value.VisibilityChange, AddressOf OnChange
        End Set
    End Property

    Public Overloads Function Add(ByVal Btn As BVToolBarButton) As Integer
        MyBase.Add(Btn)
        AddHandler Btn.VisibilityChange, AddressOf OnChange
    End Function

    ''' <summary>
    ''' Builds a plain button from the text alone and adds it through the button overload.
    ''' </summary>
    Public Overloads Function Add(ByVal Text As String) As Integer
        Dim Butt As New BVToolBarButton
        Butt.Text = Text
        Add(Butt)
        AddHandler Butt.VisibilityChange, AddressOf OnChange
    End Function

    ''' <summary>
    ''' Detaches the handler before removing the button, and also drops any delegate paired with it,
    ''' so Execute can no longer find it.
    ''' </summary>
    Public Overrides Sub Remove(ByVal value As Object)
        Dim Btn As BVToolBarButton = CType(value, BVToolBarButton)
        RemoveHandler Btn.VisibilityChange, AddressOf OnChange
        MyBase.Remove(Btn)
        intDelHtbl.Remove(Btn)
    End Sub

    ''' <summary>
    ''' Unlike the band collection, no collection change is raised here; each button only gets tlbar
    ''' as Parent and its visibility handler.
    ''' </summary>
    Public Overloads Sub AddRange(ByVal buttons() As BVToolBarButton)
        MyBase.AddRange(buttons)
        For i As Integer = 0 To buttons.GetUpperBound(0)
            buttons(i).Parent = tlbar
            AddHandler buttons(i).VisibilityChange, AddressOf OnChange
        Next

    End Sub

    ''' <summary>
    ''' The delegate is stored before the button is added, keyed on the button instance itself.
    ''' </summary>
    Public Overloads Sub Add(ByVal Btn As BVToolBarButton, ByVal Del As CYSANEX.Core.BasicDelegate)
        intDelHtbl.Add(Btn, Del)
        Add(Btn)
        AddHandler Btn.VisibilityChange, AddressOf OnChange
    End Sub

    Public Overloads Sub Add(ByVal Btn As BVToolBarButton, ByVal Del As CYSANEX.Core.DefaultDelegate)
        intDelHtbl.Add(Btn, Del)
        Add(Btn)
        AddHandler Btn.VisibilityChange, AddressOf OnChange
    End Sub

    ''' <summary>
    ''' Runs the delegate paired with Btn, passing this collection as sender and e as the arguments.
    ''' </summary>
    Public Overloads Sub Execute(ByVal Btn As BVToolBarButton, ByVal e As EventArgs)
        intDelHtbl.Execute(Btn, Me, e)
    End Sub

    Public Overloads Sub Execute(ByVal Btn As Object)
        intDelHtbl.Execute(Btn)
    End Sub

    ''' <summary>
    ''' Only buttons added with a delegate are searched, since the loop walks the intDelHtbl keys
    ''' rather than Alist. The first name match runs its delegate and ends the search.
    ''' </summary>
    Public Overloads Sub Execute(ByVal Command As String)
        Dim Btn As BVToolBarButton
        For Each Btn In intDelHtbl.Keys
            If Btn.Name = Command Then
                Execute(CObj(Btn))
                ' A toggle button is left pushed after its delegate runs; other styles keep their
                ' state.
                If Btn.Style = ToolBarButtonStyle.ToggleButton Then Btn.Pushed = True 'version aggressive
                Exit For
            End If
        Next
    End Sub

End Class
