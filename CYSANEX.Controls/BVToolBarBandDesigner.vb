' Keeps Location, Rectangle and Size out of the band's design-time property grid.
Imports System.Windows.Forms.Design

Public Class BVToolBarBandDesigner
    Inherits ControlDesigner

    Protected Overrides Sub PostFilterProperties(ByVal Properties As IDictionary)
        Properties.Remove("Location")
        Properties.Remove("Rectangle")
        Properties.Remove("Size")
    End Sub
End Class
