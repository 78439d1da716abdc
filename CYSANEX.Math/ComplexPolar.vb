''' <summary>
''' Holds a complex number in polar form as modulus and angle, and converts it back to rectangular
''' form through BVMathFunctions.PolarToBinomic.
''' </summary>
Public Structure ComplexPolar
    Public Modulo As Double
    Public Angulo As Double
    Public PointDescription As PointDescriptor

    Public Sub New(ByVal newModulo As Double, ByVal newAngulo As Double)
        Modulo = newModulo
        Angulo = newAngulo
    End Sub

    Public Function ToBinomical() As ComplexBinomical
        Return BVMathFunctions.PolarToBinomic(Me)
    End Function

End Structure
