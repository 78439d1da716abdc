Partial Class AdvNumericUpDown

    Friend WithEvents BvBtnUp As BVButton
    Friend WithEvents BvBtnDown As BVButton
    Friend WithEvents TxtBx1 As System.Windows.Forms.TextBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.BvBtnUp = New BVButton
        Me.BvBtnDown = New BVButton
        Me.TxtBx1 = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'BvBtnUp
        '
        Me.BvBtnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BvBtnUp.BtnState = System.Windows.Forms.ButtonState.Flat
        Me.BvBtnUp.Icon = Nothing
        Me.BvBtnUp.Location = New System.Drawing.Point(88, 0)
        Me.BvBtnUp.Name = "BvBtnUp"
        Me.BvBtnUp.Size = New System.Drawing.Size(24, 12)
        Me.BvBtnUp.Style = CYSANEX.Controls.BVButton.BtnStyle.TriangleUp
        Me.BvBtnUp.TabIndex = 0
        Me.BvBtnUp.ToolTipTex = Nothing
        '
        'BvBtnDown
        '
        Me.BvBtnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BvBtnDown.BtnState = System.Windows.Forms.ButtonState.Flat
        Me.BvBtnDown.Icon = Nothing
        Me.BvBtnDown.Location = New System.Drawing.Point(88, 12)
        Me.BvBtnDown.Name = "BvBtnDown"
        Me.BvBtnDown.Size = New System.Drawing.Size(24, 12)
        Me.BvBtnDown.Style = CYSANEX.Controls.BVButton.BtnStyle.TriangleDown
        Me.BvBtnDown.TabIndex = 1
        Me.BvBtnDown.ToolTipTex = Nothing
        '
        'TxtBx1
        '
        Me.TxtBx1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtBx1.Location = New System.Drawing.Point(0, 2)
        Me.TxtBx1.Name = "TxtBx1"
        Me.TxtBx1.Size = New System.Drawing.Size(88, 20)
        Me.TxtBx1.TabIndex = 2
        Me.TxtBx1.Text = "10"
        Me.TxtBx1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtBx1.Visible = False
        '
        'BVUpDwnHeredado
        '
        Me.Controls.Add(Me.TxtBx1)
        Me.Controls.Add(Me.BvBtnDown)
        Me.Controls.Add(Me.BvBtnUp)
        Me.Name = "BVUpDwnHeredado"
        Me.Size = New System.Drawing.Size(112, 24)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
