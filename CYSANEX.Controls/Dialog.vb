''' <summary>
''' One-line text prompt that hides instead of closing, so the caller can read Expresion and Result
''' afterwards.
''' </summary>
<CLSCompliant(True)> Public Class Dialog

	Protected intResult As System.Windows.Forms.DialogResult

	Public Event BeforeClose(ByVal sender As Object, ByVal e As EventArgs)

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Public ReadOnly Property Result() As System.Windows.Forms.DialogResult
		Get
			Return intResult
		End Get
	End Property

	Public Property Explanation() As String
		Get
			Return lblExplanation.Text
		End Get
		Set(ByVal Value As String)
			lblExplanation.Text = Value
		End Set
	End Property

	Public Property Expresion() As String
		Get
			Return txtExpresion.Text
		End Get
		Set(ByVal Value As String)
			txtExpresion.Text = Value
		End Set
	End Property

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		intResult = Windows.Forms.DialogResult.OK
		' Result is set before handlers run and the form is still visible while they do.
		RaiseEvent BeforeClose(Me, New EventArgs)
		Me.Hide()
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		intResult = Windows.Forms.DialogResult.Cancel
		RaiseEvent BeforeClose(Me, New EventArgs)
		Me.Hide()
	End Sub

	''' <summary>
	''' Runs on every activation, returning focus to the text box.
	''' </summary>
	Private Sub Dialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		txtExpresion.Focus()
	End Sub
End Class
