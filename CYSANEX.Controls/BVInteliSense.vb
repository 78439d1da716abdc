' A scrolling pick list that lives inside its own pop-up form and is placed relative to a target
' control. Add stores a ListItemBase row and maps it in Hash to the caller's object. Each add or
' resize reruns CheckScrollBar and UpdatePositions, which lay the rows out from their summed
' heights and the scroll bar value and then repaint. Redraw fills the background, lets each row
' draw itself inside a clipped data area, and draws a border. A click marks the row under the
' pointer and raises ItemSelected with that row's object, and Show and Hide switch the control and
' its pop-up form together.
Option Strict On
Option Explicit On

Imports CYSANEX.Core

<CLSCompliant(True)> Partial Public Class InteliSense
    Inherits BVItmListBase

    Protected intSelectedObj As Object
    Protected intShowUnknow As Boolean
    Protected WithEvents intPopUpFrm As CYSANEX.Controls.PopUpForm
    ''' <summary>
    ''' The control the pop-up is placed against; its Disposed event is hooked by the Parent setter
    ''' and leads to DeInitialize.
    ''' </summary>
    Protected WithEvents intTargetCtrl As System.Windows.Forms.Control
    ''' <summary>
    ''' Offset in the target's client coordinates when a target is set, otherwise a screen position;
    ''' UpdateLocation turns it into the pop-up form's location.
    ''' </summary>
    Protected intLocation As System.Drawing.Point

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs once, from the base constructor: the item list and the pop-up form that holds this
    ''' control.
    ''' </summary>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        AList = New CYSANEX.Core.BVArrayList
        intPopUpFrm = New CYSANEX.Controls.PopUpForm
        ' The pop-up form holds this control, so Show and Hide below move both together, and the
        ' form's client area is matched to this control's size here and again on every resize.
        intPopUpFrm.Controls.Add(Me)
        intPopUpFrm.ClientSize = Me.Size
    End Sub

    Protected Overridable Sub DeInitialize()

    End Sub

    Protected Sub intTargetCtrl_Dispose(ByVal sender As Object, ByVal e As System.EventArgs)
        DeInitialize()
    End Sub


    Protected AList As CYSANEX.Core.BVArrayList
    ''' <summary>
    ''' The object added with each item, keyed by the item.
    ''' </summary>
    Protected Hash As New Hashtable

    '' width of data items
    Friend ReadOnly Property DataWidth() As Int32
        Get
            ' Rows never extend under the scroll bar while it is shown.
            If VScrollBar1.Visible Then Return Width - VScrollBar1.Width
            Return Width
        End Get
    End Property

    Friend ReadOnly Property DefaultRowHeight() As Int32
        Get
            Return intDefaultItemSize.Height
        End Get
    End Property

    Friend ReadOnly Property TopBorder() As Int32
        Get
            Return 1
        End Get
    End Property

    Default Protected Overloads Overrides ReadOnly Property GetCurrentItemYPosition(ByVal index As Int32) As Int32
        Get
            ' The rows are shifted up by the part of the total height that does not fit, scaled by
            ' 0.01 times the scroll bar value. For example, three rows of 20 in a 40-high list
            ' overflow by 20; with Value 50 the shift is 10, so row 2 (initial 40) lands at 40 -
            ' 10 + 1 = 31.
            Return CInt(GetInitialItemYPosition(index) - _
          (GetTotalItemHeight - Me.Height) * 0.01F * VScrollBar1.Value + _
              Me.TopBorder)
        End Get
    End Property

    Protected Overloads Overrides ReadOnly Property GetInitialItemYPosition(ByVal index As Int32) As Int32
        Get
            ' An empty list yields one default row height rather than 0.
            If AList.Count = 0 Then Return intDefaultItemSize.Height
            If index < AList.Count And index >= 0 Then
                Dim I, J As Int32
                ' A row's initial Y is the sum of the heights of all rows above it, so row 0
                ' starts at 0.
                For J = 0 To index - 1
                    I += CType(Me.AList.Item(J), ItemBase).Height
                Next J
                Return I
            Else
                ' An out-of-range index breaks into the debugger and then falls through, so the
                ' property returns 0.
                Debugger.Break()
            End If
        End Get
    End Property

    Friend ReadOnly Property DataRectangle() As Rectangle
        Get
            ' One pixel of inset on each side, and the width stops short of the scroll bar; Redraw
            ' clips row painting to this rectangle.
            Return New Rectangle(1, _
                          Me.TopBorder, _
                            Me.DataWidth - 2, _
                             Me.Height - Me.TopBorder)
        End Get
    End Property

    Friend ReadOnly Property ScreenRectangle() As Rectangle
        Get
            Return New Rectangle(0, _
                          0, _
                            Me.Width, _
                             Me.Height)
        End Get
    End Property

    <ComponentModel.Browsable(False)> Public ReadOnly Property Items() As ListItemBase()
        Get
            ' Returns a typed array copy of the rows; changing the array does not change the list.
            Return CType(AList.ToArray(GetType(ListItemBase)), ListItemBase())
        End Get
    End Property

#Region " Update positions of items on the control "

    ''' <summary>
    ''' Each row gets its current scrolled Y, so this must run after any change in rows, size or
    ''' scroll value before the rows are drawn or hit-tested.
    ''' </summary>
    Protected Overrides Sub UpdatePositions()
        Dim n As Int32
        For n = 0 To AList.Count - 1
            CType(AList.Item(n), ItemBase).Y = GetCurrentItemYPosition(n)
        Next n
        Refresh()
    End Sub

    <ComponentModel.Browsable(False)> Protected Overrides ReadOnly Property GetTotalItemHeight() As Int32
        Get
            Dim intHeight As Int32
            Dim I As Int32
            For I = 0 To AList.Count - 1
                intHeight += CType(AList.Item(I), ItemBase).Height
            Next I
            Return intHeight
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when the bar has just been made visible and False when it is hidden; when
    ''' it was already visible it falls through to False. Every change resets the scroll value to 0,
    ''' so the list goes back to the top.
    ''' </summary>
    Protected Overrides Function CheckScrollBar() As Boolean
        If AList.Count > 0 Then
            Dim intHeight As Int32 = GetTotalItemHeight
            ' Equal heights already count as overflow, so a list filled exactly to its height
            ' still shows the bar.
            If Height <= intHeight Then
                If Not VScrollBar1.Visible Then
                    VScrollBar1.Visible = True
                    VScrollBar1.Value = 0
                    Return True
                End If
            Else
                VScrollBar1.Visible = False
                VScrollBar1.Value = 0
                Return False
            End If
        End If
    End Function
#End Region


#Region " Add, Compare, Select "

    Overloads Sub Add(ByVal o As Object, ByVal Description As String, ByVal img As Image)
        ' Each call makes a new row instance as the Hash key, so duplicate descriptions or objects
        ' are accepted.
        Dim ItmBase As ListItemBase = New ListItemBase(Me, Description, img)
        AList.Add(ItmBase)
        Hash.Add(ItmBase, o)
        CheckScrollBar()
        UpdatePositions()
    End Sub

    Overloads Sub Add(ByVal o As Object, ByVal Description As String)
        Dim ItmBase As ListItemBase = New ListItemBase(Me, Description)
        AList.Add(ItmBase)
        Hash.Add(ItmBase, o)
        CheckScrollBar()
        UpdatePositions()
    End Sub

    ''' <summary>
    ''' The first row whose text matches ItemName as a prefix is selected, and no other. Wildcard
    ''' characters in ItemName act as Like patterns. Case handling follows Option Compare. An empty
    ''' ItemName matches the first entry, and no match returns False.
    ''' </summary>
    Public Function SelectItem(ByVal ItemName As String) As Boolean
        Dim I As Int32
        For I = 0 To AList.Count - 1
            ' Every row is cleared first, so a failed search leaves nothing selected.
            CType(AList.Item(I), ListItemBase).IsSelected = False
        Next I
        For I = 0 To AList.Count - 1
            Dim str As String = CType(AList.Item(I), ListItemBase).Description
            If str Like ItemName & "*" Then
                CType(AList.Item(I), ListItemBase).IsSelected = True
                Refresh()
                Return True
            End If
        Next I
    End Function
#End Region

#Region " Repaint "
    Protected Overrides Sub Redraw(ByVal sender As Object, ByVal P As PaintEventArgs) Handles Me.Paint
        If VScrollBar1.Visible Then
            ' The background stops at the scroll bar, which paints itself.
            P.Graphics.FillRectangle(intBrush, _
                New Rectangle(0, _
                              0, _
                                Width - VScrollBar1.Width, _
                                Height))
        Else
            P.Graphics.FillRectangle(intBrush, _
                                 New Rectangle(0, _
                                               0, _
                                                 Width, _
                                                 Height))
        End If

        ' Rows scrolled partly out of view are cut at the data rectangle; the clip is widened
        ' again below so the border can be drawn over the full control.
        P.Graphics.Clip = New Region(Me.DataRectangle)

        Dim n As Int32
        For n = 0 To AList.Count - 1         'Draw individual items
            CType(AList.Item(n), ListItemBase).Redraw(sender, P)
        Next n

        P.Graphics.Clip = New Region(Me.ScreenRectangle)

        If VScrollBar1.Visible Then          'Draw border of data rectangle
            ControlPaint.DrawBorder3D(P.Graphics, _
                                      1, _
                                      Me.TopBorder, _
                                      Width - VScrollBar1.Width - 2, _
                                      Height - 2, _
                                      Border3DStyle.SunkenInner)
        Else
            ControlPaint.DrawBorder3D(P.Graphics, _
                                      1, _
                                      Me.TopBorder, _
                                      Width - 2, _
                                      Height - 2, _
                                      Border3DStyle.SunkenInner)
        End If

    End Sub
#End Region

#Region " Clear "
    Sub Clear()
        Dim i As Int32
        ' RaiseSendMessage is detached from MessageManager.SendMessage and the item released once
        ' per item before the list is emptied.
        For i = 0 To AList.Count - 1 'Detach
            With CType(AList.Item(i), ListItemBase)
                RemoveHandler MessageManager.SendMessage, AddressOf RaiseSendMessage
                .On_ParentDisposed(Me, EventArgs.Empty)
            End With
        Next i
        ' Both the list and the item-to-object map are emptied, so Items and clicks see no stale
        ' rows.
        AList.Clear()
        Hash.Clear()
    End Sub
#End Region

#Region " Parent object "

    Public Property Parent() As System.Windows.Forms.Control
        Get
            Return intTargetCtrl
        End Get
        Set(ByVal Value As System.Windows.Forms.Control)
            ' The old target's Disposed handler is removed before the new one is hooked, so a
            ' replaced target no longer triggers DeInitialize.
            If Not intTargetCtrl Is Nothing Then
                RemoveHandler intTargetCtrl.Disposed, AddressOf intTargetCtrl_Dispose
            End If
            intTargetCtrl = Value
            If Not intTargetCtrl Is Nothing Then AddHandler intTargetCtrl.Disposed, AddressOf intTargetCtrl_Dispose
            ' A new target changes the coordinate space of Location, so the pop-up is moved at
            ' once.
            UpdateLocation()
        End Set
    End Property
#End Region

#Region " Location "
    Public Property Location() As Point
        Get

            Return intLocation
        End Get
        Set(ByVal Value As Point)
            intLocation = Value
            UpdateLocation()
        End Set
    End Property

    Public Property Left() As Int32
        Get
            Return intLocation.X
        End Get
        Set(ByVal Value As Int32)
            ' Unlike Location, Left and Top only store the value; the pop-up moves on the next
            ' Show, Location or Parent set.
            intLocation.X = Value
        End Set
    End Property

    Public Property Top() As Int32
        Get
            Return intLocation.Y
        End Get
        Set(ByVal Value As Int32)
            intLocation.Y = Value
        End Set
    End Property

    Protected Sub UpdateLocation()
        If Not intTargetCtrl Is Nothing Then
            ' The offset is converted from the target's client coordinates to the screen, so Top =
            ' target height + 1 puts the list just under the target.
            intPopUpFrm.Location = intTargetCtrl.PointToScreen(intLocation)
        Else
            intPopUpFrm.Location = intLocation
        End If
    End Sub
#End Region


#Region " Resize "
    Protected Sub On_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        CheckScrollBar()
        ' The pop-up form is resized only when it exists.
        If Not intPopUpFrm Is Nothing Then intPopUpFrm.ClientSize = Me.Size
        UpdatePositions()
    End Sub

    ''' <summary>
    ''' Recomputes the scroll bar and row positions without resizing the pop-up form.
    ''' </summary>
    Protected Sub CaptureExpand(ByVal sender As Object, ByVal e As EventArgs)
        CheckScrollBar()
        UpdatePositions()
    End Sub
#End Region


    Protected Sub On_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes both the list and its pop-up form.
        If e.KeyCode = Keys.Escape Then Hide()
    End Sub


#Region " Visual on/off implementation "

    Public Sub SendToBack()
        intPopUpFrm.SendToBack()
    End Sub

    Public Sub BringToFront()
        intPopUpFrm.BringToFront()
    End Sub

    ''' <summary>
    ''' The location is refreshed first, and the target's form owns the pop-up, so the list stays
    ''' above it. Focus then returns to the target so typing continues in the text box.
    ''' VisibleChanged is raised explicitly.
    ''' </summary>
    Public Overloads Sub Show()
        UpdateLocation()
        If Not Parent Is Nothing Then intPopUpFrm.Owner = Parent.FindForm()
        MyBase.Show()
        intPopUpFrm.Show()
        If Not Parent Is Nothing Then
            Parent.Focus()
        ElseIf Not ParentForm Is Nothing Then
            ParentForm.Focus()
        End If
        OnVisibleChanged(New EventArgs())
    End Sub

    Public Overloads Sub Hide()
        MyBase.Hide()
        intPopUpFrm.Hide()
        ' VisibleChanged is raised explicitly here as in Show.
        OnVisibleChanged(New EventArgs())
    End Sub

#End Region

    Protected Sub On_PopUpMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim I As Int32
        For I = 0 To AList.Count - 1
            ' Hit testing uses the Y positions set by UpdatePositions, so it matches what was last
            ' drawn.
            If CType(AList.Item(I), ListItemBase).Rectangle.Contains(e.X, e.Y) Then
                CType(AList.Item(I), ListItemBase).IsSelected = True
                ' The event carries the row and the caller's object stored for it in Hash by Add.
                RaiseItemSelected(Me, New ItmEventArgs(CType(AList.Item(I), ItemBase), Hash.Item(AList.Item(I))))
            Else
                CType(AList.Item(I), ListItemBase).IsSelected = False
            End If
        Next I
    End Sub


End Class

<CLSCompliant(True)> Partial Public Class ListItemBase
    Inherits ItemBase
    Implements IComparable

#Region " Properties "

    Protected intName As String
    Protected intImg As Image
    Protected intParentGroup As ItemGroup
    Protected intDefaultIcoSize As System.Drawing.Size
    Protected intMouseIsOver As Boolean

#End Region

    Public Sub New(ByVal ParentControl As BVItmListBase, ByVal Description As String, ByVal Img As Image)
        MyBase.New(ParentControl)
        intImg = Img
        Initialize(ParentControl, Description)
    End Sub

    Public Sub New(ByVal ParentControl As BVItmListBase, ByVal Description As String)
        MyBase.New(ParentControl)
        Initialize(ParentControl, Description)
    End Sub

    ''' <summary>
    ''' The description is the name. The item is one default row high across the list, and its
    ''' icon is a square of that height.
    ''' </summary>
    Protected Overridable Sub Initialize(ByVal ParentControl As BVItmListBase, ByVal Description As String)
        intName = Description
        ' The row starts at Y 0 and is placed later by the list's UpdatePositions.
        intRectangle = New Rectangle(0, 0, ParentControl.Width, ParentControl.DefaultItemSize.Height)
        intDefaultIcoSize = New Size(intRectangle.Height, intRectangle.Height)
    End Sub

    Public Overloads Property ParentGroup() As ItemGroup
        Get
            Return intParentGroup
        End Get
        Set(ByVal Value As ItemGroup)
            intParentGroup = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Height() As Int32
        Get
            Return intRectangle.Height
        End Get
    End Property

    Public Property Description() As String
        Get
            Return intName
        End Get
        Set(ByVal Value As String)
            Dim I As Int32
            ' Nothing or an empty string is ignored, keeping the previous name.
            If Value Is Nothing OrElse Value = String.Empty Then
                I = 0
            Else
                I = 1
            End If

            Select Case I
                Case 1
                    intName = Value
            End Select
        End Set
    End Property

    Protected Overridable Overloads Sub DrawText(ByVal text As String, ByVal p As PaintEventArgs, ByVal left As Int32)
        Dim s As SizeF = p.Graphics.MeasureString(text, intFont)
        ' The text is centred vertically: a row at Y 20 and 16 high with text 12 high is drawn at
        ' 20 + 8 - 6 = 22. An outline of the row is drawn after the text.
        p.Graphics.DrawString(text, intFont, intBrushText, intRectangle.Left + left, CSng(intRectangle.Y + 0.5 * intRectangle.Height - 0.5 * s.Height))
        p.Graphics.DrawRectangle(intPen, intRectangle)
    End Sub

    Protected Overridable Overloads Sub DrawImage(ByVal img As Image, ByVal p As PaintEventArgs, ByVal Loc As Point)
        p.Graphics.DrawImage(intImg, New Rectangle(Loc.X, Loc.Y, _
                                    intDefaultIcoSize.Width, intDefaultIcoSize.Height))
    End Sub

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs)
        If intMouseIsOver Then
            p.Graphics.FillRectangle(intBrushSelected, intRectangle)
        End If

        If intImg Is Nothing Then
            DrawText(intName, p, 2)
        Else
            DrawImage(intImg, p, New Point(2, intRectangle.Y))
            ' With an icon, the text starts after the square icon plus 2 pixels.
            DrawText(intName, p, intDefaultIcoSize.Width + 2)
        End If
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        If TypeOf obj Is ListItemBase Then
            ' Rows order by name using VB string comparison, so Option Compare sets the case rule;
            ' any object that is not a ListItemBase compares as greater than this row.
            If CType(obj, ListItemBase).intName < intName Then
                Return 1
            ElseIf CType(obj, ListItemBase).intName = intName Then
                Return 0
            Else : Return -1
            End If
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Every row listens to its parent's mouse moves and repaints only when its hover state flips,
    ''' so moving within one row causes no repaint.
    ''' </summary>
    Protected Sub On_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles intParentControl.MouseMove
        If intRectangle.Contains(e.X, e.Y) Then
            If Not intMouseIsOver Then
                intMouseIsOver = True
                intParentControl.Refresh()
            End If
        Else
            If intMouseIsOver Then
                intMouseIsOver = False
                intParentControl.Refresh()
            End If
        End If
    End Sub
End Class
