' Holds two complex values, Z and W, exposed as whole values through properties.
Option Strict On 
Public Structure PointC3D
    Private intZ As ComplexUndefinied
    Private intW As ComplexUndefinied

    Shared Sub New()
        Dim Temp As PointC3D
        Temp.intZ.Real = 0
        Temp.intZ.Imaginary = 0
    End Sub
    Public Sub New(ByVal zReal As Double, ByVal zImaginary As Double, ByVal wReal As Double, ByVal wImaginary As Double)
        ' Parts are written through the setters of zero-initialized fields, so they are stored in
        ' those fields' default form.
        intZ.Real = zReal
        intZ.Imaginary = zImaginary
        intW.Real = wReal
        intW.Imaginary = wImaginary
    End Sub
    Public Sub New(ByVal zBinomic As ComplexBinomical, ByVal wBinomic As ComplexBinomical)
        intZ.Binomical = zBinomic
        intW.Binomical = wBinomic
    End Sub
    Public Sub New(ByVal z As ComplexUndefinied, ByVal w As ComplexUndefinied)
        ' Assigns both values whole, keeping their stored form and AngleType.
        intZ = z
        intW = w
    End Sub

    ''' <summary>
    ''' Returns a copy, so assign the whole value to change it.
    ''' </summary>
    Public Property Z() As ComplexUndefinied
        Get
            Return intZ
        End Get
        Set(ByVal Value As ComplexUndefinied)
            intZ = Value
        End Set
    End Property
    Public Property W() As ComplexUndefinied
        Get
            Return intW
        End Get
        Set(ByVal Value As ComplexUndefinied)
            intW = Value
        End Set
    End Property
End Structure
