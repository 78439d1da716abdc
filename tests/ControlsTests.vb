''' <summary>
''' The control library's lists, dialogs and input controls hosted on a shown form and used as a
''' user would: the protected On* handlers stand in for the mouse and keyboard.
''' </summary>
Public Class ControlsTests

    ''' <summary>
    ''' Calls an On* method by name through reflection, with the event args as its only argument, so
    ''' a test can act as the mouse or keyboard without real input. The flags find public and
    ''' protected instance methods, inherited ones included. If no method has that name, GetMethod
    ''' returns Nothing and the Invoke call throws.
    ''' </summary>
    Private Shared Sub Raise(ByVal ctl As Object, ByVal name As String, ByVal e As EventArgs)
        ctl.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(ctl, New Object() {e})
    End Sub

    ''' <summary>
    ''' Reads a non-public instance property or field by name, checking properties before fields at
    ''' each level. DeclaredOnly limits each lookup to one type, so the loop climbs BaseType until a
    ''' match is found; this reaches private fields such as VScrollBar1 or an event's backing field,
    ''' wherever they are declared. The only exit is a match: for an unknown name t becomes Nothing
    ''' past Object and the next lookup throws.
    ''' </summary>
    Private Shared Function Member(ByVal o As Object, ByVal name As String) As Object
        Dim t As Type = o.GetType()
        Do
            Dim p = t.GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(o)
            Dim f = t.GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(o)
            t = t.BaseType
        Loop
    End Function

    ''' <summary>
    ''' A single left-button press at client coordinates (x, y) with no wheel delta; the tests pass
    ''' the same args to click, double-click, move and mouse-down handlers.
    ''' </summary>
    Private Shared Function Click(ByVal x As Integer, ByVal y As Integer) As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
    End Function

    ''' <summary>How many times the list or item is subscribed to the shared Seleccionable.Selected.</summary>
    Private Shared Function SelectedSubscriptions(ByVal lst As Object) As Integer
        ' Selected is a shared event, so VB keeps its handlers in the private shared field
        ' SelectedEvent. The function counts the handlers whose Target is the given object. A
        ' Nothing delegate means no handlers at all and gives 0. A handler added twice counts
        ' twice, which is why the tests can assert exactly 1.
        Dim d = CType(GetType(Seleccionable).GetField("SelectedEvent", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing), [Delegate])
        Return If(d Is Nothing, 0, d.GetInvocationList().Count(Function(h) h.Target Is lst))
    End Function

    Private Shared Function Shown(ByVal ctl As Control) As Form
        ' Every control is hosted on a fresh 400 x 300 form. The caller owns the form and disposes
        ' it with Using, which also disposes the control on it.
        Dim frm As New Form With {.ClientSize = New Size(400, 300)}
        frm.Controls.Add(ctl)
        frm.Show()
        ' Pumps the pending window messages once, so the form is shown and laid out before the
        ' test starts asserting.
        Application.DoEvents()
        Return frm
    End Function

    Private Class Picture
        Implements IImageChange, INameable
        Public Event DataChanged(ByVal Sender As Object, ByVal e As EventArgs) Implements IDataChangeEvent.DataChanged
        ''' <summary>
        ''' Starts as a blank 64 x 48 bitmap, the same size as the bitmaps the test adds directly,
        ''' so all thumbnails share one rectangle size.
        ''' </summary>
        Public Img As Image = New Bitmap(64, 48)
        ''' <summary>
        ''' The viewer shows this as the item's description, as the "added gamma" log entry
        ''' confirms.
        ''' </summary>
        Public Property Name As String = "gamma" Implements INameable.Name
        Public Function GetPreviewImage() As Image Implements IMidRange.IGetBitmapBase.GetPreviewImage
            Return Img
        End Function
        Public Sub Change(ByVal i As Image)
            ' Img is assigned before the event is raised, so a listener that reads GetPreviewImage
            ' from its handler already gets the new image.
            Img = i
            RaiseEvent DataChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    <Fact>
    Public Sub ImageViewerStacksThumbnailsAndReportsTheItemUnderThePointer()
        ' At 160 px high the control is too short for three items, which forces the scroll bar to
        ' appear. All means the Delete key removes the selected item.
        Dim iv As New ImageViewer With {.Size = New Size(300, 160), .AllowDeletions = ImageViewer.EAllowDeletions.All}
        ' Declared outside the Using block so that the last assertion, made after the form is
        ' disposed, can still reach an item.
        Dim beta As ImageItem
        Using frm = Shown(iv)
            Dim log As New List(Of String)
            ' Every event is logged as one string with the item's description and object, so both
            ' the order and the content of events can be compared against a single list.
            AddHandler iv.ItemAdded, Sub(s, e) log.Add("added " & CType(e.Item, ImageItem).Description & " " & e.Obj.ToString)
            AddHandler iv.ItemFocused, Sub(s, e) log.Add("focused " & e.Obj.ToString)
            AddHandler iv.ItemSelected, Sub(s, e) log.Add("selected " & e.Obj.ToString)
            AddHandler iv.ItemRemoved, Sub(s, e) log.Add("removed " & CType(e.Item, ImageItem).Description & " " & e.Obj.ToString)
            AddHandler iv.ItemsCleared, Sub(s, e) log.Add("cleared")
            Dim pic As New Picture
            iv.Add("a", New Bitmap(64, 48), "alpha")
            iv.Add("b", New Bitmap(64, 48), "beta")
            ' The Picture goes in as both object and source; its key is pic itself and its
            ' description is its Name, "gamma".
            iv.Add(pic)
            ' Three adds still leave exactly one handler, so the viewer hooks the shared Selected
            ' event only once.
            Assert.Equal(1, SelectedSubscriptions(iv))
            ' An item is its 48 px thumbnail, 2 px and a caption line of the viewer's font, which
            ' is measured here, as it differs between machines; items lie 5 px apart.
            Dim pitch As Integer
            Using g = iv.CreateGraphics()
                ' Example: a caption 13.8 px high gives CInt(50 + 13.8) = 64, plus 5, so pitch is
                ' 69 and the items stand at y 5, 74 and 143. The third one then ends at 191, past
                ' the 160 px control. CInt rounds to the nearest integer rather than truncating.
                pitch = CInt(50 + g.MeasureString("alpha", iv.Font).Height) + 5
            End Using
            ' Every thumbnail is 64 x 48 at x 10, and item k sits at y = 5 + k * pitch.
            Assert.Equal({New Rectangle(10, 5, 64, 48), New Rectangle(10, 5 + pitch, 64, 48), New Rectangle(10, 5 + 2 * pitch, 64, 48)}, iv.Items.Select(Function(i) i.Rectangle))
            Assert.Equal({"added alpha a", "added beta b", "added gamma " & pic.ToString}, log)

            ' The items overflow the 160 px control: scrolling moves them up.
            Dim bar = CType(Member(iv, "VScrollBar1"), CYSANEX.Controls.VScrollBar)
            Assert.True(bar.Visible)
            ' The bar sits on the right edge and spans the full height: 300 - 16 = 284.
            Assert.Equal(New Rectangle(284, 0, 16, 160), bar.Bounds)
            iv.Width = 330
            ' Widening the control to 330 moves the bar with it, to 330 - 16 = 314.
            Assert.Equal(New Rectangle(314, 0, 16, 160), bar.Bounds)
            bar.Increment()
            ' Incrementing scrolls the items up, so the first item's Y drops below its unscrolled
            ' value of 5.
            Assert.True(iv.Items(0).Y < 5)
            ' Scrolls back, so the click coordinates below land on the unscrolled layout.
            bar.Decrement()

            log.Clear()
            ' With a pitch near 69, y 150 lies in the third item (143 to 191) and y 10 lies in the
            ' first. Each single click raises ItemFocused, so pic is focused and then a.
            Raise(iv, "OnMouseClick", Click(20, 150))
            Raise(iv, "OnMouseClick", Click(20, 10))
            ' y 80 lies in the second item (74 to 122). The double click raises ItemSelected for
            ' b.
            Raise(iv, "OnMouseDoubleClick", Click(20, 80))
            Assert.Equal({"focused " & pic.ToString, "focused a", "selected b"}, log)
            ' The selected object is still a, the last item single-clicked; the double click on b
            ' did not change it.
            Assert.Equal("a", iv.GetSelectedObject)

            Raise(iv, "OnMouseMove", Click(20, 80))
            ' Hovering over the second item puts its description into the viewer's private
            ' tooltip.
            Assert.Equal("beta", CType(Member(iv, "intToolTipText"), ToolTipText).Text)

            Dim img As New Bitmap(64, 48)
            pic.Change(img)
            ' Because the viewer listens to DataChanged, pic's item now holds the new bitmap.
            Assert.Same(img, iv.Item(pic).Image)

            log.Clear()
            Raise(iv, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            ' Delete removes the selected item, a, and raises ItemRemoved for it alone.
            Assert.Equal({"removed alpha a"}, log)
            iv.SelectItem(pic)
            ' Keeps a reference to b's item so the test can check, after removal, that it was
            ' unhooked.
            beta = iv.Item("b")
            iv.Remove("b")
            ' The selection stays on its item; the removed item is left unhooked and leaves the
            ' shared Selected event at once, as do the items that Clear drops.
            Assert.Same(pic, iv.GetSelectedObject)
            ' A Nothing backing field means no ItemFocused handler is left on the removed item.
            Assert.Null(Member(beta, "ItemFocusedEvent"))
            Assert.Equal(0, SelectedSubscriptions(beta))
            ' A click where the removed item lies must not select it, since it no longer receives
            ' the shared event.
            Raise(iv, "OnMouseClick", Click(beta.X + 5, beta.Y + 5))
            Assert.False(beta.IsSelected)
            Dim gamma = iv.Item(pic)
            iv.Clear()
            Assert.Equal(0, SelectedSubscriptions(gamma))
            ' Clear raises only ItemsCleared. No ItemRemoved entry appears for gamma, and the two
            ' earlier entries stay because log was not cleared.
            Assert.Equal({"removed alpha a", "removed beta b", "cleared"}, log)
            Assert.Equal(0, iv.Count)
            Assert.Null(iv.GetSelectedObject)
            iv.Add("x", img) : iv.Add("y", img)
            ' Adding items to an empty viewer does not select any of them on its own.
            Assert.Null(iv.GetSelectedObject)
            iv.SelectItem("y") : iv.Remove("y") : iv.Add("z", img)
            ' Removing the selected item y leaves no selection, and adding z does not pick a new
            ' one.
            Assert.Null(iv.GetSelectedObject)
            ' z is kept so that the check after End Using can show the form's disposal unhooks
            ' items still held.
            beta = iv.Item("z")
        End Using
        ' The form's end releases the items still held.
        Assert.Equal(0, SelectedSubscriptions(beta))
    End Sub

    <Fact>
    Public Sub CategorizedListGroupsItemsCollapsesAndHandsOnTheCallersObject()
        ' The headers and group strips are expected in GroupColor, which the paint check below
        ' reads back as red.
        Dim lst As New CategorizedList With {.Size = New Size(200, 80), .GroupColor = Color.Red}
        Using frm = Shown(lst)
            Dim log As New List(Of String)
            AddHandler lst.ItemFocused, Sub(s, e) log.Add("focused " & e.Obj.ToString)
            AddHandler lst.ItemSelected, Sub(s, e) log.Add("selected " & e.Obj.ToString)
            lst.Add("fruit")
            ' Each item is given as object, display text and group name. Naming a group that does
            ' not exist yet, as "veg" here, creates it.
            lst.Add("apple!", "apple", "fruit")
            lst.Add("carrot!", "carrot", "veg")
            lst.Add("pear!", "pear", "fruit")
            ' "veg" already exists at this point, and the assertion below expects only two groups,
            ' so this add creates no second "veg".
            lst.Add("veg")
            Dim groups = CType(Member(lst, "intItems"), BVHashTable).Values.Cast(Of ItemGroup).ToArray
            ' A standalone nested group holding one item, used at the end to show that a nested
            ' group's Clear unhooks its own items.
            Dim sub1 As New ListItemGroup(lst, "dried")
            sub1.Add(New ListItem(lst, "fig"))
            MessageManager.Send(Me, New MessageEventArgs("relayed once", MessageEventArgs.EMessageType.Information))
            ' An item and a group with the same text, "dried", compare as equal.
            Assert.Equal(0, New ListItem(lst, "dried").CompareTo(sub1))
            ' One handler for the whole list, however many groups and items it holds.
            Assert.Equal(1, SelectedSubscriptions(lst))
            ' Rows are 20 px: a header, then the items; the second group follows the first.
            Assert.Equal({"fruit", "veg"}, groups.Select(Function(g) g.Name))
            ' fruit holds a header plus apple and pear, three 20 px rows, and veg starts 62 px
            ' below it, at 63.
            Assert.Equal({1, 63}, groups.Select(Function(g) g.Y))

            Dim bar = CType(Member(lst, "VScrollBar1"), CYSANEX.Controls.VScrollBar)
            Assert.True(bar.Visible)
            ' 200 - 16 = 184, and the bar spans the full 80 px height.
            Assert.Equal(New Rectangle(184, 0, 16, 80), bar.Bounds)
            bar.Increment()
            ' One increment scrolls the content by 5 px, moving veg from 63 to 58 and fruit from 1
            ' to -4.
            Assert.Equal(58, groups(1).Y)

            ' Scrolled, veg's header covers y 58 to 78 and carrot covers 78 to 98, so y 85 focuses
            ' carrot.
            Raise(lst, "OnMouseClick", Click(50, 85))
            ' fruit's rows are -4 to 16 (header), 16 to 36 (apple) and 36 to 56 (pear), so y 45
            ' double-clicks pear.
            Raise(lst, "OnMouseDoubleClick", Click(50, 45))
            Assert.Equal({"focused carrot!", "selected pear!"}, log)
            ' The veg group reports the caller's object for its focused row, "carrot!", not the
            ' row's display text.
            Assert.Equal("carrot!", groups(1).InnerObject)
            lst.Height = 120
            ' At 120 px every row fits, so the bar hides; it is set back to 80 for the steps that
            ' follow.
            Assert.False(bar.Visible)
            lst.Height = 80

            ' The +/- button of the first header collapses it and the group below moves up.
            Raise(lst, "OnMouseClick", Click(5, 3))
            ' Once fruit is collapsed to its header, all rows fit and the bar stays hidden.
            Assert.False(bar.Visible)
            ' fruit is back at 1, so the scroll offset is zero, and veg moves up from 63 to 22.
            Assert.Equal({1, 22}, groups.Select(Function(g) g.Y))
            ' The collapsed group's rows take no clicks: only carrot, not pear hidden under it.
            log.Clear()
            ' veg's header now covers 22 to 42 and carrot starts at 42, so y 45 reaches carrot;
            ' pear, hidden inside the collapsed fruit, gets nothing.
            Raise(lst, "OnMouseClick", Click(50, 45))
            Assert.Equal({"focused carrot!"}, log)
            ' Headers in GroupColor; the left strip of a group ends with it.
            Using bmp As New Bitmap(200, 80), g = Graphics.FromImage(bmp)
                Raise(lst, "OnPaint", New PaintEventArgs(g, New Rectangle(0, 0, 200, 80)))
                ' (150, 10) lies inside fruit's header row, painted in GroupColor.
                Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(150, 10).ToArgb)
                ' (5, 60) is in the left strip beside carrot, still inside the veg group.
                Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(5, 60).ToArgb)
                ' (5, 75) is below veg's last row, where the strip has ended.
                Assert.NotEqual(Color.Red.ToArgb, bmp.GetPixel(5, 75).ToArgb)
            End Using
            ' Clear drops the groups and their items from the shared Selected event at once, and
            ' a nested group's Clear its items.
            Dim fig = CType(Member(sub1, "AList"), BVArrayList)(0)
            sub1.Clear()
            Assert.Equal(0, SelectedSubscriptions(fig))
            Dim apple = CType(Member(groups(0), "AList"), BVArrayList)(0)
            ' Clearing the list unhooks each group together with the items in it.
            lst.Clear()
            Assert.Equal(0, SelectedSubscriptions(groups(0)) + SelectedSubscriptions(apple))
        End Using
    End Sub

    <Fact>
    Public Sub InteliSensePopsUpByItsTargetAndReportsTheRowPressed()
        Dim txt As New TextBox With {.Location = New Point(10, 10)}
        ' Disposing isense at the end of the Using block also disposes the pop-up form it is shown
        ' in.
        Using frm = Shown(txt), isense As New InteliSense With {.Size = New Size(150, 50)}
            Dim icon As New Bitmap(20, 20)
            Using g = Graphics.FromImage(icon)
                ' A solid red icon, so the paint check can tell icon pixels apart from text and
                ' background.
                g.Clear(Color.Red)
            End Using
            Dim picked As New List(Of Object)
            AddHandler isense.ItemSelected, Sub(s, e) picked.Add(e.Obj)
            ' With txt as Parent, Top and Left are offsets from the text box; the pop-up is placed
            ' from them on screen.
            isense.Parent = txt
            isense.Top = 25
            isense.Left = 5
            isense.Add("sin(", "sin", icon)
            isense.Add("cos(", "cos")
            ' The third row's object is a function container rather than a string; "tan(" is its
            ' FunctionStringComparer.
            isense.Add(New CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer With {.FunctionStringComparer = "tan("}, "tan")
            Assert.Equal(1, SelectedSubscriptions(isense))
            ' Rows are 20 px apart, starting at y 1.
            Assert.Equal({1, 21, 41}, isense.Items.Select(Function(i) i.Y))

            isense.Show()
            Application.DoEvents()
            Dim pop = isense.FindForm()
            Assert.IsType(Of PopUpForm)(pop)
            Assert.True(pop.Visible)
            ' Show moves the control into a PopUpForm. The form's location is the control's offset
            ' (5, 25) mapped from txt to screen coordinates.
            Assert.Equal(txt.PointToScreen(New Point(5, 25)), pop.Location)
            Assert.Equal(isense.Size, pop.ClientSize)

            Assert.True(isense.SelectItem("c"))
            Assert.True(isense.SelectItem("t"))
            ' Each SelectItem call returns True when a row matches the prefix, and each new match
            ' replaces the earlier one: only tan stays selected.
            Assert.Equal({False, False, True}, isense.Items.Select(Function(i) i.IsSelected))

            ' y 25 lies in the second row (21 to 41), so the object reported is "cos(".
            Raise(isense, "OnMouseDown", Click(30, 25))
            Assert.Equal({"cos("}, picked)
            ' The text of a row with an icon starts right of the icon.
            Using bmp As New Bitmap(150, 50), g = Graphics.FromImage(bmp)
                Raise(isense, "OnPaint", New PaintEventArgs(g, New Rectangle(0, 0, 150, 50)))
                For x = 4 To 20
                    For y = 4 To 18
                        ' Every pixel in x 4 to 20 and y 4 to 18 must be the icon's red, so the
                        ' first row's text cannot be drawn over that area.
                        Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(x, y).ToArgb)
                    Next
                Next
            End Using

            isense.Hide()
            ' Hiding the control also hides the pop-up form that holds it.
            Assert.False(pop.Visible)
            Dim sine = isense.Items(0)
            isense.Clear()
            Assert.Equal(0, SelectedSubscriptions(sine))
            Assert.Empty(isense.Items)
            ' Clear also empties the private Hash lookup, not only the visible Items.
            Assert.Equal(0, CType(Member(isense, "Hash"), Hashtable).Count)
        End Using
    End Sub

    <Fact>
    Public Sub FunctionDialogOpensTheListOnSpaceDotAndPutsThePickInItsPlace()
        Using dlg As New FunctionDialog
            ' The third argument is the icon; Nothing gives rows without one.
            dlg.Add("sin(", "sin", Nothing)
            dlg.Add("cos(", "cos", Nothing)
            dlg.Add(New CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer With {.FunctionStringComparer = "tan("}, "tan", Nothing)
            dlg.Show()
            Application.DoEvents()
            dlg.Expresion = "y"
            ' Text without the space-dot trigger leaves the list closed.
            Assert.False(dlg.IntelliSense.Visible)
            dlg.Expresion = "y ."
            Assert.True(dlg.IntelliSense.Visible)
            ' The list opens just under the text box, owned by the dialog so that it stays above it.
            Dim txt = CType(Member(dlg, "txtExpresion"), TextBox)
            ' The list opens one pixel below the text box's left bottom corner, mapped to screen.
            Assert.Equal(txt.PointToScreen(New Point(0, txt.Height + 1)), dlg.IntelliSense.FindForm().Location)
            Assert.Same(dlg, dlg.IntelliSense.FindForm().Owner)
            Raise(dlg.IntelliSense, "OnMouseDown", Click(30, 5))
            ' Row 0 (y 5) is "sin(". It replaces the " ." trigger, so "y ." becomes "ysin(", and
            ' the pick closes the list.
            Assert.Equal("ysin(", dlg.Expresion)
            Assert.False(dlg.IntelliSense.Visible)

            ' Typing after the trigger selects; a pick then replaces the trigger and the typed text.
            dlg.Expresion = "y+x ."
            dlg.Expresion = "y+x .c"
            ' The "c" typed after the trigger selects cos, the second row.
            Assert.Equal({False, True, False}, dlg.IntelliSense.Items.Select(Function(i) i.IsSelected))
            Raise(dlg.IntelliSense, "OnMouseDown", Click(30, 25))
            ' The pick replaces the trigger and the typed "c" alike: "y+x .c" becomes "y+x" plus
            ' "cos(".
            Assert.Equal("y+xcos(", dlg.Expresion)
            ' The selection stays on cos after the pick.
            Assert.Equal({False, True, False}, dlg.IntelliSense.Items.Select(Function(i) i.IsSelected))
            ' A function container's pick writes its name and closes the list.
            dlg.Expresion = "y+x ." : dlg.Expresion = "y+x .t"
            Assert.True(dlg.IntelliSense.Visible)
            ' y 45 is the third row, the container; its FunctionStringComparer "tan(" is what gets
            ' written.
            Raise(dlg.IntelliSense, "OnMouseDown", Click(30, 45))
            Assert.Equal("y+xtan(", dlg.Expresion)
            Assert.False(dlg.IntelliSense.Visible)

            dlg.Expresion = "y ."
            Assert.True(dlg.IntelliSense.Visible)
            ' A click anywhere on the dialog closes the open list.
            Raise(dlg, "OnClick", EventArgs.Empty)
            Assert.False(dlg.IntelliSense.Visible)
            ' Clearing the text, trigger and all, closes the open list.
            dlg.Expresion = "x ."
            dlg.Expresion = ""
            ' Setting the text to empty closes the list that "x ." had opened.
            Assert.False(dlg.IntelliSense.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub EditorOpensTheListInItsTextBoxAndWritesThePick()
        Dim ed As New Editor
        Using frm = Shown(ed)
            ' Function containers: "sin(" as a plain function and "Items" marked as a property
            ' collection; "pi" below is a plain string entry.
            ed.Add(New CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer With {.FunctionStringComparer = "sin("}, "sin", Nothing)
            ed.Add(New CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer With {.FunctionStringComparer = "Items", .OperatorType = CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer.EOperatorType.PropertyCollection}, "Items", Nothing)
            ed.Add("pi", "pi", Nothing)
            Dim txt = CType(Member(ed, "txtEditor"), TextBox)
            ' Each list opens by the caret, below the lines, measured from the text box.
            Dim at = Function() txt.PointToScreen(New Point(txt.SelectionStart, txt.Lines.Length * txt.Font.Height))
            txt.Text = "y ."
            Assert.True(ed.IntelliSense.Visible)
            Assert.Equal(at(), ed.IntelliSense.FindForm().Location)
            Raise(ed.IntelliSense, "OnMouseDown", Click(30, 5))
            ' Unlike FunctionDialog, the trigger " ." stays; the function is appended with "()"
            ' after it.
            Assert.Equal("y .sin()", txt.Text)
            ' "y .sin(" is 7 characters long, so the caret ends up between the parentheses.
            Assert.Equal(7, txt.SelectionStart)
            Assert.False(ed.IntelliSense.Visible)
            txt.Text &= " ."
            ' Row 3 (y 45) is "pi", a plain entry, and it replaces the " ." trigger, giving "y
            ' .sin()pi".
            Raise(ed.IntelliSense, "OnMouseDown", Click(30, 45))
            txt.Text &= vbCrLf & " ."
            ' With two lines in the text box, the list opens one font height further down.
            Assert.Equal(at(), ed.IntelliSense.FindForm().Location)
            ' Row 2 is the property collection. It keeps the trigger and adds "Items" with no
            ' parentheses, as the next assertion shows.
            Raise(ed.IntelliSense, "OnMouseDown", Click(30, 25))
            Assert.Equal("y .sin()pi" & vbCrLf & " .Items", txt.Text)
            Assert.False(ed.IntelliSense.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub DialogOkAndCancelSetResultAndHide()
        Using dlg As New Dialog With {.Explanation = "Name", .Expresion = "x"}
            Dim seen As New List(Of String)
            ' Logs Result and Visible at the moment BeforeClose fires, which shows that Result is
            ' already set while the dialog is still visible.
            AddHandler dlg.BeforeClose, Sub(s, e) seen.Add(dlg.Result.ToString & " " & dlg.Visible)
            dlg.Show()
            dlg.AcceptButton.PerformClick()
            ' The dialog is hidden, not disposed, so it can be shown again.
            Assert.False(dlg.Visible)
            dlg.Show()
            dlg.CancelButton.PerformClick()
            Assert.False(dlg.Visible)
            Assert.Equal({"OK True", "Cancel True"}, seen)
            ' Neither button changes the expression it was given.
            Assert.Equal("x", dlg.Expresion)
        End Using
    End Sub

    <Fact>
    Public Sub ColorComboBoxListsNamedColoursWithASwatch()
        Dim cb As New ColorComboBox
        Using frm = Shown(cb)
            ' One item per KnownColor name, in the enum's order.
            Assert.Equal([Enum].GetNames(GetType(KnownColor)), cb.Items.Cast(Of String))
            Dim dropped As Integer
            AddHandler cb.DropDown, Sub(s, e) dropped += 1
            Raise(cb, "OnDropDown", EventArgs.Empty)
            ' The override still raises DropDown, exactly once.
            Assert.Equal(1, dropped)
            cb.SelectedColor = Color.Red
            Assert.Equal(Color.Red, cb.SelectedColor)
            Using bmp As New Bitmap(100, 20), g = Graphics.FromImage(bmp)
                Raise(cb, "OnDrawItem", New DrawItemEventArgs(g, cb.Font, New Rectangle(0, 0, 100, 20), cb.SelectedIndex, DrawItemState.None))
                ' (8, 8) lies inside the swatch drawn at the left of the selected item's row.
                Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(8, 8).ToArgb)
            End Using
            cb.SelectedColor = Color.FromArgb(1, 2, 3)
            ' A colour with no known name posts an Error message with the combo box as sender.
            Assert.Equal(MessageEventArgs.EMessageType.Error, MessageManager.Message(cb).MessageType)
        End Using
    End Sub

    <Fact>
    Public Sub FontComboBoxListsEachInstalledFamilyOnce()
        Dim fc As New FontComboBox
        Using frm = Shown(fc)
            ' Family names appear once each, in the order of FontFamily.Families.
            Assert.Equal(FontFamily.Families.Select(Function(f) f.Name).Distinct, fc.Items.Cast(Of String))
            fc.SelectedIndex = 1
            Assert.Equal(fc.Items(1), fc.Text)
            Using bmp As New Bitmap(200, 20), g = Graphics.FromImage(bmp)
                ' Measures item 1, starting from a height of 0.
                Dim m As New MeasureItemEventArgs(g, 1, 0)
                Raise(fc, "OnMeasureItem", m)
                ' A row is one line of its own family at 10 pt, measured here, plus 1.
                Using f As New Font(CStr(fc.Items(1)), 10), cg = fc.CreateGraphics()
                    ' Example: a 10 pt line measuring 15.6 px gives CInt = 16, and 16 + 1 = 17.
                    Assert.Equal(CInt(cg.MeasureString(f.Name, f).Height) + 1, m.ItemHeight)
                End Using
                ' Only checks that drawing the row with its own family completes without throwing.
                Raise(fc, "OnDrawItem", New DrawItemEventArgs(g, fc.Font, New Rectangle(0, 0, 200, m.ItemHeight), 1, DrawItemState.None))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AdvNumericUpDownTakesSuffixedTextStepsAndClamps()
        Dim ud As New AdvNumericUpDown
        Using frm = Shown(ud)
            Raise(ud, "OnClick", EventArgs.Empty)
            Dim box = CType(Member(ud, "TxtBx1"), TextBox)
            ' A click on the control reveals the private text box used for typed entry.
            Assert.True(box.Visible)
            box.Text = "50m"
            Raise(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.False(box.Visible)
            ' The suffix m scales by 1/1000, so "50m" gives 0.05. Enter commits the value and
            ' hides the box.
            Assert.Equal(0.05, ud.Value, 6)

            ud.Value = 10
            Raise(Member(ud, "BvBtnUp"), "OnClick", EventArgs.Empty)
            ' A linear step raises 10 to 11.
            Assert.Equal(11, ud.Value)
            ud.StepType = TypeOfIncrement.PowerOf2
            Raise(Member(ud, "BvBtnUp"), "OnClick", EventArgs.Empty)
            ' With PowerOf2, a step up from 11 goes to the next power of two, 16.
            Assert.Equal(16, ud.Value)

            ud.Value = 500
            ' 500 is clamped to 100, the default maximum.
            Assert.Equal(100, ud.Value)
            ud.Increment = "2K"
            ud.Maximum = "-5"
            ud.Value = 0
            ' The maximum is now -5, so 0 is clamped down to it.
            Assert.Equal(-5, ud.Value)
            ud.Value = -3000
            ' -3000 is raised to -2005, the lowest value the control accepts with these settings.
            Assert.Equal(-2005, ud.Value)
            ' A pressed button fills with the BackColor given after construction (seen at its edge).
            Dim up = CType(Member(ud, "BvBtnUp"), BVButton)
            up.BackColor = Color.Red
            up.BtnState = ButtonState.Pushed
            Using bmp As New Bitmap(up.Width, up.Height), g = Graphics.FromImage(bmp)
                ' Redraw is called directly, with the button as sender, to paint it into the
                ' bitmap.
                up.Redraw(up, New PaintEventArgs(g, up.ClientRectangle))
                ' The corner pixel shows the fill colour, which was set on the button only after
                ' it was built.
                Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(up.Width - 1, up.Height - 1).ToArgb)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DsgVisorXYIsAPlainPanelOnAForm()
        Dim v As New DsgVisorXY
        Using frm = Shown(v)
            ' The panel's default size.
            Assert.Equal(New Size(320, 312), v.Size)
            Assert.True(v.Visible)
        End Using
    End Sub

End Class
