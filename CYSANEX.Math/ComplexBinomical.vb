''' <summary>
''' Holds a complex number in rectangular form as real and imaginary parts, and converts it to polar
''' form through BVMathFunctions.BinomicToPolar.
''' </summary>
Public Structure ComplexBinomical
    Public Real As Double
    Public Imaginario As Double
    Public PointDescription As PointDescriptor

    Public Sub New(ByVal newReal As Double, ByVal newImag As Double)
        Real = newReal
        Imaginario = newImag
    End Sub

    Public Function ToPolar() As ComplexPolar
        Return BVMathFunctions.BinomicToPolar(Me)
    End Function

End Structure
