' Declares panning by direction, optionally by percentage, or to a point.
Imports CYSANEX.Core

Public Interface IPannable
    Sub Pan(ByVal Direction As EDirection)
    Sub Pan(ByVal Direction As EDirection, ByVal Percentage As Single)
    Sub Pan(ByVal ToPoint As System.Drawing.PointF)
End Interface
