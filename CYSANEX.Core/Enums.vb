''' <summary>
''' Shared delegate signatures, then axis-scale, direction and horizontal and vertical alignment
''' enumerations whose members carry explicit integer values, so stored numbers map to fixed
''' members.
''' </summary>
Public Delegate Sub BasicDelegate()
Public Delegate Sub DefaultDelegate(ByVal sender As Object, ByVal e As System.EventArgs)

Public Enum EAxisType
    Linear = 0
    Logarithmic = 1
    Decibell = 2
    Degree = 3
    Radians = 4
End Enum

Public Enum EDirection
    None = 0
    Rigth = 1
    Left = 2
    Center = 3
    Up = 4
    Down = 5
    UpperRight = 6
    UpperLeft = 7
    DownRight = 8
    DownLeft = 9
End Enum

Public Enum EHAlignment
    Rigth = 0
    Left = 1
    Center = 2
End Enum

Public Enum EVAlignment
    Top = 0
    Botton = 1
    Center = 2
End Enum
