Imports System.Windows.Forms

<CLSCompliant(True)> Partial Public Class FunctionDialog

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Initialize()
    End Sub


#Region " Show / hide Inteli.Sense "

    Private WithEvents ISense As InteliSense

    ''' <summary>
    ''' This runs after InitializeComponent, so TopMost = True overrides the designer's False.
    ''' </summary>
    Protected Sub Initialize()
        ISense = New InteliSense
        ISense.Parent = txtExpresion
        ISense.Top = txtExpresion.Height + 1
        ISense.Left = Len(txtExpresion.Text)
        ' The offset is only stored here. Show applies it through UpdateLocation.
        TopMost = True
        ISense.Visible = False
    End Sub

    Public ReadOnly Property IntelliSense() As InteliSense
        Get
            Return ISense
        End Get
    End Property


    Public Sub Add(ByVal o As Object, ByVal Description As String, ByVal img As Image)
        ISense.Add(o, Description, img)
    End Sub

    Protected Sub On_TextChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExpresion.TextChanged
        ' While the list is open, the text after the first " ." is used as a prefix to select
        ' an entry.
        If ISense.Visible = True Then
            Dim intPos As Short = InStr(txtExpresion.Text, " .", CompareMethod.Text)    ' search first re-occurance
            ' With the trigger gone, its " ." deleted or the text cleared, the list closes.
            If intPos = 0 Then
                ISense.Hide()
                Exit Sub
            End If
            ' intPos is the 1-based position of the space. For example, "ab .su" has length 6
            ' and intPos 3, so Right takes 6-3-1 = 2 characters, "su".
            Dim str As String = Microsoft.VisualBasic.Right(txtExpresion.Text, Len(txtExpresion.Text) - intPos - 1) ' search any text after the . if any
            ISense.SelectItem(str)
        Else
            ' Only the last two characters are checked, so the list opens only when " ." is
            ' typed at the end.
            Dim str As String = Microsoft.VisualBasic.Right(txtExpresion.Text, 2)   ' via inteli.sense on ?
            If str = " ." Then
                ISense.Show()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clicking the explanation label or the form background closes the list.
    ''' </summary>
    Protected Sub On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblExplanation.Click, MyBase.Click
        ISense.Hide()
    End Sub

    Protected Sub On_Show(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        txtExpresion.SelectionStart = Len(txtExpresion.Text)
        txtExpresion.Focus()
    End Sub

    Protected Sub CaptureIntelliSense(ByVal sender As Object, ByVal e As ItmEventArgs) Handles ISense.ItemSelected
        If TypeOf (e.Obj) Is String OrElse TypeOf e.Obj Is CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer Then
            ' A function container is written by its FunctionStringComparer, as Editor writes it.
            Dim pick As String = If(TypeOf e.Obj Is String, CStr(e.Obj), CType(e.Obj, CYSANEX.TopLevel.Parsing.BuitlInFunctionContainer).FunctionStringComparer)
            ' Hidden first, so the TextChanged below does not search the list again.
            ISense.Hide()
            Dim intPos As Short = InStr(txtExpresion.Text, " .", CompareMethod.Text)
            ' The pick replaces the first " ." and the prefix typed after it, the text that
            ' On_TextChange matched: "y .c" and "cos(" give "ycos(".
            If intPos > 0 Then
                txtExpresion.Text = Microsoft.VisualBasic.Left(txtExpresion.Text, intPos - 1) & pick
            Else
                txtExpresion.Text &= pick
            End If
            txtExpresion.SelectionStart = Len(txtExpresion.Text)
        Else
            ' Only text entries and function containers are written; other objects stop a debugger,
            ' never a running program.
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
        End If
    End Sub
#End Region

End Class
