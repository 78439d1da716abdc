' Hosts a row or column of toolbar buttons inside a BVToolBar. It lays the buttons out along the
' toolbar's dock axis, paints its grip, border and buttons, and turns the toolbar's mouse events
' into hover, tooltip, toggle, click and drop-down behaviour. Layout runs in UpdateButtons
' whenever the rectangle, location or button collection changes, and it stores absolute positions
' in each button. The mouse handlers share the hovered index MouseOver with Redraw, which outlines
' that button, and with the timer that shows its tooltip after a delay. Buttons are only sized and
' placed once a parent toolbar is set, since their sizes come from its ButtonSize and Dock.
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports CYSANEX.Core.Counter
Imports BVMath
Imports System.ComponentModel

<Designer("BVToolBarBandDesigner")> _
<CLSCompliant(True)> _
<DefaultProperty("Buttons")> _
Partial Public Class BVToolBarBand
    Inherits BVToolBarObjectBase

    ''' <summary>
    ''' Image list for this band's buttons; when Nothing, Redraw falls back to the toolbar's own
    ''' list.
    ''' </summary>
    Protected intImgLst As ImageList
    ''' <summary>
    ''' Length of the grip along the band; buttons start one pixel past it.
    ''' </summary>
    Protected intTrackLenght As Integer
    Protected intSeparatorDefaultLenght As Integer
    Protected intDropDownDefaultLenght As Integer
    Private intBorderStyle As BorderStyle
    ''' <summary>
    ''' Index into AList of the button under the pointer, or -1 for none; Redraw outlines that
    ''' button.
    ''' </summary>
    Private MouseOver As Integer
    Protected DropDownForm As PopUpForm
    Private tltipTxt As ToolTipText
    ''' <summary>
    ''' Delays the tooltip: it is started when the pointer reaches a button with tooltip text, and
    ''' it shows the tooltip on its first tick and then stops.
    ''' </summary>
    Private WithEvents tmr As Timer

    Protected AList As BVToolBarButtonCollection

    ''' <summary>
    ''' Raised after the button collection changes and the band has been laid out again.
    ''' </summary>
    Public Event Change(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ButtonClick(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)
    Public Event ButtonDropDown(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)

    Public Sub New()
        MyBase.New()
        Initialize()
    End Sub
    Public Sub New(ByVal Name As String)
        MyBase.New()
        MyBase.Name = Name
        Initialize()
    End Sub

    ''' <summary>
    ''' The button collection lays the band out again on each change. The grip is 10 pixels, a
    ''' separator 6 and a drop-down's arrow part 12 along the band.
    ''' </summary>
    Protected Sub Initialize()
        ' intParent is still Nothing here, so the collection starts unattached; the Parent setter
        ' passes the toolbar on later.
        AList = New BVToolBarButtonCollection(intParent)
        AddHandler AList.Change, AddressOf OnCollectionChange
        tltipTxt = New ToolTipText
        tmr = New Timer
        MouseOver = -1
        intTrackLenght = 10
        intSeparatorDefaultLenght = 6
        intDropDownDefaultLenght = 12
    End Sub

    Public Property ImageList() As ImageList
        Get
            Return intImgLst
        End Get
        Set(ByVal Value As ImageList)
            intImgLst = Value
            ' Repaints only when attached to a toolbar, so the new images show at once.
            If Not intParent Is Nothing Then intParent.Refresh()
        End Set
    End Property


    Public ReadOnly Property Buttons() As BVToolBarButtonCollection
        Get
            Return AList
        End Get
    End Property



    ''' <summary>
    ''' A hidden band reports an empty rectangle at its location, since Size is 0 by 0 when hidden.
    ''' Setting it lays the buttons out again, and with a parent docked to an edge both width and
    ''' height are then recomputed from the buttons, so only the location set here sticks.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property Rectangle() As Rectangle
        Get
            If intVisible Then
                Return intRec
            Else
                Return New Rectangle(Location, Size)
            End If
        End Get
        Set(ByVal Value As Rectangle)
            intRec = Value
            UpdateButtons()
        End Set
    End Property

    ''' <summary>
    ''' Buttons hold absolute positions derived from the band's location, so moving the band must
    ''' lay them out again.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property Location() As Point
        Get
            Return intRec.Location
        End Get
        Set(ByVal Value As Point)
            intRec.Location = Value
            UpdateButtons()
        End Set
    End Property

    ''' <summary>
    ''' Zero when hidden, so a hidden band takes up no room; unlike the base property, this one
    ''' cannot be set.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property Size() As Size
        Get
            If intVisible Then
                Return intRec.Size
            Else
                Return New Size(0, 0)
            End If
        End Get
    End Property


    <Browsable(False)> _
    Public ReadOnly Property Width() As Integer
        Get
            If intVisible Then
                Return intRec.Width
            Else
                Return 0
            End If
        End Get
    End Property


    <Browsable(False)> _
    Public ReadOnly Property Height() As Integer
        Get
            If intVisible Then
                Return intRec.Height
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Setting the same toolbar again does nothing. Leaving the old toolbar removes the band from
    ''' its Bands, and the new toolbar is then handed to the tooltip, the collection and every
    ''' button so they all refer to the same one.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property Parent() As BVToolBar
        Get
            Return intParent
        End Get
        Set(ByVal Value As BVToolBar)
            Dim bt As BVToolBarButton
            If intParent Is Value Then Exit Property
            If Not intParent Is Nothing AndAlso intParent IsNot Value Then
                intParent.Bands.Remove(Me)
            End If
            intParent = Value
            tltipTxt.Parent = intParent
            Me.AList.Parent = Value
            For Each bt In Me.AList
                bt.Parent = Value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Only FixedSingle and Fixed3D draw a border; see Redraw.
    ''' </summary>
    Public Property BorderStyle() As BorderStyle
        Get
            Return intBorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            intBorderStyle = Value
            If Not intParent Is Nothing Then intParent.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Fires once per hover because the timer stops first. The tooltip shows 30 pixels below the
    ''' hovered button's top-left corner, but only if MouseOver still names a button in the
    ''' collection.
    ''' </summary>
    Protected Overridable Sub OnTimerTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr.Tick
        tmr.Stop()
        If MouseOver > -1 And MouseOver < AList.Count Then
            tltipTxt.Location = New Point(AList.Item(MouseOver).Location.X, AList.Item(MouseOver).Location.Y + 30)
            tltipTxt.Show()
        End If
    End Sub


    ''' <summary>
    ''' Finds the first visible, enabled, non-separator button under the pointer. A move within the
    ''' same button does nothing. Reaching a different one hides the old tooltip, records its index,
    ''' restarts the tooltip delay if it has text and repaints to move the hover outline.
    ''' </summary>
    Protected Overridable Sub On_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles intParent.MouseMove
        Dim m As Integer
        If Not intVisible Then Exit Sub
        If Not intEnabled Then Exit Sub
        For m = 0 To AList.Count - 1
            If AList.Item(m).Style <> ToolBarButtonStyle.Separator Then
                If AList.Item(m).Visible Then
                    If AList.Item(m).Enabled Then
                        If AList(m).Rectangle.Contains(e.X, e.Y) Then
                            If MouseOver <> m Then

                                tltipTxt.Hide()

                                MouseOver = m
                                If AList.Item(MouseOver).ToolTipText <> "" Then
                                    tltipTxt.Text = AList.Item(MouseOver).ToolTipText
                                    tmr.Start()
                                End If

                                intParent.Refresh()
                            End If
                            ' Stop at the first hit so the no-hit path below does not clear the
                            ' hover just set.
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Next

        ' The pointer is over no button: cancel any pending tooltip and hide a shown one.
        tmr.Stop()
        tltipTxt.Hide()


        ' Repaint only when a hover outline has to be removed, not on every move over empty space.
        If MouseOver <> -1 Then
            MouseOver = -1
            intParent.Refresh()
        End If
    End Sub


    ''' <summary>
    ''' The tooltip is cleared even for a hidden band, because this runs before the visibility
    ''' check.
    ''' </summary>
    Protected Overridable Sub On_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles intParent.MouseLeave

        tmr.Stop()
        tltipTxt.Hide()

        If Not intVisible Then Exit Sub
        If MouseOver <> -1 Then
            MouseOver = -1
            intParent.Refresh()
        End If
    End Sub


    ''' <summary>
    ''' Handles the toolbar's MouseDown, so actions fire on press, not release. The first enabled,
    ''' visible button under the pointer is acted on, and a toggle button flips Pushed before
    ''' ButtonClick is raised.
    ''' </summary>
    Protected Overridable Sub On_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles intParent.MouseDown
        Dim m As Integer
        Dim intRecPic As Rectangle
        If Not intVisible Then Exit Sub
        If Not intEnabled Then Exit Sub
        For m = 0 To AList.Count - 1
            If AList(m).Enabled Then
                If AList(m).Visible Then
                    If AList(m).Rectangle.Contains(e.X, e.Y) Then
                        If AList(m).Style = ToolBarButtonStyle.ToggleButton Then
                            AList(m).Pushed = Not AList(m).Pushed
                        ElseIf AList(m).Style = ToolBarButtonStyle.DropDownButton Then
                            ' Cut the button's rectangle down to the arrow part beyond the image
                            ' square. For example, docked at the top with ButtonSize 24 by 24, a
                            ' drop-down at X 11 is 36 wide, so the arrow part starts at X 35 and
                            ' is 12 wide.
                            intRecPic = AList(m).Rectangle
                            If intParent.Dock = DockStyle.Bottom OrElse intParent.Dock = DockStyle.Top Then
                                intRecPic.X += intParent.ButtonSize.Width
                                intRecPic.Width -= intParent.ButtonSize.Width
                            Else
                                intRecPic.Y += intParent.ButtonSize.Height
                                intRecPic.Height -= intParent.ButtonSize.Height
                            End If
                            ' A press on the arrow part of a button with a menu only raises
                            ' ButtonDropDown and opens the menu, and raises no ButtonClick. A
                            ' press on the image part, or on a button with no menu, falls
                            ' through to ButtonClick. Only a ContextMenu is shown; any other
                            ' Menu type still returns without ButtonClick.
                            If intRecPic.Contains(e.X, e.Y) AndAlso Not AList(m).DropDownMenu Is Nothing Then
                                If TypeOf (AList(m).DropDownMenu) Is ContextMenu Then
                                    RaiseEvent ButtonDropDown(Me, New BVToolBarButtonClickEventArgs(AList.Item(m)))
                                    CType(AList(m).DropDownMenu, ContextMenu).Show(intParent, New Point(AList(m).Rectangle.Right, AList(m).Rectangle.Bottom))
                                End If
                                Exit Sub
                            End If
                        End If

                        RaiseEvent ButtonClick(Me, New BVToolBarButtonClickEventArgs(AList.Item(m)))

                        Exit Sub
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sizes each button from the toolbar's ButtonSize and Dock, places the buttons end to end
    ''' after the grip, and finally sizes the band. For a top-docked band at X 0 with ButtonSize 24
    ''' by 24 holding a push button, a separator and a drop-down, they land at X 11, 35 and 41, the
    ''' track is 66, and the band becomes 81 wide and 26 high. Docks other than the four edges
    ''' change neither positions nor the band size.
    ''' </summary>
    Protected Sub UpdateButtons()
        Dim i As Integer
        Dim intTrack As Integer
        If Not intParent Is Nothing Then
            For i = 0 To AList.Count - 1
                If AList.Item(i).Style = ToolBarButtonStyle.Separator Then
                    If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
                        AList.Item(i).Size = New Size(intSeparatorDefaultLenght, intParent.ButtonSize.Height)
                    ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
                        AList.Item(i).Size = New Size(intParent.ButtonSize.Width, intSeparatorDefaultLenght)
                    End If
                ElseIf AList.Item(i).Style = ToolBarButtonStyle.DropDownButton Then
                    If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
                        AList.Item(i).Size = New Size(intParent.ButtonSize.Width + intDropDownDefaultLenght, intParent.ButtonSize.Height)
                    ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
                        AList.Item(i).Size = New Size(intParent.ButtonSize.Width, intParent.ButtonSize.Height + intDropDownDefaultLenght)
                    End If
                Else
                    AList.Item(i).Size = intParent.ButtonSize
                End If
                If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
                    ' Across the band the coordinate is fixed at 2, whatever the band's own Y. A
                    ' hidden button still gets a location but adds no length, so the next visible
                    ' one takes its place.
                    AList.Item(i).Location = New Point(intRec.Location.X + intTrackLenght + 1 + intTrack, 2)
                    If AList.Item(i).Visible Then intTrack += AList.Item(i).Width
                ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
                    AList.Item(i).Location = New Point(2, intRec.Location.Y + intTrackLenght + 1 + intTrack)
                    If AList.Item(i).Visible Then intTrack += AList.Item(i).Height
                End If
            Next
            ' A band with no buttons is just the grip.
            If AList.Count = 0 Then
                If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
                    intRec.Width = intTrackLenght
                ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
                    intRec.Height = intTrackLenght
                End If
            Else
                If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
                    ' The 5 extra pixels pad the end after the last button.
                    intRec.Width = intTrack + intTrackLenght + 5
                ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
                    intRec.Height = intTrack + intTrackLenght + 5
                End If
            End If
            If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
                ' Across the band the size is one button plus 2 pixels.
                intRec.Height = intParent.ButtonSize.Height + 2
            ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
                intRec.Width = intParent.ButtonSize.Width + 2
            End If
        Else
            ' With no toolbar there is no ButtonSize to work from, so the band is a square of grip
            ' length on each side.
            intRec.Width = intTrackLenght
            intRec.Height = intTrackLenght
        End If
    End Sub

    ''' <summary>
    ''' Paints the border, then the grip, then each visible button: a separator as a line, and a
    ''' button as an optional pressed or hover frame, its image and, for drop-downs, an arrow. It
    ''' needs a parent toolbar for colours, dock and ButtonSize.
    ''' </summary>
    Public Overrides Sub Redraw(ByVal sender As Object, ByVal P As PaintEventArgs)
        If Not intVisible Then Exit Sub

        Dim m As Integer
        Dim intImgList As ImageList
        ' FixedSingle draws an etched 3D border and Fixed3D a flat dark outset one; None draws
        ' nothing.
        If intBorderStyle = BorderStyle.FixedSingle Then
            ControlPaint.DrawBorder3D(P.Graphics, Location.X, Location.Y, Width, Height, Border3DStyle.Etched)
        ElseIf intBorderStyle = BorderStyle.Fixed3D Then
            ControlPaint.DrawBorder(P.Graphics, New Rectangle(Location, Size), ControlPaint.Dark(intParent.BackColor), ButtonBorderStyle.Outset)
        End If

        Dim pn As New Pen(ControlPaint.Dark(intParent.BackColor))
        If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
            Dim intVert As Integer = Location.X + 2
            ' Grip lines are 2 pixels apart and 4 long, which is the grip length minus 6. For a
            ' 26-high band intDoub is 12, giving 13 lines from the top edge to 24 pixels below it;
            ' CInt rounds a half to even, so a 25-high band also gives 12.
            Dim intDoub As Integer = CInt((Height - 2) / 2)
            For m = 0 To intDoub
                Dim intHor As Integer = Location.Y + 2 * m
                P.Graphics.DrawLine(pn, intVert, intHor, intVert + intTrackLenght - 6, intHor)
            Next
        ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
            Dim intHor As Integer = Location.Y + 2
            Dim intDoub As Integer = CInt((Width - 2) / 2)
            For m = 0 To intDoub
                Dim intVert As Integer = Location.X + 2 * m
                P.Graphics.DrawLine(pn, intVert, intHor, intVert, intHor + intTrackLenght - 6)
            Next
        End If

        For m = 0 To AList.Count - 1
            If AList(m).Visible Then
                Dim intLeft As Integer = AList.Item(m).Location.X
                Dim intTop As Integer = AList.Item(m).Location.Y

                If AList.Item(m).Style = ToolBarButtonStyle.Separator Then
                    If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
                        ' The line ends at Height minus 4 taken as an absolute Y, which fits
                        ' buttons placed at Y 2 by UpdateButtons.
                        P.Graphics.DrawLine(pn, intLeft + 4, intTop + 1, intLeft + 4, Height - 4)
                    ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
                        P.Graphics.DrawLine(pn, intLeft + 1, intTop + 4, Width - 1, intTop + 4)
                    End If
                Else
                    ' A pushed toggle shows pressed; otherwise the hovered button gets a raised
                    ' frame. Frames cover only the ButtonSize square, not a drop-down's arrow
                    ' part.
                    If AList.Item(m).Pushed AndAlso AList.Item(m).Style = ToolBarButtonStyle.ToggleButton Then
                        ControlPaint.DrawButton(P.Graphics, New Rectangle(intLeft, intTop, intParent.ButtonSize.Width, intParent.ButtonSize.Height), ButtonState.Pushed)
                    ElseIf MouseOver = m Then
                        ControlPaint.DrawButton(P.Graphics, New Rectangle(intLeft, intTop, intParent.ButtonSize.Width, intParent.ButtonSize.Height), ButtonState.All)
                    End If
                    ' The band's own image list wins over the toolbar's.
                    If Not intImgLst Is Nothing Then
                        intImgList = intImgLst
                    Else
                        If Not intParent.ImageList Is Nothing Then intImgList = intParent.ImageList
                    End If
                    If Not intImgList Is Nothing Then
                        ' Image indexes out of range are skipped, not drawn. An enabled, pushed
                        ' toggle with a valid pushed index uses that image; otherwise an enabled
                        ' button falls to its normal image below. Images are inset 2 pixels and
                        ' scaled to ButtonSize minus 4.
                        If AList.Item(m).Pushed AndAlso AList.Item(m).Enabled AndAlso AList.Item(m).Style = ToolBarButtonStyle.ToggleButton AndAlso AList.Item(m).PushedImageIndex < intImgList.Images.Count AndAlso AList.Item(m).PushedImageIndex > -1 Then
                            P.Graphics.DrawImage(intImgList.Images(AList.Item(m).PushedImageIndex), intLeft + 2, intTop + 2, intParent.ButtonSize.Width - 4, intParent.ButtonSize.Height - 4)
                        ElseIf Not AList.Item(m).Enabled AndAlso AList.Item(m).ImageIndex < intImgList.Images.Count AndAlso AList.Item(m).ImageIndex > -1 Then
                            ' A disabled button's image is first scaled into a new bitmap, since
                            ' DrawImageDisabled draws at the image's own size.
                            Dim intImg As Image = New Bitmap(intImgList.Images.Item(AList.Item(m).ImageIndex), intParent.ButtonSize.Width - 4, intParent.ButtonSize.Height - 4)
                            ControlPaint.DrawImageDisabled(P.Graphics, intImg, intLeft + 2, intTop + 2, Color.Gray)
                        ElseIf AList.Item(m).Enabled AndAlso AList.Item(m).ImageIndex < intImgList.Images.Count AndAlso AList.Item(m).ImageIndex > -1 Then
                            P.Graphics.DrawImage(intImgList.Images(AList.Item(m).ImageIndex), intLeft + 2, intTop + 2, intParent.ButtonSize.Width - 4, intParent.ButtonSize.Height - 4)
                        End If
                    End If
                    If AList.Item(m).Style = ToolBarButtonStyle.DropDownButton Then
                        ' The arrow fills the width beyond the image square, which is 12 pixels
                        ' with the default drop-down length.
                        ControlPaint.DrawComboButton(P.Graphics, New Rectangle(intLeft + intParent.ButtonSize.Width, intTop, AList.Item(m).Width - intParent.ButtonSize.Width, intParent.ButtonSize.Height), ButtonState.Flat)
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Lays out again on every collection change before telling listeners, so they see updated
    ''' sizes; the band is the sender.
    ''' </summary>
    Protected Sub OnCollectionChange(ByVal sender As Object, ByVal e As EventArgs)
        UpdateButtons()
        RaiseEvent Change(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Passes the original sender and arguments on unchanged.
    ''' </summary>
    Protected Sub OnChange(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Change(sender, e)
    End Sub

End Class
