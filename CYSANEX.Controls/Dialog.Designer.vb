Partial Class Dialog
	Inherits System.Windows.Forms.Form

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents txtExpresion As System.Windows.Forms.TextBox
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents lblExplanation As System.Windows.Forms.Label

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.txtExpresion = New System.Windows.Forms.TextBox()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.lblExplanation = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(112, 80)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(64, 23)
		Me.btnCancel.TabIndex = 0
		Me.btnCancel.Text = "Cancel"
		'
		'txtExpresion
		'
		Me.txtExpresion.Location = New System.Drawing.Point(8, 40)
		Me.txtExpresion.Name = "txtExpresion"
		Me.txtExpresion.Size = New System.Drawing.Size(368, 20)
		Me.txtExpresion.TabIndex = 1
		Me.txtExpresion.Text = ""
		'
		'btnOK
		'
		Me.btnOK.Location = New System.Drawing.Point(8, 80)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(64, 23)
		Me.btnOK.TabIndex = 2
		Me.btnOK.Text = "OK"
		'
		'lblExplanation
		'
		Me.lblExplanation.Location = New System.Drawing.Point(8, 24)
		Me.lblExplanation.Name = "lblExplanation"
		Me.lblExplanation.Size = New System.Drawing.Size(368, 16)
		Me.lblExplanation.TabIndex = 3
		Me.lblExplanation.Text = "Label1"
		'
		'Dialog
		'
		Me.AcceptButton = Me.btnOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(384, 126)
		Me.Controls.Add(Me.lblExplanation)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.txtExpresion)
		Me.Controls.Add(Me.btnCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Name = "Dialog"
		Me.ShowInTaskbar = False
		Me.Text = "New Function"
		Me.TopMost = True
		Me.ResumeLayout(False)

	End Sub

End Class
