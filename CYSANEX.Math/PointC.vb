' Pairs a complex value with a real abscissa. Every complex accessor passes straight through to
' the inner ComplexUndefinied, so its conversions and form rules apply unchanged, and ConvertTo
' changes the inner value's stored form.
Option Strict On
Public Structure PointC
    ''' <summary>
    ''' A field, so the setters below change it in place.
    ''' </summary>
    Private Z As ComplexUndefinied
    Private intX As Double
    Public Sub New(ByVal initReal As Double, ByVal initImaginary As Double, ByVal initX As Double)
        ' Constructors write through Z's setters on a zero-initialized Z, so values are stored in
        ' whatever form Z's default fields select, not necessarily the form passed in.
        Z.Real = initReal
        Z.Imaginary = initImaginary
        intX = initX
    End Sub
    Public Sub New(ByVal initBinomic As CYSANEX.Math.ComplexBinomical, ByVal initX As Double)
        Z.Real = initBinomic.Real
        Z.Imaginary = initBinomic.Imaginario
        intX = initX
    End Sub
    Public Sub New(ByVal initPolar As CYSANEX.Math.ComplexPolar, ByVal initX As Double)
        Z.Polar = initPolar
        intX = initX
    End Sub
    Public Sub New(ByVal initComplexU As CYSANEX.Math.ComplexUndefinied, ByVal initX As Double)
        ' Copies the number through Binomical or Polar rather than assigning the whole value, so
        ' the input's AngleType is not carried over.
        If initComplexU.TypeOfComplex = ETypeOfComplex.Binomical Then
            Z.Binomical = initComplexU.Binomical
        Else
            Z.Polar = initComplexU.Polar
        End If
        intX = initX
    End Sub

    ''' <summary>
    ''' Returns a copy of the structure; a change must go through this point's own setters or a full
    ''' Value assignment.
    ''' </summary>
    Public Property Value() As ComplexUndefinied
        Get
            Return Z
        End Get
        Set(ByVal Value As ComplexUndefinied)
            Z = Value
        End Set
    End Property
    Public ReadOnly Property TypeOfComplex() As ETypeOfComplex
        Get
            Return Z.TypeOfComplex
        End Get
    End Property
    Public Property Real() As Double
        Get
            Return Z.Real
        End Get
        Set(ByVal Value As Double)
            Z.Real = Value
        End Set
    End Property
    Public Property Imaginary() As Double
        Get
            Return Z.Imaginary
        End Get
        Set(ByVal Value As Double)
            Z.Imaginary = Value
        End Set
    End Property
    Public Property [Module]() As Double
        Get
            Return Z.Module
        End Get
        Set(ByVal Value As Double)
            Z.Module = Value
        End Set
    End Property
    Public Property Angle() As Double
        Get
            Return Z.Angle
        End Get
        Set(ByVal Value As Double)
            Z.Angle = Value
        End Set
    End Property
    Public Property Abscissa() As Double
        Get
            Return intX
        End Get
        Set(ByVal Value As Double)
            intX = Value
        End Set
    End Property
    Public Property Binomical() As CYSANEX.Math.ComplexBinomical
        Get
            Return Z.Binomical
        End Get
        Set(ByVal Value As CYSANEX.Math.ComplexBinomical)
            Z.Binomical = Value
        End Set
    End Property
    Public Property Polar() As CYSANEX.Math.ComplexPolar
        Get
            Return Z.Polar
        End Get
        Set(ByVal Value As CYSANEX.Math.ComplexPolar)
            Z.Polar = Value
        End Set
    End Property
    Public Sub ConvertTo(ByVal TypeOfComplex As ETypeOfComplex, ByVal Convert As Boolean)
        Z.ConvertTo(TypeOfComplex, Convert)
    End Sub
End Structure
