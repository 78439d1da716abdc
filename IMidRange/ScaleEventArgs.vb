''' <summary>
''' Carries in ScaleChanged which scale bound changed: Max, Min or None.
''' </summary>
Public Enum ScaleEnum
    None
    Max
    Min
End Enum

Public Class ScaleEventArgs
    Inherits EventArgs
    Public ScaleChanged As ScaleEnum

    Sub New(ByVal Changed As ScaleEnum)
        ScaleChanged = Changed
    End Sub
End Class
