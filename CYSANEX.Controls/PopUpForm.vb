''' <summary>
''' A borderless, top-most pop-up window kept out of the taskbar. It is shown where its Location
''' says and holds the control it pops up.
''' </summary>
<CLSCompliant(True)> Public Class PopUpForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        ControlBox = False
        FormBorderStyle = Windows.Forms.FormBorderStyle.None
        ShowInTaskbar = False
        TopMost = True
        StartPosition = FormStartPosition.Manual
    End Sub

End Class
