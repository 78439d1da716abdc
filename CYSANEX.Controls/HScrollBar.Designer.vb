<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class HScrollBar
    Inherits ScrollBar

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnLeft = New BVButton
        Me.btnRight = New BVButton
        Me.btnMiddle = New BVButton
        Me.SuspendLayout()
        '
        'btnLeft
        '
        Me.btnLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLeft.BtnState = System.Windows.Forms.ButtonState.Flat
        Me.btnLeft.Icon = Nothing
        Me.btnLeft.Location = New System.Drawing.Point(0, 0)
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.Size = New System.Drawing.Size(22, 24)
        Me.btnLeft.Style = BVButton.BtnStyle.TriangleLeft
        Me.btnLeft.TabIndex = 0
        Me.btnLeft.ToolTipTex = Nothing
        '
        'btnDown
        '
        Me.btnRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRight.BtnState = System.Windows.Forms.ButtonState.Flat
        Me.btnRight.Icon = Nothing
        Me.btnRight.Location = New System.Drawing.Point(130, 0)
        Me.btnRight.Name = "btnDown"
        Me.btnRight.Size = New System.Drawing.Size(22, 24)
        Me.btnRight.Style = BVButton.BtnStyle.TriangleRight
        Me.btnRight.TabIndex = 1
        Me.btnRight.ToolTipTex = Nothing
        '
        'btnMiddle
        '
        Me.btnMiddle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btnMiddle.BtnState = System.Windows.Forms.ButtonState.Flat
        Me.btnMiddle.Icon = Nothing
        Me.btnMiddle.Location = New System.Drawing.Point(28, 0)
        Me.btnMiddle.Name = "btnMiddle"
        Me.btnMiddle.Size = New System.Drawing.Size(22, 24)
        Me.btnMiddle.Style = BVButton.BtnStyle.Close
        Me.btnMiddle.TabIndex = 2
        Me.btnMiddle.ToolTipTex = Nothing
        '
        'HScrollBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.btnMiddle)
        Me.Controls.Add(Me.btnRight)
        Me.Controls.Add(Me.btnLeft)
        Me.Maximum = 100
        Me.Name = "HScrollBar"
        Me.Size = New System.Drawing.Size(152, 24)
        Me.SmallChange = 5
        Me.LargeChange = 10
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnLeft As BVButton
    Friend WithEvents btnRight As BVButton
    Friend WithEvents btnMiddle As BVButton

End Class
