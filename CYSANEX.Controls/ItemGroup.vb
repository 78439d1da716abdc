' Draws one named category of a CategorizedList: a header row with a plus/minus toggle and a bold
' label, followed by its ListItems laid out one below another. Height and SetPositions both stack
' the children under the header, and setting Y or Location re-runs that layout. The toggle flips
' the expanded state and raises OnExpand. Selection and focus events from children are relayed
' with the group as sender, after the child's object is stored. Groups compare by name.
Imports System.Windows.Forms
Imports System.Drawing
Imports CYSANEX.Controls.GraphicsObjects
Imports CYSANEX.Core

<Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026")> _
<CLSCompliant(True)> _
Public Class ItemGroup
    Inherits ItemBase
    Implements IComparable

    ''' <summary>
    ''' False hides the children: Height drops to the header alone and Redraw skips them.
    ''' </summary>
    Protected intExpanded As Boolean

    Protected intText As String
    Protected intBrushCell As SolidBrush
    Protected intSelectedObj As Object
    Protected AList As BVArrayList
    Protected intRect As FrameBorders
    Protected WithEvents intBVButton As BVButton

    Public Event OnExpand(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New(ByVal ParentControl As CategorizedList, ByVal Category As String)
        MyBase.New(ParentControl)

        intText = Category 'name of the category
        Initialize()

    End Sub

    Protected Overridable Sub Initialize()
        AList = New Core.BVArrayList
        intExpanded = True
        intBVButton = New BVButton(intParentControl, New Point(0, 0), New Bitmap(Me.GetType, "Plus.bmp"), New Bitmap(Me.GetType, "Minus.bmp")) 'plus
        intBVButton.ButtonStyle = EButtonStyle.BVToggle
        intRect = New FrameBorders(0, 0, intParentControl.Width, intParentControl.Height)
        ' Borders come from the parent's row height and top border; TopBorder, read by the layout
        ' code, sets how far below Y the first child goes.
        intRect.Reset(CType(intParentControl, CategorizedList).DefaultRowHeight, _
                      CType(intParentControl, CategorizedList).TopBorder - 2, _
                      CType(intParentControl, CategorizedList).DefaultRowHeight, 0)

        intPen = New Pen(Color.LightGray)

        intBrushCell = New SolidBrush(CType(intParentControl, CategorizedList).GroupColor)

        intPen.Width = 1
        intBackColor = Color.White
        intForeColor = Color.Black
        intBrush = New SolidBrush(intBackColor)
        intBrushText.Color = intParentControl.ForeColor
        intFont = New Font("Arial", 10, FontStyle.Bold)

    End Sub

    Public ReadOnly Property InnerObject() As Object
        Get
            Return intSelectedObj
        End Get
    End Property

    Public Property Name() As String
        Get
            Return intText
        End Get
        Set(ByVal Value As String)
            If Value <> "" Then
                intText = Value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property Height() As Integer
        Get
            Dim total As Integer
            Dim i As Integer
            ' Height is recomputed on each read and also written to intRect.Height. When expanded
            ' it is TopBorder plus the children plus 2, so a 20 pixel border and two 18 pixel rows
            ' give 58; when collapsed it is TopBorder + 1, here 21.
            If intExpanded Then
                total = intRect.TopBorder
                For i = 0 To AList.Count - 1
                    total += CType(AList(i), ItemBase).Height
                Next i
                intRect.Height = total + 2
                Return intRect.Height
            Else
                Return intRect.TopBorder + 1
            End If
        End Get
    End Property

    Public Overrides Property Y() As Integer
        Get
            Return intRect.Y
        End Get
        Set(ByVal Value As Integer)
            intRect.Y = Value
            SetPositions()
        End Set
    End Property

    Public Overrides Property Location() As Point
        Get
            Return Me.intRect.Location
        End Get
        Set(ByVal Value As Point)
            intRect.Location = Value
            SetPositions()
        End Set
    End Property

    Private ReadOnly Property GetInitialItemYPosition(ByVal index As Integer) As Integer
        Get
            Dim total As Integer
            If AList.Count = 0 Then
                Return intRect.TopBorder
            Else
                ' Sums the heights of items 0 through index inclusive, so heights 18 and 18 with
                ' index 1 give 36; an empty list gives TopBorder instead.
                If index < AList.Count And index >= 0 Then
                    total = 0
                    For i As Integer = 0 To index
                        total += CType(AList(i), ItemBase).Height
                    Next i
                    Return total
                Else
                    Stop
                End If
            End If
        End Get
    End Property

    Private ReadOnly Property GetTotalItemHeight() As Integer
        Get
            Return GetInitialItemYPosition(AList.Count - 1)
        End Get
    End Property

    Public Sub Add(ByVal itm As ListItem)
        AList.Add(itm)
        ' Links the item back to this group and relays its Selected and ItemFocused events; Clear
        ' undoes both.
        itm.ParentGroup = Me
        AddHandler itm.Selected, AddressOf On_SomeSelected
        AddHandler itm.ItemFocused, AddressOf On_ItemFocused
    End Sub

    Public Sub Clear()
        Dim itm As ListItem
        ' For each item, the handlers are removed before the item is told its parent is going
        ' away, and the list is emptied only after the loop.
        For i As Integer = 0 To AList.Count - 1
            itm = CType(AList(i), ListItem)
            RemoveHandler itm.Selected, AddressOf On_SomeSelected
            RemoveHandler itm.ItemFocused, AddressOf On_ItemFocused
            itm.On_ParentDisposed(Me, EventArgs.Empty)
        Next i
        AList.Clear()
    End Sub

    Protected Sub SetPositions()
        ' Children are placed top down from Y + TopBorder, each one its own height below the last.
        ' With Y 40, TopBorder 20 and two 18 pixel rows they land at 60 and 78, and the height
        ' becomes 96 - 40 + 2 = 58.
        Dim yPos As Integer = intRect.Y + intRect.TopBorder
        intBVButton.Location = New Point(intRect.X + 2, intRect.Y + 2) 'plus

        For i As Integer = 0 To AList.Count - 1
            CType(AList(i), ItemBase).Y = yPos
            yPos += CType(AList(i), ItemBase).Height
        Next
        intRect.Height = yPos - intRect.Y + 2
    End Sub

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs)
        ' The header band spans the full width and one row height; when expanded, a strip one row
        ' height wide runs down the left beside the children.
        p.Graphics.FillRectangle(intBrushCell, intRect.X, intRect.Y, intRect.Width, CType(intParentControl, CategorizedList).DefaultRowHeight)
        If intExpanded Then
            p.Graphics.FillRectangle(intBrushCell, intRect.X, intRect.Y, CType(intParentControl, CategorizedList).DefaultRowHeight, intRect.Height - 1)
            For i As Integer = 0 To AList.Count - 1
                CType(AList(i), ItemBase).Redraw(sender, p)
            Next i
        End If
        intBVButton.Redraw(sender, p)
        p.Graphics.DrawString(intText, intFont, intBrushText, intRect.XLabelsWidth + 1, intRect.Y)
    End Sub

    Protected Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles intBVButton.Click
        ' A pushed toggle means collapsed; OnExpand is raised so listeners can lay out again,
        ' since Height has changed.
        intExpanded = Not intBVButton.Pushed
        RaiseEvent OnExpand(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Selected and ItemFocused events from the items of an expanded group are passed on with the
    ''' group itself as sender, after InnerObject takes the item's object.
    ''' </summary>
    Protected Sub On_SomeSelected(ByVal sender As Object, ByVal e As EventArgs)
        If Not intExpanded Then Exit Sub
        intSelectedObj = CType(sender, ListItem).objPtr
        OnSomeSelected(Me, e)
    End Sub
    Protected Sub On_ItemFocused(ByVal sender As Object, ByVal e As EventArgs)
        If Not intExpanded Then Exit Sub
        intSelectedObj = CType(sender, ListItem).objPtr
        RaiseItemFocused(Me, e)
    End Sub

    Public Overrides Sub OnSomeSelected(ByVal sender As Object, ByVal e As EventArgs)
        ' When the call comes from anything other than this group, intSelectObj is set to not
        ' selected before the event is raised on with the original sender.
        If Not sender Is Me Then
            intSelectObj.IsSelected = False
        End If
        RaiseSelected(sender, e)
    End Sub

#Region "IComparable"

    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        If TypeOf obj Is ItemGroup Then
            ' Returns 1 when the other group's name sorts before this one's, giving ascending
            ' order by name: a group named Beta compared with one named Alpha gives 1. Anything
            ' that is not an ItemGroup gives -1.
            If CType(obj, ItemGroup).intText < intText Then
                Return 1
            ElseIf CType(obj, ItemGroup).intText = intText Then
                Return 0
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function

#End Region

End Class
