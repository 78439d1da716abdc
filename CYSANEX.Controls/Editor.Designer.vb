Partial Public Class Editor
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl1 overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents txtEditor As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtEditor = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txtEditor
        '
        Me.txtEditor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEditor.Location = New System.Drawing.Point(8, 8)
        Me.txtEditor.Multiline = True
        Me.txtEditor.Name = "txtEditor"
        Me.txtEditor.Size = New System.Drawing.Size(240, 184)
        Me.txtEditor.TabIndex = 0
        Me.txtEditor.Text = ""
        '
        'Editor
        '
        Me.Controls.Add(Me.InteliSense1)
        Me.Controls.Add(Me.txtEditor)
        Me.Name = "Editor"
        Me.Size = New System.Drawing.Size(256, 200)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
