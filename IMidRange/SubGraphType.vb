''' <summary>
''' Lists sub-graph kinds; Unknown, value zero, is the enum's default.
''' </summary>
Public Enum SubGraphType
    Unknown
    TModule
    TAngle
    TReal
    TImag
End Enum
