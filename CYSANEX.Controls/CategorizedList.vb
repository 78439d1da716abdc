' A list of named categories in which each ItemGroup is stored in intItems under its name and
' holds ListItems that carry an arbitrary object. Adding an item creates its category on first
' use. Each add and each group expand re-runs CheckScrollBar and UpdatePositions. An item's
' position is the sum of the heights before it, shifted by the scroll bar's value treated as a
' percentage of the overflow. Group focus and selection events are raised again as the list's own
' events.
Imports CYSANEX.Core
<CLSCompliant(True)> _
Public Class CategorizedList
    Inherits CYSANEX.Controls.BVItmListBase

    Protected intSelectedObj As Object
    Protected intShowUnknow As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Width available to items, excluding the scroll bar when it is shown.
    ''' </summary>
    Friend ReadOnly Property DataWidth() As Integer
        Get
            If VScrollBar1.Visible Then
                Return Width - VScrollBar1.Width
            Else
                Return Width
            End If
        End Get
    End Property
    Friend ReadOnly Property DefaultRowHeight() As Integer
        Get
            Return intDefaultItemSize.Height
        End Get
    End Property

    Friend ReadOnly Property TopBorder() As Integer
        Get
            Return 1
        End Get
    End Property
    Public Property GroupColor() As Color
        Get
            Return Me.intBrushCell.Color
        End Get
        Set(ByVal Value As Color)
            Me.intBrushCell.Color = Value
        End Set
    End Property

#Region "  Hide "
    Protected Overloads Overrides Default ReadOnly Property GetCurrentItemYPosition(ByVal index As Integer) As Integer
        Get
            ' With entries 20 high, a total height of 60, Height 40 and scroll value 50, the shift
            ' is 20 * 0.01 * 50 = 10, so index 2 sits at 40 - 10 + 1 = 31.
            Return CType(( _
                                            GetInitialItemYPosition(index) _
                                           - (GetTotalItemHeight - Me.Height) * 0.01F * VScrollBar1.Value _
                                           + TopBorder), Integer)
        End Get
    End Property
    Protected Overloads Overrides ReadOnly Property GetInitialItemYPosition(ByVal index As Integer) As Integer
        Get
            Dim acum, i As Integer
            ' An empty list returns the default row height, and index 0 returns 0. An out-of-range
            ' index breaks into the debugger and the property returns 0.
            If intItems.Count = 0 Then
                Return intDefaultItemSize.Height
            ElseIf index < intItems.Count And index >= 0 Then
                acum = 0
                For i = 0 To index - 1
                    acum = CType(intItems.Item(i), ItemBase).Height + acum
                Next
                Return acum
            Else
                System.Diagnostics.Debugger.Break()
            End If
        End Get
    End Property
#End Region
#Region "Hide "
    Friend ReadOnly Property DataRectangle() As Rectangle
        Get
            ' Inset by 1 pixel on the left and 2 in width so item drawing stays inside the border.
            Return New Rectangle(1, TopBorder, Me.DataWidth - 2, _
                                    Me.Height - TopBorder)
        End Get
    End Property
    Friend ReadOnly Property ScreenRectangle() As Rectangle
        Get
            Return New Rectangle(0, 0, Me.Width, Me.Height)
        End Get
    End Property

#End Region
    Public Sub Add(ByVal Category As String)
        Dim myGroup As ItemGroup
        ' A duplicate category is ignored. A new group is wired to the expand, focus and selection
        ' handlers, then the layout is refreshed.
        If intItems.Contains(Category) Then
        Else
            myGroup = New ItemGroup(Me, Category)
            intItems.Add(Category, myGroup)
            AddHandler myGroup.OnExpand, AddressOf Me.CaptureExpand
            AddHandler myGroup.ItemFocused, AddressOf Me.On_GroupFocused
            AddHandler myGroup.Selected, AddressOf Me.On_GroupSelected
            CaptureExpand(Me, EventArgs.Empty)
        End If
    End Sub
    Public Sub Add(ByVal o As Object, ByVal Description As String, ByVal Category As String)
        Dim myGroup As ItemGroup
        ' The object is attached to the item before its category is looked up or created.
        Dim Item As New ListItem(Me, Description)
        Item.objPtr = o
        If Not intItems.Contains(Category) Then
            Add(Category)
        End If
        myGroup = CType(intItems.Item(Category), ItemGroup)
        myGroup.Add(Item)
        CaptureExpand(Me, EventArgs.Empty)
    End Sub
    Protected Overloads Overrides Sub Redraw(ByVal sender As Object, ByVal P As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim IT As ItemBase
        P.Graphics.FillRectangle(intBrush, New System.Drawing.Rectangle(0, 0, Width, Height))
        ' The clip keeps scrolled items from painting over the border or the scroll bar; it is
        ' restored to the full control before the border is drawn.
        P.Graphics.Clip = New Region(Me.DataRectangle)

        For Each IT In intItems.Values
            Call IT.Redraw(sender, P)
        Next

        P.Graphics.Clip = New Region(Me.ScreenRectangle)

        If VScrollBar1.Visible Then
            ControlPaint.DrawBorder3D(P.Graphics, 1, TopBorder, Width - VScrollBar1.Width - 2, Height - 2, Border3DStyle.SunkenInner)
        Else
            ControlPaint.DrawBorder3D(P.Graphics, 1, TopBorder, Width - 2, Height - 2, Border3DStyle.SunkenInner)
        End If
    End Sub
    Public Shadows Sub Clear()
        Dim g As ItemGroup
        Dim cnt As Integer
        ' Each group is emptied, told its parent is disposed and unhooked before the collection is
        ' cleared, so removed groups no longer call back into the list.
        For cnt = 0 To intItems.Count - 1
            g = CType(intItems.Item(cnt), ItemGroup)
            g.Clear()
            g.On_ParentDisposed(Me, EventArgs.Empty)
            RemoveHandler MessageManager.SendMessage, AddressOf Me.RaiseSendMessage
            RemoveHandler g.OnExpand, AddressOf Me.CaptureExpand
            RemoveHandler g.ItemFocused, AddressOf Me.On_GroupFocused
            RemoveHandler g.Selected, AddressOf Me.On_GroupSelected
        Next
        intItems.Clear()
    End Sub
    Protected Sub On_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Resizing can change whether the content overflows, so the scroll bar is checked again.
        CheckScrollBar()
    End Sub
    Protected Sub CaptureExpand(ByVal sender As Object, ByVal e As System.EventArgs)
        CheckScrollBar()
        UpdatePositions()
    End Sub

    ''' <summary>
    ''' A click or double-click on an item reaches ItemFocused or ItemSelected with the object given
    ''' to Add, which the item's group holds as InnerObject. Groups also pass on selections made
    ''' elsewhere under the sender that made them; only those a group sends itself are taken.
    ''' </summary>
    Protected Sub On_GroupFocused(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseItemFocused(Me, New ItmEventArgs(CType(sender, ItemBase), CType(sender, ItemGroup).InnerObject))
    End Sub
    Protected Sub On_GroupSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ItemGroup Then RaiseItemSelected(Me, New ItmEventArgs(CType(sender, ItemBase), CType(sender, ItemGroup).InnerObject))
    End Sub

End Class
