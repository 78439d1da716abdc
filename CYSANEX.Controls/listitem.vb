' Draws one named row of a CategorizedList and carries the caller's object for it. Initialize
' sizes the row to one default row height, and Redraw paints the name, centered vertically, inside
' an outlined rectangle. Items compare by name for sorting.
Imports System.Drawing
Imports System.Windows.Forms

<Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026")> _
<CLSCompliant(True)> _
Partial Public Class ListItem
    Inherits ItemBase
    Implements IComparable

    Protected intName As String
    ''' <summary>
    ''' Set by ItemGroup.Add when the item joins a group.
    ''' </summary>
    Protected intParentGroup As ItemGroup
    Protected intObjPtr As Object
    ''' <summary>
    ''' The object given to CategorizedList.Add, handed on when the item is clicked.
    ''' </summary>
    Public Property objPtr() As Object
        Get
            Return intObjPtr
        End Get
        Set(ByVal Value As Object)
            intObjPtr = Value
        End Set
    End Property

    Public Sub New(ByVal ParentControl As CategorizedList, ByVal Description As String)
        MyBase.New(ParentControl)
        Initialize(ParentControl, Description)
    End Sub

    ''' <summary>
    ''' The description is the name. The item is one default row high, from the group's left strip
    ''' to the right of the data area.
    ''' </summary>
    Protected Overridable Sub Initialize(ByVal ParentControl As CategorizedList, ByVal Description As String)
        intName = Description
        intRectangle = New Rectangle(ParentControl.DefaultRowHeight, 0, ParentControl.DataWidth - ParentControl.DefaultRowHeight, ParentControl.DefaultRowHeight)
    End Sub

    Public Property ParentGroup() As ItemGroup
        Get
            Return intParentGroup
        End Get
        Set(ByVal Value As ItemGroup)
            intParentGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' Fixed at the row height set in Initialize.
    ''' </summary>
    Public Overrides ReadOnly Property Height() As Integer
        Get
            Return intRectangle.Height
        End Get
    End Property

    Protected Sub DrawText(ByVal text As String, ByVal p As PaintEventArgs)
        Dim StringSize As SizeF = p.Graphics.MeasureString(text, intFont)
        ' Text is centered vertically: in a 20 pixel row, 14 pixel text is drawn 10 - 7 = 3 pixels
        ' below the row top, 1 pixel in from the left edge.
        p.Graphics.DrawString(text, intFont, intBrushText, intRectangle.Left + 1, intRectangle.Y + 0.5 * intRectangle.Height - 0.5 * StringSize.Height)
        p.Graphics.DrawRectangle(intPen, intRectangle)
    End Sub

    Overrides Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs)
        DrawText(intName, p)
    End Sub

#Region "IComparable"

    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        If TypeOf obj Is ListItem Then
            ' Returns 1 when the other item's name sorts before this one's, giving ascending order
            ' by name; any other type gives -1.
            If CType(obj, ListItem).intName < intName Then
                Return 1
            ElseIf CType(obj, ListItem).intName = intName Then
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
