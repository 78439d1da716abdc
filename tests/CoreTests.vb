''' <summary>
''' Tests of CYSANEX.Core: messages, namespaces, names, collections, selection, serialization
''' and text wrapping.
''' </summary>
Public Class CoreTests

    ''' <summary>
    ''' A member of a namespace as ParameterBase is one: its name is its SpaceableDescribible's.
    ''' </summary>
    Private Class Member
        Implements INameable
        ''' <summary>
        ''' The namespace record that holds this member's name; it is created with the member as its
        ''' parent.
        ''' </summary>
        Public Space As SpaceableDescribible
        Sub New(ByVal [NameSpace] As String, ByVal Name As String)
            Space = New SpaceableDescribible(Me, [NameSpace], Name)
        End Sub
        Public Property Name() As String Implements INameable.Name
            Get
                ' Name reads and writes go through Space, so a rename is subject to the
                ' namespace's checks; a clash is refused, as the test below shows.
                Return Space.Name
            End Get
            Set(ByVal Value As String)
                Space.Name = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds nothing, so the test exercises BVCollectionBase's own behaviour through it.
    ''' </summary>
    Private Class Items
        Inherits BVCollectionBase
    End Class

    <Serializable()> _
    Private Class Block
        Inherits SerializableBlock
        Public Text As String
        Public Value As Double
        ''' <summary>
        ''' Used for normal construction; the protected constructor below is the one deserialization
        ''' calls.
        ''' </summary>
        Sub New()
        End Sub
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            ' Reads back the same keys that GetObjectData writes. Renaming a key on one side only
            ' would break deserialization.
            Text = info.GetString("Text")
            Value = info.GetDouble("Value")
        End Sub
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            info.AddValue("Text", Text)
            info.AddValue("Value", Value)
        End Sub
    End Class

    <Fact>
    Public Sub MessageManagerRaisesKeepsLastAndFollowsDebug()
        Dim got As New List(Of String)
        ' The "msg" and "exc" prefixes show which of the two events each message went through.
        Dim h As MessageManager.SendMessageEventHandler = Sub(s, e) got.Add("msg " & e.Message)
        Dim hx As MessageManager.SendExcepcionMessageEventHandler = Sub(s, e) got.Add("exc " & e.Message)
        ' Debug and the handlers are shared state, so both are saved here and restored in Finally
        ' for the tests that run after this one.
        Dim oldDebug As MessageManager.DebugMode = MessageManager.Debug
        AddHandler MessageManager.SendMessage, h
        AddHandler MessageManager.SendExcepcionMessage, hx
        Try
            Dim sender As New Object
            Assert.True(MessageManager.Send(sender, New MessageEventArgs("one")))
            Assert.True(MessageManager.Send(sender, New MessageEventArgs("two", MessageEventArgs.EMessageType.Excepcion)))
            Assert.True(MessageManager.Send("CoreTests.Messages", New MessageEventArgs("three", MessageEventArgs.EMessageType.Warning)))
            ' Default and Warning messages go through SendMessage, Excepcion messages through
            ' SendExcepcionMessage, each exactly once.
            Assert.Equal(New String() {"msg one", "exc two", "msg three"}, got)
            ' The sender's last message is "two", which replaced "one". A sender that never sent
            ' anything gets the "No message" placeholder.
            Assert.Equal("two", MessageManager.Message(sender).Message)
            Assert.Equal("No message", MessageManager.Message(New Object).Message)
            ' A sender keeps only its last message, and the latest sender comes last.
            Dim senders As New ArrayList(MessageManager.LastSenders)
            Dim messages As New ArrayList(MessageManager.LastMessages)
            ' The object sender is second to last and the string sender last, so its re-send moved
            ' it to the end rather than duplicating it.
            Assert.Equal(senders.Count - 2, senders.IndexOf(sender))
            Assert.Equal("CoreTests.Messages", senders(senders.Count - 1))
            Assert.Equal("three", messages(messages.Count - 1).Message)

            MessageManager.Debug = MessageManager.DebugMode.Errors
            ' In Errors mode an Information message is not sent and Send returns False.
            Assert.False(MessageManager.Send(sender, New MessageEventArgs("four")))
            Assert.True(MessageManager.Send(sender, New MessageEventArgs("five", MessageEventArgs.EMessageType.Error)))
            MessageManager.Debug = MessageManager.DebugMode.None
            ' In None mode even an Error is not sent.
            Assert.False(MessageManager.Send(sender, New MessageEventArgs("six", MessageEventArgs.EMessageType.Error)))
        Finally
            MessageManager.Debug = oldDebug
            RemoveHandler MessageManager.SendMessage, h
            RemoveHandler MessageManager.SendExcepcionMessage, hx
        End Try
    End Sub

    <Fact>
    Public Sub NameSpaceManagerAddsFindsAndRemovesOnlyEmptyNameSpaces()
        Dim ns As String = "CoreTests.NameSpaces"
        Dim c As NSMemberContainer = NameSpaceManager.Add(ns)
        ' Adding a name that already exists returns the existing container.
        Assert.Same(c, NameSpaceManager.Add(ns))
        Assert.Same(c, NameSpaceManager.GetNameSpace(ns))
        Assert.Same(c, NameSpaceManager.Item(ns))
        Assert.Contains(ns, New ArrayList(NameSpaceManager.NameSpaces).ToArray)
        Assert.Equal(ns, c.Name)
        c.Name = ns & "r"
        ' Renaming the container re-keys it in the manager, under the new name only.
        Assert.Same(c, NameSpaceManager.Item(ns & "r"))
        Assert.False(NameSpaceManager.Contains(ns))
        c.Name = ns

        Dim m As New DescribibleBase With {.Name = "m"}
        Assert.True(c.Add(m))
        ' A second Add of the same member is refused.
        Assert.False(c.Add(m))
        Assert.True(c.Contains("m"))
        Assert.False(c.Contains("n"))
        Assert.Equal(New Object() {m}, c.Members)
        Assert.False(NameSpaceManager.Remove(ns))
        ' Removing a namespace that still has members fails and posts an Error message with the
        ' NameSpaceManager type as sender.
        Assert.Equal(MessageEventArgs.EMessageType.Error, MessageManager.Message(GetType(NameSpaceManager)).MessageType)
        Assert.True(NameSpaceManager.Contains(ns))

        Assert.True(c.Remove(m))
        Assert.False(c.Contains(m))
        Assert.Equal(0, c.Count)
        ' Once the namespace is empty, Remove succeeds and Item returns Nothing for its name.
        Assert.True(NameSpaceManager.Remove(ns))
        Assert.False(NameSpaceManager.Contains(ns))
        Assert.Null(NameSpaceManager.Item(ns))
    End Sub

    <Fact>
    Public Sub SpaceableNamesAreUniqueAndMoveBetweenNameSpaces()
        Dim a As New Member("CoreTests.SpaceA", "x"), b As New Member("CoreTests.SpaceA", "y")
        ' FullName joins the namespace and the name with a dot.
        Assert.Equal("CoreTests.SpaceA.x", a.Space.FullName)
        Assert.Same(a, a.Space.Parent)
        a.Name = "y"
        ' "y" is taken by b in the same namespace, so the rename is refused: the name stays "x"
        ' and a Warning is posted with a.Space as sender.
        Assert.Equal("x", a.Name)
        Assert.Equal(MessageEventArgs.EMessageType.Warning, MessageManager.Message(a.Space).MessageType)

        b.Space.NameSpace = "CoreTests.SpaceB"
        ' SpaceB does not exist yet, so the move is refused.
        Assert.Equal("CoreTests.SpaceA", b.Space.NameSpace)
        Dim target As NSMemberContainer = NameSpaceManager.Add("CoreTests.SpaceB")
        b.Space.NameSpace = "CoreTests.SpaceB"
        Assert.Equal("CoreTests.SpaceB.y", b.Space.FullName)
        ' Once SpaceB exists, the move succeeds and b leaves SpaceA's container.
        Assert.True(target.Contains(b))
        Assert.False(a.Space.MembersContainer.Contains(b))
        Dim c As New Member("CoreTests.SpaceA", "y")
        c.Space.NameSpace = "CoreTests.SpaceB"
        ' c carries the same name as b in SpaceB; whatever container c ends up reporting, it must
        ' hold c.
        Assert.True(c.Space.MembersContainer.Contains(c))

        ' With no description set, Description returns the name.
        Assert.Equal("x", a.Space.Description)
        a.Space.BriefDescription = "brief"
        Assert.Equal("brief", a.Space.Description)
        a.Space.Description = "long"
        ' An explicit Description takes precedence over BriefDescription.
        Assert.Equal("long", a.Space.Description)
    End Sub

    <Fact>
    Public Sub BVCollectionBaseListOperationsRaiseChange()
        ' A trace of the contents: [A], then [A,B,C], [A,X,B,C], [Z,X,B,C]; the missing item
        ' changes nothing; then [Z,X,C] and finally [X,C].
        Dim c As New Items, changes As Integer
        AddHandler c.Change, Sub(s, e) changes += 1
        Dim l As IList = c
        Assert.Equal(0, l.Add("A"))
        c.AddRange(New Object() {"B", "C"})
        c.Insert(1, "X")
        l(0) = "Z"
        c.Remove("none")
        c.Remove("B")
        c.RemoveAt(0)
        ' Seven calls produce six Change events.
        Assert.Equal(6, changes)
        Assert.Equal(1, c.IndexOf("C"))
        Assert.True(c.Contains("X"))
        Dim seen As New List(Of Object), pairs As Integer
        For Each o As Object In c
            seen.Add(o)
            For Each p As Object In c
                pairs += 1
            Next
        Next
        Assert.Equal(New Object() {"X", "C"}, seen)
        ' Nested loops give 2 x 2 = 4 pairs, so the inner enumeration does not disturb the outer
        ' one.
        Assert.Equal(4, pairs)
        Dim arr(2) As Object
        c.CopyTo(arr, 1)
        ' CopyTo starts at index 1 and leaves slot 0 untouched.
        Assert.Equal(New Object() {Nothing, "X", "C"}, arr)
        c.Clear()
        Assert.Equal(0, c.Count)
        ' Clear empties the collection but raises no Change.
        Assert.Equal(6, changes)
    End Sub

    <Fact>
    Public Sub SeleccionableCountsInstancesAndSelections()
        ' The counts are shared across all instances, so the test measures deltas from these
        ' starting values.
        Dim n As Integer = Seleccionable.Count, sel As Integer = Seleccionable.SelectedCount
        Dim a As New Seleccionable, b As New Seleccionable
        Assert.Equal(n + 2, Seleccionable.Count)
        a.IsSelected = True
        ' Selecting an already selected object is not counted twice.
        a.IsSelected = True
        b.IsSelected = True
        Assert.True(a.IsSelected)
        Assert.Equal(sel + 2, Seleccionable.SelectedCount)
        a.IsSelected = False
        b.IsSelected = False
        Assert.Equal(sel, Seleccionable.SelectedCount)
    End Sub

    <Fact>
    Public Sub SerializableBlockReadsBackItsOwnAndExactBytes()
        Dim b As New Block With {.Text = "abc", .Value = 2.5}
        ' A round trip through the class's own Serialize and DeSerialize keeps both fields.
        Dim back As Block = CType(SerializableBlock.DeSerialize(SerializableBlock.Serialize(b)), Block)
        Assert.Equal("abc", back.Text)
        Assert.Equal(2.5, back.Value)
        ' The bytes of the object alone, as a file holds them.
        Dim ms As New IO.MemoryStream
        Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        bf.Serialize(ms, b)
        ' DeSerialize also accepts the bytes that a plain BinaryFormatter writes for the object.
        back = CType(SerializableBlock.DeSerialize(ms.ToArray), Block)
        Assert.Equal("abc", back.Text)
    End Sub

    ''' <summary>
    ''' True when a row from Top to Bottom - 1 holds a dark pixel.
    ''' </summary>
    Private Shared Function Ink(ByVal bmp As Bitmap, ByVal Top As Integer, ByVal Bottom As Integer) As Boolean
        ' Bottom is clamped to the bitmap's height, so a band that runs past the image reads only
        ' the rows that exist. An empty range returns False.
        For y As Integer = Top To System.Math.Min(Bottom, bmp.Height) - 1
            For x As Integer = 0 To bmp.Width - 1
                ' A red channel below 128 counts as ink, given black text drawn on white.
                If bmp.GetPixel(x, y).R < 128 Then Return True
            Next
        Next
        Return False
    End Function

    ' Line k of the text is drawn from y = Bounds.Y + k * lh.
    <Fact>
    Public Sub TextArrayWrapperDrawsEveryLineInItsWidth()
        Using bmp As New Bitmap(200, 120), G As Graphics = Graphics.FromImage(bmp), f As New Font(FontFamily.GenericSansSerif, 10)
            ' The line pitch: the height of a space plus 2. Example: 15.6 px gives CInt = 16, plus
            ' 2 = 18.
            Dim lh As Integer = CInt(G.MeasureString(" ", f).Height) + 2
            Dim w As New TextArrayWrapper
            ' At 30 px wide, "aaaa bbbb" cannot fit on one line and wraps.
            w.Bounds = New Rectangle(0, 0, 30, 120)
            ' Each text with the lines (1 = ink) expected in the first three line bands.
            Dim cases(,) As String = {{"aaaa bbbb", "110"}, {"a" & vbCrLf & "b", "110"}, {"a" & vbCrLf & vbCrLf & "b", "101"}}
            For i As Integer = 0 To cases.GetUpperBound(0)
                G.Clear(Color.White)
                w.Text = cases(i, 0)
                ' WrappText splits the text for this width before Draw paints it.
                w.WrappText(G, f)
                w.Draw(G, f, Brushes.Black)
                Dim lines As String = ""
                For k As Integer = 0 To 2
                    ' Band k covers rows k * lh to (k + 1) * lh - 1.
                    lines &= If(Ink(bmp, k * lh, (k + 1) * lh), "1", "0")
                Next
                Assert.Equal(cases(i, 1), lines)
            Next

            G.Clear(Color.White)
            w.Bounds = New Rectangle(100, 60, 100, 60)
            w.Draw("a", G, f, Brushes.Black)
            Assert.False(Ink(bmp, 0, 60))
            ' This Draw overload starts at the Bounds origin, so the ink begins at y 60 and
            ' nothing is drawn above it.
            Assert.True(Ink(bmp, 60, 60 + lh))
        End Using
    End Sub
End Class
