Partial Class ImageViewer
    Inherits CYSANEX.Controls.BVItmListBase

    'Control esta reemplazando a Dispose para limpiar la lista de componentes.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            RemoveHandler Me.Paint, AddressOf Redraw
            RemoveHandler CYSANEX.Core.Seleccionable.Selected, AddressOf OnSomeSelected
            RemoveHandler CYSANEX.Core.Seleccionable.AfterDeSelection, AddressOf OnDeSellection
            RemoveHandler Me.VScrollBar1.Scroll, AddressOf Me.vScrollBar1_Scroll

            Me.Clear()

            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

End Class
