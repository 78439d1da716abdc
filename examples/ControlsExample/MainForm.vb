''' <summary>
''' Example program: one form, built in code, that hosts the library's controls with a little data
''' of its own. The status line at the bottom shows what the controls report.
''' </summary>
Public Class MainForm
    Inherits Form

    ' Function names offered by the editor's IntelliSense and by the function dialog.
    Private Shared ReadOnly Functions() As String = {"sin(", "cos(", "exp(", "log("}

    ''' <summary>
    ''' Every control except Dialog1 is created here, before the constructor body runs, so the
    ''' constructor can size and fill them straight away.
    ''' </summary>
    Private WithEvents ToolBar1 As New BVToolBar
    Private WithEvents ScrollBar1 As New CYSANEX.Controls.HScrollBar
    Private WithEvents Viewer1 As New ImageViewer
    Private WithEvents List1 As New CategorizedList
    Private WithEvents Editor1 As New Editor
    Private WithEvents BtnFunctions As New Button
    ''' <summary>
    ''' Dialog1 starts as Nothing and is built on the first button click; assigning a WithEvents
    ''' field is what attaches the Dialog1_BeforeClose handler.
    ''' </summary>
    Private WithEvents Dialog1 As FunctionDialog
    Private WithEvents Colors1 As New ColorComboBox
    Private WithEvents Fonts1 As New FontComboBox
    Private WithEvents UpDown1 As New AdvNumericUpDown
    Private Status As New Label

    <STAThread()> _
    Public Shared Sub Main()
        ' Visual styles must be enabled before Run creates the first window, or the controls keep
        ' the classic look.
        Application.EnableVisualStyles()
        Application.Run(New MainForm)
    End Sub

    Public Sub New()
        Text = "CYSANEX controls example"
        ClientSize = New Size(600, 400)
        Status.Dock = DockStyle.Bottom
        Status.BorderStyle = BorderStyle.Fixed3D
        Status.Text = "Ready"

        ' Toolbar: one band with a push button, a toggle button and a drop-down button.
        ToolBar1.ButtonSize = New Size(24, 24)
        ToolBar1.ImageList = New ImageList
        ' The three images take positions 0, 1 and 2 in the list, which are the ImageIndex values
        ' passed to ToolButton below; their shape arguments use the same numbers.
        ToolBar1.ImageList.Images.Add(Picture(16, 16, Color.SteelBlue, 0))
        ToolBar1.ImageList.Images.Add(Picture(16, 16, Color.ForestGreen, 1))
        ToolBar1.ImageList.Images.Add(Picture(16, 16, Color.OrangeRed, 2))
        Dim band As New BVToolBarBand("band1")
        ToolBar1.Bands.Add(band)
        band.Buttons.Add(ToolButton("push", ToolBarButtonStyle.PushButton, 0, "A push button"))
        band.Buttons.Add(ToolButton("toggle", ToolBarButtonStyle.ToggleButton, 1, "A toggle button"))
        Dim drop As BVToolBarButton = ToolButton("dropdown", ToolBarButtonStyle.DropDownButton, 2, "A drop-down button")
        ' Both menu items share Menu_Click, which tells them apart by the sender's Text.
        drop.DropDownMenu = New ContextMenu(New MenuItem() {New MenuItem("One", AddressOf Menu_Click), New MenuItem("Two", AddressOf Menu_Click)})
        band.Buttons.Add(drop)

        ScrollBar1.SetBounds(8, 36, 300, 20)
        Viewer1.SetBounds(8, 64, 146, 300)
        List1.SetBounds(162, 64, 146, 300)
        Editor1.SetBounds(320, 36, 270, 150)
        BtnFunctions.SetBounds(320, 194, 130, 24)
        BtnFunctions.Text = "Function dialog..."
        Colors1.SetBounds(320, 226, 180, 24)
        Fonts1.SetBounds(320, 256, 180, 24)
        UpDown1.SetBounds(320, 286, 112, 24)

        ' Only Status is docked; every other control keeps the fixed bounds set above.
        Controls.AddRange(New Control() {ToolBar1, ScrollBar1, Viewer1, List1, Editor1, BtnFunctions, Colors1, Fonts1, UpDown1, Status})

        ' Data: three generated images, two categories of items and the function names.
        Viewer1.Add("circle", Picture(64, 48, Color.SteelBlue, 0), "A blue circle")
        Viewer1.Add("square", Picture(64, 48, Color.ForestGreen, 1), "A green square")
        Viewer1.Add("triangle", Picture(64, 48, Color.OrangeRed, 2), "A red triangle")
        List1.Add("apple", "Apple", "Fruit")
        List1.Add("pear", "Pear", "Fruit")
        List1.Add("carrot", "Carrot", "Vegetables")
        List1.Add("leek", "Leek", "Vegetables")
        For Each name As String In Functions
            ' Each function name is wrapped in a BuitlInFunctionContainer matched by that same
            ' name. OperatorType is left at its default, Function, the first member of its enum.
            Editor1.Add(New CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer With {.FunctionStringComparer = name}, name, Nothing)
        Next
        ' Any message sent through MessageManager's shared event is shown in the status line as
        ' well.
        AddHandler MessageManager.SendMessage, AddressOf OnMessage
    End Sub

    Private Function ToolButton(ByVal name As String, ByVal style As ToolBarButtonStyle, ByVal image As Integer, ByVal tip As String) As BVToolBarButton
        Dim btn As New BVToolBarButton(name)
        btn.Style = style
        btn.ImageIndex = image
        btn.ToolTipText = tip
        Return btn
    End Function

    ''' <summary>
    ''' Draws a filled circle (0), square (1) or triangle (2) on a white bitmap.
    ''' </summary>
    Private Shared Function Picture(ByVal w As Integer, ByVal h As Integer, ByVal c As Color, ByVal shape As Integer) As Bitmap
        Dim bmp As New Bitmap(w, h)
        ' Using disposes the Graphics and the brush, but not the bitmap, which goes back to the
        ' caller.
        Using g As Graphics = Graphics.FromImage(bmp), br As New SolidBrush(c)
            g.Clear(Color.White)
            ' The shape fills the middle three quarters of the bitmap, using integer division: 64
            ' by 48 gives a 48 by 36 rectangle at (8, 6), and 16 by 16 gives 12 by 12 at (2, 2).
            Dim r As New Rectangle(w \ 8, h \ 8, w * 3 \ 4, h * 3 \ 4)
            If shape = 0 Then
                g.FillEllipse(br, r)
            ElseIf shape = 1 Then
                g.FillRectangle(br, r)
            Else
                ' The apex is at the top centre and the base runs along the bottom corners; for 64
                ' by 48 the points are (32, 6), (56, 42) and (8, 42).
                g.FillPolygon(br, New Point() {New Point(r.Left + r.Width \ 2, r.Top), New Point(r.Right, r.Bottom), New Point(r.Left, r.Bottom)})
            End If
        End Using
        Return bmp
    End Function

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Status.Text = "ButtonClick: " & e.Button.Name
    End Sub

    Private Sub ToolBar1_ButtonDropDown(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs) Handles ToolBar1.ButtonDropDown
        Status.Text = "ButtonDropDown: " & e.Button.Name
    End Sub

    Private Sub Menu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Status.Text = "Menu: " & CType(sender, MenuItem).Text
    End Sub

    Private Sub ScrollBar1_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles ScrollBar1.Scroll
        ' For example, moving the thumb from 10 to 15 shows "Scroll: 10 -> 15".
        Status.Text = "Scroll: " & e.OldValue & " -> " & e.NewValue
    End Sub

    ''' <summary>
    ''' The image viewer and the categorized list share this handler and the one below, so the
    ''' status line shows whichever control reported last.
    ''' </summary>
    Private Sub Item_Focused(ByVal sender As Object, ByVal e As ItmEventArgs) Handles Viewer1.ItemFocused, List1.ItemFocused
        Status.Text = "ItemFocused: " & CStr(e.Obj)
    End Sub

    Private Sub Item_Selected(ByVal sender As Object, ByVal e As ItmEventArgs) Handles Viewer1.ItemSelected, List1.ItemSelected
        Status.Text = "ItemSelected: " & CStr(e.Obj)
    End Sub

    Private Sub BtnFunctions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnFunctions.Click
        ' The dialog is built and filled only once; later clicks show the same instance again, so
        ' its function list is not added twice.
        If Dialog1 Is Nothing Then
            Dialog1 = New FunctionDialog
            Dialog1.Explanation = "Type "" ."" for the functions"
            For Each name As String In Functions
                Dialog1.Add(name, name, Nothing)
            Next
        End If
        Dialog1.Show()
    End Sub

    Private Sub Dialog1_BeforeClose(ByVal sender As Object, ByVal e As EventArgs) Handles Dialog1.BeforeClose
        ' Result and Expresion are read from the dialog at the moment it raises BeforeClose.
        Status.Text = "FunctionDialog: " & Dialog1.Result.ToString & " " & Dialog1.Expresion
    End Sub

    Private Sub Colors1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Colors1.SelectedIndexChanged
        Status.Text = "Colour: " & Colors1.SelectedColor.Name
    End Sub

    Private Sub Fonts1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Fonts1.SelectedIndexChanged
        Status.Text = "Font: " & Fonts1.Text
    End Sub

    ''' <summary>
    ''' The up-down has no value event of its own; its Text follows every new Value.
    ''' </summary>
    Private Sub UpDown1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UpDown1.TextChanged
        ' Value is read when the Text changes, so the status line shows the number the control now
        ' holds.
        Status.Text = "Value: " & UpDown1.Value
    End Sub

    Private Sub OnMessage(ByVal sender As Object, ByVal e As MessageEventArgs)
        Status.Text = "Message (" & e.MessageType.ToString & "): " & e.Message
    End Sub
End Class
