' Hosts an InteliSense pick list under the txtEditor text box. Typing " ." at the end of the text
' while the list is closed places it from the line count and caret and shows it. Picking an entry
' writes its text or function name into the editor and hides the list.
Imports CYSANEX.Core

Partial Public Class Editor

#Region " New / Initialize, Show / Hide Inteli.Sense on intCtrlTarget "


    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Initialize()
    End Sub

    Friend WithEvents InteliSense1 As InteliSense

    Public Sub Initialize()
        InteliSense1 = New InteliSense
        InteliSense1.Parent = txtEditor
        InteliSense1.Top = txtEditor.Height + 1
        ' A character count is used as the starting X offset; OnTextChange resets it before each
        ' Show.
        InteliSense1.Left = Len(txtEditor.Text)
        InteliSense1.Visible = False
    End Sub

    Public ReadOnly Property IntelliSense() As InteliSense
        Get
            Return InteliSense1
        End Get
    End Property

    Public Sub Add(ByVal o As Object, ByVal Description As String, ByVal img As Image)
        InteliSense1.Add(o, Description, img)
    End Sub

    Public Sub OnTextChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEditor.TextChanged
        ' While the list is open, typing does not move or reopen it.
        If InteliSense1.Visible Then Exit Sub
        Dim str As String = Microsoft.VisualBasic.Right(txtEditor.Text, 2)
        If str = " ." Then
            Dim p As Point
            ' The list goes below the last line: three lines with a font height of 13 give Y = 39.
            ' The caret's character index is used as X.
            p.Y = ((txtEditor.Lines.GetUpperBound(0) + 1) * txtEditor.Font.Height)    'new line --> + line -->
            p.X = txtEditor.SelectionStart
            InteliSense1.Top = p.Y
            InteliSense1.Left = p.X
            InteliSense1.Show()
        End If
    End Sub

    Public Sub On_Show(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' Whenever the editor's visibility changes, the caret moves to the end and the box takes
        ' focus.
        txtEditor.SelectionStart = Len(txtEditor.Text)
        txtEditor.Focus()
    End Sub

#End Region

#Region " Let Inteli.Sense Insert Selected Item "
    Public Sub CaptureIntelliSense(ByVal sender As Object, ByVal e As ItmEventArgs) Handles InteliSense1.ItemSelected
        If TypeOf e.Obj Is String Then
            Dim str As String = Microsoft.VisualBasic.Right(txtEditor.Text, 2)
            If str = " ." Then
                Dim I As Int32 = Len(txtEditor.Text) - 2
                ' The trailing " ." is replaced by the pick: "a ." with pick "x" gives "ax".
                txtEditor.Text = Microsoft.VisualBasic.Left(txtEditor.Text, I) & CStr(e.Obj)
            Else
                txtEditor.Text &= CStr(e.Obj)
            End If
            txtEditor.SelectionStart = Len(txtEditor.Text)
            InteliSense1.Hide()
        ElseIf TypeOf e.Obj Is CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer Then
            ' Property collections are appended as is; other functions get ")" and the caret is
            ' set inside the parentheses.
            If CType(e.Obj, CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer).OperatorType = CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer.EOperatorType.PropertyCollection Then
                txtEditor.Text &= CType(e.Obj, CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer).FunctionStringComparer
            Else
                txtEditor.Text &= CType(e.Obj, CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer).FunctionStringComparer & ")" 'add ) directly
                txtEditor.SelectionStart = Len(txtEditor.Text) - 1                                          'yet one char back from the end
            End If
            txtEditor.Focus()
            InteliSense1.Hide()
        Else

        End If
    End Sub
#End Region

End Class
