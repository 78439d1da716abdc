''' <summary>
''' The control library's toolbar, scroll bars, tooltip and smaller controls, and BVButton, hosted
''' on a shown form. The user is played by calling the controls' protected On* handlers, as
''' WinForms does for the mouse and paint messages.
''' </summary>
Public Class ToolBarTests

    Private Const Flags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Instance Or
        System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic

    Private Shared Sub Fire(ByVal c As Object, ByVal handler As String, ByVal e As EventArgs)
        ' The method is looked up on the runtime type, so a control's own override of the handler
        ' is the one that runs.
        c.GetType().GetMethod(handler, Flags).Invoke(c, New Object() {e})
    End Sub

    ''' <summary>
    ''' A property of that name wins, otherwise the field is read; this is how the tests reach
    ''' private parts such as a band's tooltip or a scroll bar's buttons.
    ''' </summary>
    Private Shared Function Member(ByVal o As Object, ByVal name As String) As Object
        Dim p = o.GetType().GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(o, Nothing)
        Return o.GetType().GetField(name, Flags).GetValue(o)
    End Function

    ''' <summary>
    ''' One click at client point (x, y); delta matters only for wheel events, where -120 is one
    ''' notch down.
    ''' </summary>
    Private Shared Function Mouse(ByVal x As Integer, ByVal y As Integer, Optional ByVal b As MouseButtons = MouseButtons.Left, Optional ByVal delta As Integer = 0) As MouseEventArgs
        Return New MouseEventArgs(b, 1, x, y, delta)
    End Function

    Private Shared Sub Press(ByVal c As Control, ByVal x As Integer, ByVal y As Integer)
        Fire(c, "OnMouseDown", Mouse(x, y))
        Fire(c, "OnMouseUp", Mouse(x, y))
    End Sub

    ''' <summary>Pumps messages until the condition holds or two seconds pass.</summary>
    Private Shared Function WaitFor(ByVal cond As Func(Of Boolean)) As Boolean
        Dim sw = Stopwatch.StartNew()
        ' The condition is tested before each pump and again on return, so the result reflects its
        ' last state even when the two seconds ran out.
        Do Until cond() OrElse sw.ElapsedMilliseconds > 2000
            ' The tests run no message loop of their own, so pending timers, invalidations and
            ' shows are handled only here.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return cond()
    End Function

    ''' <summary>Paints the control into a bitmap the way a paint message does.</summary>
    Private Shared Function Snap(ByVal c As Control) As Bitmap
        Dim bmp As New Bitmap(c.Width, c.Height)
        Using g = Graphics.FromImage(bmp)
            Dim pe As New PaintEventArgs(g, c.ClientRectangle)
            Fire(c, "OnPaintBackground", pe)
            Fire(c, "OnPaint", pe)
        End Using
        Return bmp
    End Function

    ''' <summary>Compares the pixels the two bitmaps share.</summary>
    Private Shared Function Same(ByVal a As Bitmap, ByVal b As Bitmap) As Boolean
        ' Only the overlapping area is compared, so bitmaps of different sizes can still count as
        ' the same.
        For x = 0 To System.Math.Min(a.Width, b.Width) - 1
            For y = 0 To System.Math.Min(a.Height, b.Height) - 1
                ' ToArgb is compared because Color equality also looks at the colour's name, not
                ' just its value.
                If a.GetPixel(x, y).ToArgb <> b.GetPixel(x, y).ToArgb Then Return False
            Next
        Next
        Return True
    End Function

    Private Shared Function Filled(ByVal c As Color) As Bitmap
        Dim bmp As New Bitmap(16, 16)
        Using g = Graphics.FromImage(bmp)
            g.Clear(c)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' A toolbar on a shown form: band b1 with a push button, a separator, a toggle
    ''' and a drop-down button, band b2 with a push button.
    ''' </summary>
    Private Shared Function ShowBar(ByVal frm As Form) As BVToolBar
        Dim tb As New BVToolBar With {.ButtonSize = New Size(24, 24)}
        Dim b1 As New BVToolBarBand("b1"), b2 As New BVToolBarBand("b2")
        tb.Bands.Add(b1)
        tb.Bands.Add(b2)
        b1.Buttons.Add(New BVToolBarButton("push") With {.ToolTipText = "Push me"})
        b1.Buttons.Add(New BVToolBarButton("sep") With {.Style = ToolBarButtonStyle.Separator})
        b1.Buttons.Add(New BVToolBarButton("toggle") With {.Style = ToolBarButtonStyle.ToggleButton})
        b1.Buttons.Add(New BVToolBarButton("drop") With {.Style = ToolBarButtonStyle.DropDownButton,
                       .DropDownMenu = New ContextMenu(New MenuItem() {New MenuItem("one")})})
        b2.Buttons.Add(New BVToolBarButton("other"))
        frm.ClientSize = New Size(600, 400)
        frm.Controls.Add(tb)
        frm.Show()
        Application.DoEvents()
        Return tb
    End Function

    <Fact>
    Public Sub BandsAndButtonsLieEndToEnd()
        Using frm As New Form
            Dim tb = ShowBar(frm)
            Dim b1 = tb.Bands("b1")
            ' b1 sits at (1, 1) and is 26 high, two pixels more than the buttons; with one pixel
            ' below it as above, the bar is 28 high.
            Assert.Equal(New Rectangle(1, 1, 105, 26), b1.Rectangle)
            ' Buttons follow each other with no gaps: push spans 12 to 36, the separator is only 6
            ' wide (36 to 42), and toggle spans 42 to 66.
            Assert.Equal(New Integer() {12, 36, 42, 66}, Array.ConvertAll({0, 1, 2, 3}, Function(i) b1.Buttons(i).Location.X))
            Assert.Equal(New Point(106, 1), tb.Bands("b2").Location)
            Assert.Equal(New Point(0, 0), tb.Location)
            Assert.Equal(28, tb.Height)
        End Using
    End Sub

    <Fact>
    Public Sub PressClicksTogglesAndOpensTheDropDownMenu()
        Using frm As New Form
            Dim tb = ShowBar(frm)
            Dim b1 = tb.Bands("b1")
            Dim clicked As New List(Of String), dropped As New List(Of String), opened As Integer
            AddHandler tb.ButtonClick, Sub(s, e) clicked.Add(e.Button.Name)
            AddHandler tb.ButtonDropDown, Sub(s, e) dropped.Add(e.Button.Name)
            ' Under Mono the menu runs its own message loop until it closes, so it is closed from there.
            Dim menu = CType(b1.Buttons("drop").DropDownMenu, ContextMenu)
            AddHandler menu.Popup, Sub(s, e)
                                       opened += 1
                                       ' BeginInvoke queues the hide, so it runs from the menu's
                                       ' loop after Popup returns; opened shows the menu came up
                                       ' exactly once.
                                       tb.BeginInvoke(New MethodInvoker(Sub() menu.GetType().GetMethod("Hide", Flags).Invoke(menu, Nothing)))
                                   End Sub
            ' x 24 falls on push (12 to 36) and 54 on toggle (42 to 66); 78 and 96 both lie on the
            ' drop-down button, from 66 on, and between them give one click and one drop-down.
            Press(tb, 24, 14)
            Press(tb, 54, 14)
            Press(tb, 78, 14)
            Press(tb, 96, 14)
            Assert.Equal(New String() {"push", "toggle", "drop"}, clicked.ToArray)
            Assert.True(b1.Buttons("toggle").Pushed)
            Assert.Equal(New String() {"drop"}, dropped.ToArray)
            Assert.Equal(1, opened)
        End Using
    End Sub

    <Fact>
    Public Sub HoverFrameDelayedTooltipAndHiddenOrDisabledParts()
        Using frm As New Form
            Dim tb = ShowBar(frm)
            Dim b1 = tb.Bands("b1"), b2 = tb.Bands("b2")
            Dim tip = CType(Member(b1, "tltipTxt"), ToolTipText)
            Dim pop = CType(Member(tip, "intPopUpFrm"), Form)
            Dim plain = Snap(tb)
            ' Hovering over push changes the picture at once, but the tip only appears after a
            ' delay.
            Fire(tb, "OnMouseMove", Mouse(24, 14, MouseButtons.None))
            Assert.False(Same(plain, Snap(tb)))
            Assert.False(pop.Visible)
            Assert.True(WaitFor(Function() pop.Visible))
            Assert.Equal("Push me", tip.Text)
            ' The tip sits at toolbar point (12, 32) in screen coordinates, x 12 being the push
            ' button's left edge.
            Assert.Equal(tb.PointToScreen(New Point(12, 32)), tip.Location)
            ' x 300 lies past both bands, so the tip hides and the hover frame goes, giving back
            ' the plain picture.
            Fire(tb, "OnMouseMove", Mouse(300, 14, MouseButtons.None))
            Assert.False(pop.Visible)
            Assert.True(Same(plain, Snap(tb)))
            ' A button drawn on its own is a raised frame.
            Dim own As New Bitmap(40, 30), raised As New Bitmap(40, 30)
            Using g = Graphics.FromImage(own)
                b1.Buttons("push").Redraw(tb, New PaintEventArgs(g, tb.ClientRectangle))
            End Using
            Using g = Graphics.FromImage(raised)
                ControlPaint.DrawButton(g, b1.Buttons("push").Rectangle, ButtonState.Normal)
            End Using
            Assert.True(Same(raised, own))

            Dim clicked As New List(Of String)
            AddHandler tb.ButtonClick, Sub(s, e) clicked.Add(e.Button.Name)
            b1.Buttons("push").Enabled = False
            b1.Buttons("toggle").Visible = False
            ' Hidden buttons take no space: drop moves from 66 to 42, where toggle began.
            Assert.Equal(42, b1.Buttons("drop").Location.X)
            ' Presses on the disabled push button, and below on the button of the disabled band
            ' b2, give no click.
            Press(tb, 24, 14)
            b2.Enabled = False
            Press(tb, b2.Buttons(0).Location.X + 5, 14)
            b1.Visible = False
            Assert.Equal(New Point(1, 1), b2.Location)
            ' x 50 is where b1's drop button now sits (from 42); with b1 hidden it gets no press
            ' either, so no click was recorded at all.
            Press(tb, 50, 14)
            Assert.Empty(clicked)
        End Using
    End Sub

    <Fact>
    Public Sub DocksImagesNamesDelegatesAndBorder()
        Using frm As New Form
            Dim tb = ShowBar(frm)
            Dim other = tb.Bands("b2").Buttons("other")
            tb.ImageList = New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}
            tb.ImageList.Images.Add(Filled(Color.Red))
            other.ImageIndex = 0
            ' The pixel in the middle of the 24 pixel button, x + 12 at y 14, shows the red image.
            Assert.Equal(Color.Red.ToArgb, Snap(tb).GetPixel(other.Location.X + 12, 14).ToArgb)

            Dim ran As Integer, run As New BVToolBarButton("run") With {.Style = ToolBarButtonStyle.ToggleButton}
            ' Adding a button with a delegate ties the two: Execute by name runs the delegate once
            ' and, for a toggle button, also pushes it.
            tb.Bands("b2").Buttons.Add(run, New BasicDelegate(Sub() ran += 1))
            tb.Bands("b2").Buttons.Execute("run")
            Assert.Equal(1, ran)
            Assert.True(run.Pushed)

            tb.Dock = DockStyle.Left
            Application.DoEvents()
            ' Docked left, the bar is 28 wide, as it was high, and as tall as the 400 pixel client
            ' area.
            Assert.Equal(New Rectangle(0, 0, 28, 400), tb.Bounds)
            ' The layout turns with it: the first button lies at (2, 12), x 12 having become y 12.
            Assert.Equal(New Point(2, 12), tb.Bands("b1").Buttons(0).Location)
            tb.Dock = DockStyle.Right
            Application.DoEvents()
            ' Right and bottom docking place it at 600 - 28 = 572 and at 400 - 28 = 372.
            Assert.Equal(New Rectangle(572, 0, 28, 400), tb.Bounds)
            tb.Dock = DockStyle.Bottom
            Application.DoEvents()
            Assert.Equal(New Rectangle(0, 372, 600, 28), tb.Bounds)
            ' Across again, b2 starts at 106 and a band's first button sits 11 pixels in (b1: 1 to
            ' 12), so other is at x 117, y 2.
            Assert.Equal(New Point(117, 2), other.Location)
            ' The bar is not at its parent's corner now; its border is still drawn on it.
            tb.BorderStyle = BorderStyle.Fixed3D
            Assert.NotEqual(Color.White.ToArgb, Snap(tb).GetPixel(tb.Width - 2, 14).ToArgb)
            ' Clear lets the delegate go with its button, which can then be added again with one.
            tb.Bands("b2").Buttons.Clear()
            tb.Bands("b2").Buttons.Execute("run")
            Assert.Equal(1, ran)
            tb.Bands("b2").Buttons.Add(run, New BasicDelegate(Sub() ran += 1))
        End Using
    End Sub

    <Fact>
    Public Sub BandsAndButtonsPlacedAnyWayBelongToTheirToolbar()
        Using frm As New Form
            Dim tb = ShowBar(frm)
            Dim b1 = tb.Bands("b1"), push = b1.Buttons("push")
            tb.Bands("b1").Buttons.Remove(push)
            tb.Bands("b2").Buttons.Add(push)
            push.Parent = tb
            ' With push gone, b1 is 24 narrower (105 - 24 = 81), so b2 starts at 82, other at 93
            ' and push, after it, at 117, where it stays once its Parent is the bar.
            Assert.Equal(New Point(117, 2), push.Location)

            Dim bar2 As New BVToolBar
            ' A band added to another toolbar leaves this one, so looking it up by name here finds
            ' nothing.
            bar2.Bands.Add(tb.Bands("b2"))
            Assert.Null(tb.Bands("b2"))
            Dim b3 As New BVToolBarBand("b3"), b4 As New BVToolBarBand("b4"), b5 As New BVToolBarBand("b5")
            tb.Bands.Insert(0, b3)
            CType(tb.Bands, IList).Add(b4)
            ' The bands end up b3, b5, b4: b3 is inserted first, b4 added through IList, then b5
            ' put in place of b1 at index 1.
            tb.Bands(1) = b5
            b5.Buttons.Add(New BVToolBarButton("x"))
            Snap(tb)
            ' An empty band is 10 wide (1 to 11) and b5, with one 24 pixel button, 39 wide (11 to
            ' 50); the positions are read after one paint.
            Assert.Equal(New Integer() {1, 11, 50}, Array.ConvertAll({0, 1, 2}, Function(i) tb.Bands(i).Location.X))
            ' A loop inside a loop over the same bands sees every pair.
            Dim pairs As Integer
            ' Each For Each gets its own enumerator, so three bands give 3 x 3 = 9 pairs.
            For Each one As BVToolBarBand In tb.Bands
                For Each two As BVToolBarBand In tb.Bands
                    pairs += 1
                Next
            Next
            Assert.Equal(9, pairs)

            ' The inserted band's growth moves the next ones; the added band's press reaches the bar.
            Dim clicked As New List(Of String), changes As Integer
            AddHandler tb.ButtonClick, Sub(s, e) clicked.Add(e.Button.Name)
            b3.Buttons.Add(New BVToolBarButton("y"))
            ' The button y grows b3 from 10 to 39 wide, pushing b5 to 40 and b4 to 79.
            Assert.Equal(New Integer() {1, 40, 79}, Array.ConvertAll({0, 1, 2}, Function(i) tb.Bands(i).Location.X))
            b4.Buttons.Add(New BVToolBarButton("z"))
            ' b4 starts at 79, so its button z spans 90 to 114 and x 95 hits it.
            Press(tb, 95, 14)
            ' Bands taken off any way leave the toolbar, which lays out again.
            tb.Bands.RemoveAt(2)
            ' With b4 gone the bands end at 79, so the same press hits nothing and z stays the
            ' only click.
            Press(tb, 95, 14)
            Assert.Equal(New String() {"z"}, clicked.ToArray)
            tb.Bands.Remove(b3)
            Assert.Equal(1, b5.Location.X)
            b5.Parent = Nothing
            tb.Bands.Add(b3)
            Dim paints As Integer
            AddHandler tb.Bands.Change, Sub(s, e) changes += 1
            AddHandler tb.Paint, Sub(s, e) paints += 1
            Application.DoEvents()
            ' Paints queued before Clear are handled by DoEvents first, so the count afterwards
            ' covers only the repaint that Clear causes.
            paints = 0
            tb.Bands.Clear()
            Assert.True(changes > 0)
            ' The cleared bar is painted again, without its bands.
            Assert.True(WaitFor(Function() paints > 0))
            ' Every band that left the toolbar, whether replaced, removed by index or by object,
            ' detached through Parent or cleared, ends with no parent.
            Assert.True(Array.TrueForAll({b1, b3, b4, b5}, Function(b) b.Parent Is Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub ScrollBarsStepDragWheelAndReportScroll()
        Using frm As New Form
            ' The vertical bar's limits and small step are set before it is shown, and the checks
            ' below show they still hold afterwards.
            Dim hsb As New CYSANEX.Controls.HScrollBar, vsb As New CYSANEX.Controls.VScrollBar With {.Left = 200, .Minimum = 10, .Maximum = 60, .SmallChange = 7}
            frm.Controls.AddRange(New Control() {hsb, vsb})
            frm.Show()
            Application.DoEvents()
            Dim last As ScrollEventArgs = Nothing
            AddHandler hsb.Scroll, Sub(s, e) last = e
            AddHandler vsb.Scroll, Sub(s, e) last = e
            hsb.Value = 50
            Fire(Member(hsb, "btnRight"), "OnClick", EventArgs.Empty)
            ' One click on the right arrow steps 50 to 55, a small step of 5 on the horizontal
            ' bar.
            Assert.Equal(55, hsb.Value)
            Assert.Equal({50, 55}, {last.OldValue, last.NewValue})
            Assert.Equal(ScrollOrientation.HorizontalScroll, last.ScrollOrientation)
            Fire(Member(hsb, "btnLeft"), "OnClick", EventArgs.Empty)
            ' After the left arrow brings it back to 50, a press in the track near the right end
            ' steps by 10 to 60.
            Fire(hsb, "OnMouseDown", Mouse(hsb.Width - 25, 5))
            Assert.Equal({50, 60}, {last.OldValue, last.NewValue})
            Fire(hsb, "OnMouseDown", Mouse(25, 5))
            ' A negative wheel delta moves toward Maximum; after the press near the left end, one
            ' notch leaves the value at 62.
            Fire(hsb, "OnMouseWheel", Mouse(0, 0, MouseButtons.None, -120))
            Assert.Equal(62, hsb.Value)
            Fire(hsb, "OnMouseWheel", Mouse(0, 0, MouseButtons.None, -1200))
            ' Ten notches would pass the end, so the value stops at 100, the bar's Maximum, and
            ' the event type is Last.
            Assert.Equal({62, 100, CInt(ScrollEventType.Last)}, {last.OldValue, last.NewValue, CInt(last.Type)})
            Dim thumb = CType(Member(hsb, "btnMiddle"), Control)
            Fire(thumb, "OnMouseDown", Mouse(5, 5))
            Fire(thumb, "OnMouseMove", Mouse(5 - hsb.Width, 5))
            ' Dragging the thumb a whole bar width left pins the value at 0 and the thumb against
            ' the left arrow's right edge.
            Assert.Equal({100, 0}, {last.OldValue, last.NewValue})
            Assert.Equal(CType(Member(hsb, "btnLeft"), Control).Right, thumb.Left)
            Fire(thumb, "OnMouseMove", Mouse(5 + hsb.Width, 5))
            Assert.Equal({0, 100, CInt(ScrollEventType.Last)}, {last.OldValue, last.NewValue, CInt(last.Type)})
            ' Value set in code moves the thumb, from Minimum on, and raises no Scroll.
            hsb.Minimum = 10
            hsb.Value = -5
            Assert.Equal({10, 100}, {CInt(hsb.Value), last.NewValue})
            Assert.Equal(CType(Member(hsb, "btnLeft"), Control).Right, thumb.Left)

            ' Steps and limits set before the bar is shown hold; the thumb maps Minimum..Maximum.
            Dim vthumb = CType(Member(vsb, "btnMiddle"), Control)
            vsb.Value = 10
            ' Value 10 equals this bar's Minimum, so the thumb starts right under the up arrow.
            Assert.Equal(CType(Member(vsb, "btnUp"), Control).Bottom, vthumb.Top)
            Fire(Member(vsb, "btnDown"), "OnClick", EventArgs.Empty)
            Fire(vsb, "OnMouseDown", Mouse(5, vsb.Height - 25))
            ' The down arrow adds SmallChange 7 (10 to 17), then a press near the bottom of the
            ' track adds 10 (17 to 27).
            Assert.Equal({17, 27}, {last.OldValue, last.NewValue})
            Assert.Equal(ScrollOrientation.VerticalScroll, last.ScrollOrientation)
            Fire(vthumb, "OnMouseDown", Mouse(5, 5))
            Fire(vthumb, "OnMouseMove", Mouse(5, 5 - vsb.Height))
            Assert.Equal({27, 10, CInt(ScrollEventType.First)}, {last.OldValue, last.NewValue, CInt(last.Type)})
        End Using
    End Sub

    <Fact>
    Public Sub ToolTipShowsAtItsAnchorHidesAndSizesToItsText()
        Using frm As New Form
            Dim anchor As New Button With {.Location = New Point(50, 60)}
            frm.Controls.Add(anchor)
            frm.Show()
            Application.DoEvents()
            ' Location is taken relative to the anchor control, and the popup appears at that
            ' point on screen.
            Dim tip As New ToolTipText(anchor) With {.Text = "Hello there", .Location = New Point(10, 20), .Image = Filled(Color.Red)}
            Dim pop = CType(Member(tip, "intPopUpFrm"), Form)
            tip.Show()
            Assert.True(pop.Visible)
            Assert.Equal(anchor.PointToScreen(New Point(10, 20)), pop.Location)
            Assert.Equal(Color.White, pop.BackColor)
            tip.ToolTipStyle = ToolTipText.eToolTipStyle.Info
            Assert.Equal(SystemColors.Info, pop.BackColor)
            Snap(tip)
            ' After a first paint, the pixel at (20, 20) of the next one is the image's red.
            Assert.Equal(Color.Red.ToArgb, Snap(tip).GetPixel(20, 20).ToArgb)
            ' One line: the text's top (40, under the image) plus a line of the tip's own font,
            ' measured here, as the font standing in for Arial differs between machines.
            Dim oneLine As Integer
            Using g = Graphics.FromImage(New Bitmap(1, 1))
                oneLine = CInt(40 + g.MeasureString("Hello", CType(Member(tip, "intFont"), Font)).Height)
            End Using
            Assert.Equal(oneLine, tip.Height)
            Assert.Equal(tip.Size, pop.ClientSize)
            ' A shown tip paints its new text at once.
            Application.DoEvents()
            tip.Text = "Hello there, here is a longer text that takes more lines"
            ' Longer text wraps onto more lines and the tip grows with it, until AutoReSize is
            ' turned off below.
            Assert.True(tip.Height > oneLine)
            Fire(Member(tip, "BtnClose"), "OnClick", EventArgs.Empty)
            Assert.False(pop.Visible)

            tip.AutoReSize = False
            tip.Height = 128
            Snap(tip)
            Assert.Equal(128, tip.Height)
            tip.Delay = 0.2
            tip.Show()
            Assert.True(pop.Visible)
            ' With Delay set, Show still shows at once, and the tip then hides by itself within
            ' WaitFor's two seconds.
            Assert.True(WaitFor(Function() Not pop.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub PopUpFormHostsAControlAtTheScreenPoint()
        Using pop As New PopUpForm With {.Location = New Point(200, 150), .ClientSize = New Size(80, 40)}
            Dim lbl As New Label With {.Text = "hosted", .Dock = DockStyle.Fill}
            pop.Controls.Add(lbl)
            pop.Show()
            Application.DoEvents()
            ' The label fills the form and its origin lands on the form's Location, so the popup
            ' has no frame or caption around its client area.
            Assert.Equal(New Point(200, 150), lbl.PointToScreen(Point.Empty))
        End Using
    End Sub

    <Fact>
    Public Sub VisorCtlRepaintsOnResize()
        Using frm As New Form
            Dim v As New VisorCtl, paints As Integer
            AddHandler v.Paint, Sub(s, e) paints += 1
            frm.Controls.Add(v)
            frm.Show()
            Assert.True(WaitFor(Function() paints > 0))
            paints = 0
            v.Width -= 100
            Assert.True(WaitFor(Function() paints > 0))
            Dim getStyle = GetType(Control).GetMethod("GetStyle", Flags)
            ' GetStyle is protected, so it is called by reflection; with flags or-ed together it
            ' is true only when all three are set.
            Assert.True(CBool(getStyle.Invoke(v, New Object() {ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint})))
        End Using
    End Sub

    <Fact>
    Public Sub WordItemBaseKeepsNamedItemsAndReportsEachChange()
        Dim w As New WordItemBase("colors"), changes As Integer
        AddHandler w.Changed, Sub(s, e) changes += 1
        w.Add("red", Color.Red)
        w.Add(New String() {"a", "b"})
        ' Each Add raises Changed once, including the one that adds a whole array of names.
        Assert.Equal(2, changes)
        Assert.Equal(New String() {"red", "a", "b"}, w.ItemNames)
        Assert.Equal(Color.Red, w("red"))
        Assert.True(w.Remove("a"))
        Assert.False(w.Remove("zz"))
        ' A successful Remove raises Changed; a failed one returns False and raises nothing.
        Assert.Equal(3, changes)
        Assert.Equal("colors", w.Description)
        w.BriefDescription = "Colours"
        Assert.Equal("Colours", w.Description)
    End Sub

    <Fact>
    Public Sub BVButtonDrawsEachGlyphItsImageAndThePushedLook()
        Using frm As New Form
            Dim btn As New BVButton With {.Size = New Size(20, 20)}
            frm.Controls.Add(btn)
            frm.Show()
            Application.DoEvents()
            ' Builds the expected picture for a style: values below 10 map by name onto
            ' CaptionButton, the rest onto ScrollButton once "Triangle" is taken out of the name.
            Dim glyph = Function(s As BVButton.BtnStyle, st As ButtonState)
                            Dim bmp As New Bitmap(20, 20)
                            Using g = Graphics.FromImage(bmp)
                                g.Clear(btn.BackColor)
                                If s < 10 Then
                                    ControlPaint.DrawCaptionButton(g, 0, 0, 20, 20, CType([Enum].Parse(GetType(CaptionButton), s.ToString), CaptionButton), st)
                                Else
                                    ControlPaint.DrawScrollButton(g, 0, 0, 20, 20, CType([Enum].Parse(GetType(ScrollButton), s.ToString.Replace("Triangle", "")), ScrollButton), st)
                                End If
                            End Using
                            Return bmp
                        End Function
            ' Every style, in its normal state, must match that picture over the shared 20 x 20
            ' area.
            For Each s As BVButton.BtnStyle In [Enum].GetValues(GetType(BVButton.BtnStyle))
                btn.Style = s
                Assert.True(Same(glyph(s, ButtonState.Normal), Snap(btn)), s.ToString)
            Next
            Fire(btn, "OnMouseDown", Mouse(5, 5))
            ' While the mouse is down the button looks pushed; after release it is drawn flat, not
            ' back to normal.
            Assert.True(Same(glyph(btn.Style, ButtonState.Pushed), Snap(btn)))
            Fire(btn, "OnMouseUp", Mouse(5, 5))
            Assert.True(Same(glyph(btn.Style, ButtonState.Flat), Snap(btn)))
            btn.Icon = Filled(Color.Red)
            Assert.Equal(Color.Red.ToArgb, Snap(btn).GetPixel(5, 5).ToArgb)
        End Using
    End Sub

End Class
