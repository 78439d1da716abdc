' Hides the toolbar's background image, anchoring, location, size, dock padding and auto-scroll
' settings from the design-time property grid, leaving them out of what can be edited in the
' designer.
Imports System.Windows.Forms.Design
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing
Imports System.Collections
Imports System.Drawing.Drawing2D
Imports BVMath
Imports System.Drawing.Bitmap

Public Class BVToolBarDesigner
    Inherits ControlDesigner


    Protected Overrides Sub PostFilterProperties(ByVal Properties As IDictionary)
        Properties.Remove("BackgroundImage")
        Properties.Remove("Anchor")
        Properties.Remove("Location")
        Properties.Remove("Size")
        Properties.Remove("DockPadding")
        Properties.Remove("AutoScrollMinSize")
        Properties.Remove("AutoScroll")
        Properties.Remove("AutoScrollMargin")
    End Sub

End Class
