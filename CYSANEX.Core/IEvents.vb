Public Interface IDataChangeEvent
    Event DataChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
End Interface

#Region "Interfase Mouse"
''' <summary>
''' IKeyEvents enables a class to have keyboard related events.
''' Si se extrajera la key o el keychart del objeto seria un state machine
''' </summary>
''' <remarks></remarks>
Public Interface IKeyEvents
    Event KeyPress(ByVal sender As Object, ByVal k As System.Windows.Forms.KeyPressEventArgs)
    Event KeyUp(ByVal sender As Object, ByVal k As System.Windows.Forms.KeyEventArgs)
    Event KeyDown(ByVal sender As Object, ByVal k As System.Windows.Forms.KeyEventArgs)
End Interface
Public Interface IMouseEvents
    Inherits IMouseEventsBase
    Event MouseClick(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)
    Event MouseDoubleClick(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)
End Interface

Public Interface IMouseEventsBase
    Event MouseDown(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)
    Event MouseUp(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)
    Event MouseMove(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)
End Interface

#End Region
