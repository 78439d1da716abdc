''' <summary>
''' Flag-style placements; corners combine bits, so TopLeft is 4 Or 1, which is 5.
''' </summary>
Public Enum ePlacement
    Left = 1
    Right = 2
    Top = 4
    Bottom = 8
    TopLeft = Top Or Left
    TopRight = Top Or Right
    BottomLeft = Bottom Or Left
    BottomRight = Bottom Or Right

End Enum
