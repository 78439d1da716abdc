''' <summary>
''' Exposes a read/write flag switching automatic scaling on or off.
''' </summary>
Public Interface IAutoScalable
    Property AutoScale() As Boolean
End Interface
