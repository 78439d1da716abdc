' Adds a settable screen rectangle to the read-only data rectangle.
Imports System.Drawing

Public Interface IScreen
    Inherits IDataRectangle
    Property ScreenRectangle() As Rectangle
End Interface
