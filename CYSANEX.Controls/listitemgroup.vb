' A ListItem that can hold its own child items under a header row with a plus/minus toggle, drawn
' and laid out the same way as ItemGroup. Children stack below the header, and setting Y or
' Location lays them out again. The toggle flips the expanded state and raises OnExpand. Its
' geometry lives in a FrameBorders rather than in the base rectangle.
Imports System.Drawing
Imports System.Windows.Forms
Imports CYSANEX.Controls.GraphicsObjects
Imports CYSANEX.Core

Public Class ListItemGroup
    Inherits ListItem

    Protected intExpanded As Boolean

    Protected intBrushCell As SolidBrush
    Protected intSelectedObj As Object
    Protected AList As BVArrayList
    Protected intRect As FrameBorders

    Public Sub New(ByVal ParentControl As CategorizedList, ByVal MemberName As String)
        MyBase.New(ParentControl, MemberName)
    End Sub

    ''' <summary>
    ''' The ListItem constructor calls this override in place of the base Initialize, so the base
    ''' rectangle is not set up here. Instead, intRect holds the geometry that Height, Y and
    ''' Location use.
    ''' </summary>
    Protected Overrides Sub Initialize(ByVal ParentControl As CategorizedList, ByVal MemberName As String)
        intName = MemberName
        AList = New BVArrayList
        intExpanded = True
        intBVButton = New BVButton(intParentControl, New Point(0, 0), New Bitmap(Me.GetType, "Plus.bmp"), New Bitmap(Me.GetType, "Minus.bmp")) 'plus
        intBVButton.ButtonStyle = EButtonStyle.BVToggle
        intRect = New FrameBorders(0, 0, ParentControl.Width, ParentControl.Height)
        intRect.Reset(ParentControl.DefaultRowHeight, 0, ParentControl.DefaultRowHeight, 0)

        intPen = New Pen(Color.LightGray)

        intBrushCell = New SolidBrush(CType(intParentControl, CategorizedList).GroupColor)

        intPen.Width = 1
        intBackColor = Color.White
        intForeColor = Color.Black
        intBrush = New SolidBrush(intBackColor)
        intBrushText.Color = intParentControl.ForeColor
        intFont = New Font("Arial", 10, FontStyle.Bold)

    End Sub


    Public Overrides ReadOnly Property Height() As Integer
        Get
            Dim total As Integer
            Dim i As Integer
            ' When expanded, the height is TopBorder plus the children plus 2, and it is also
            ' stored in intRect.Height; when collapsed, it is TopBorder + 1.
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
                ' Sums the heights of items 0 through index inclusive; an empty list gives
                ' TopBorder instead.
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
        ' Unlike ItemGroup.Add, this neither sets the item's ParentGroup nor subscribes to its
        ' events, so child selections are not relayed through this group.
        AList.Add(itm)
    End Sub

    Public Sub Clear()
        ' Each child is told its parent is going away before the list is emptied.
        For Each itm As ItemBase In AList
            itm.On_ParentDisposed(Me, EventArgs.Empty)
        Next
        AList.Clear()
    End Sub

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs)
        p.Graphics.FillRectangle(intBrushCell, intRect.X, intRect.Y, intRect.Width, CType(intParentControl, CategorizedList).DefaultRowHeight)
        If intExpanded Then
            ' The header band fills the full width for one row; when expanded, a strip one row
            ' wide runs down the left for the whole group height.
            p.Graphics.FillRectangle(intBrushCell, intRect.X, intRect.Y, CType(intParentControl, CategorizedList).DefaultRowHeight, intRect.Height - 1)
            For i As Integer = 0 To AList.Count - 1
                CType(AList(i), ItemBase).Redraw(sender, p)
            Next i
        End If
        intBVButton.Redraw(sender, p)
        p.Graphics.DrawString(intName, intFont, intBrushText, intRect.XLabelsWidth + 1, intRect.Y)


    End Sub
    Protected Sub SetPositions()
        ' Children stack from Y + TopBorder. With Y 0, TopBorder 18 and rows of 18 and 18, they
        ' land at 18 and 36, and the height becomes 54 - 0 + 2 = 56.
        Dim yPos As Integer = intRect.Y + intRect.TopBorder
        intBVButton.Location = New Point(intRect.X + 2, intRect.Y + 2) 'plus

        For i As Integer = 0 To AList.Count - 1
            CType(AList(i), ItemBase).Y = yPos
            yPos += CType(AList(i), ItemBase).Height
        Next
        intRect.Height = yPos - intRect.Y + 2
    End Sub

    Protected WithEvents intBVButton As BVButton

    Protected Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles intBVButton.Click
        ' Pushed means collapsed; OnExpand lets listeners lay out again.
        intExpanded = Not intBVButton.Pushed
        RaiseEvent OnExpand(Me, New EventArgs)
    End Sub

    Public Event OnExpand(ByVal sender As Object, ByVal e As EventArgs)
End Class
