' Carries the button that a band's ButtonClick or ButtonDropDown event refers to; it does not
' derive from EventArgs.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices.Marshal

<CLSCompliant(True)> _
Public Class BVToolBarButtonClickEventArgs

    Private intButton As BVToolBarButton

    Public Sub New(ByVal Button As BVToolBarButton)
        intButton = Button
    End Sub

    Public Property Button() As BVToolBarButton
        Get
            Return intButton
        End Get
        Set(ByVal Value As BVToolBarButton)
            intButton = Value
        End Set
    End Property
End Class
