Partial Class BVItmListBase
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then

            RemoveHandler CYSANEX.Core.Seleccionable.Selected, AddressOf Me.OnSomeSelected
            RemoveHandler Me.VScrollBar1.Scroll, AddressOf Me.vScrollBar1_Scroll

            If Not (components Is Nothing) Then

                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub


    Protected Friend WithEvents VScrollBar1 As controls.VScrollBar

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.VScrollBar1 = New controls.VScrollBar
        Me.SuspendLayout()
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar1.LargeChange = 30
        Me.VScrollBar1.Location = New System.Drawing.Point(168, 0)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(16, 224)
        Me.VScrollBar1.SmallChange = 5
        Me.VScrollBar1.TabIndex = 0
        '
        'BVItmListBase
        '
        Me.Controls.Add(Me.VScrollBar1)
        Me.Name = "BVItmListBase"
        Me.Size = New System.Drawing.Size(184, 224)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
