''' <summary>
''' Four directions plus None, the default value zero, meaning no direction.
''' </summary>
<CLSCompliant(True)> Public Enum PadDirection
    None
    Up
    Down
    Right
    Left
End Enum
