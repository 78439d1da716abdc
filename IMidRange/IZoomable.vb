' Declares zoom by factor about a centre, to a rectangle or corner pair, or by EZoomType.
Imports System.Drawing

Public Enum EZoomType
    Full
    FullX
    FullY
    Previous
End Enum

Public Interface IZoomable
    Sub Zoom(ByVal factor As Single, ByVal Center As PointF)
    Sub Zoom(ByVal Rect As RectangleF)
    Sub Zoom(ByVal Corner1 As PointF, ByVal Corner2 As PointF)
    Sub Zoom(ByVal Back As EZoomType)
End Interface
