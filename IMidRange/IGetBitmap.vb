Imports System.Drawing
Public Interface IGetBitmapBase
    Function GetPreviewImage() As Image '// vrací bitmapový návrh grafu
End Interface

Public Interface IGetBitmap     '// možnost tisku grafu ve FFiS
    Inherits IGetBitmapBase
    ''' <summary>
    ''' Overload of the parameterless base method, so implementers must supply both forms.
    ''' </summary>
    Function GetPreviewImage(ByVal ImageSize As Size) As Image '// vrací bitmapový návrh grafu o zadané velikosti
    Sub CopyToClippboard()    '// kopíruje do schránky jako Bitmapu a jako EMF 
End Interface
