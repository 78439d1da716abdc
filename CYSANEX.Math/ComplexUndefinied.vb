' Holds a complex number in two Double fields, read either as real and imaginary parts or as
' modulus and angle, with a flag that says which. PolarToBinomic and BinomicToPolar convert
' between the two when needed. Every accessor reads or writes in the form the caller asks for and
' leaves the stored form as it is; only ConvertTo changes that form. The operators work on Real
' and Imaginary, so values stored in different forms combine correctly. The type converter lets
' designers edit the value as text by pairing ToString with Parse, and Option Compare Text makes
' the InStr search in Parse case-insensitive.
Option Compare Text
Option Strict On
<Serializable(), ComponentModel.TypeConverter(GetType(CYSANEX.Math.ComplexUTypeConverter))>
Public Structure ComplexUndefinied

    Implements System.ICloneable
    ''' <summary>
    ''' Real part in binomial form, modulus in polar form.
    ''' </summary>
    Private intX As Double
    ''' <summary>
    ''' Imaginary part in binomial form; in polar form the angle, kept in radians whatever AngleType
    ''' holds.
    ''' </summary>
    Private intY As Double
    ''' <summary>
    ''' Selects which meaning intX and intY carry; every accessor branches on it.
    ''' </summary>
    Private intETypeOfComplex As ETypeOfComplex
    ''' <summary>
    ''' Only changes the units that Angle reads and writes; the stored angle stays in radians.
    ''' </summary>
    Private intAngleType As EAngleType
    Shared Sub New()
        Dim Temp As New ComplexUndefinied
        Temp.intAngleType = EAngleType.Radians
        Temp.intX = 0
        Temp.intY = 0
        Temp.intETypeOfComplex = ETypeOfComplex.Binomical
    End Sub
    ''' <summary>
    ''' Every constructor resets AngleType to radians, so a value built from another one does not
    ''' keep a degree setting.
    ''' </summary>
    Public Sub New(ByVal initReal As Double)
        intAngleType = EAngleType.Radians
        intX = initReal
        intY = 0
        intETypeOfComplex = ETypeOfComplex.Binomical
    End Sub
    Public Sub New(ByVal initReal As Double, ByVal initImaginary As Double)
        intAngleType = EAngleType.Radians
        intX = initReal
        intY = initImaginary
        intETypeOfComplex = ETypeOfComplex.Binomical
    End Sub
    Public Sub New(ByVal initBinomic As CYSANEX.Math.ComplexBinomical)
        intX = initBinomic.Real
        intAngleType = EAngleType.Radians
        intY = initBinomic.Imaginario
        intETypeOfComplex = ETypeOfComplex.Binomical
    End Sub
    ''' <summary>
    ''' Keeps the polar form, so later reads of Module and Angle need no conversion; the angle given
    ''' is taken as radians.
    ''' </summary>
    Public Sub New(ByVal initPolar As CYSANEX.Math.ComplexPolar)
        intX = initPolar.Modulo
        intAngleType = EAngleType.Radians
        intY = initPolar.Angulo
        intETypeOfComplex = ETypeOfComplex.Polar
    End Sub

    Public Property AngleType() As EAngleType
        Get
            Return intAngleType
        End Get
        Set(ByVal Value As EAngleType)
            intAngleType = Value
        End Set
    End Property
    Public ReadOnly Property TypeOfComplex() As ETypeOfComplex
        Get
            Return intETypeOfComplex
        End Get
    End Property
    Public Property Real() As Double
        Get
            If intETypeOfComplex = ETypeOfComplex.Binomical Then
                Return intX
            Else
                ' In polar form the whole pair is converted to binomial just to return one part.
                Return PolarToBinomic(intX, intY).Real
            End If
        End Get
        Set(ByVal Value As Double)
            If intETypeOfComplex = ETypeOfComplex.Binomical Then
                intX = Value
            Else
                ' Reads the current imaginary part before rewriting the modulus and angle, so
                ' modulus 1 at angle pi/2 radians (0+1j) set to Real 2 becomes 2+1j, stored as
                ' modulus sqrt(5).
                Polar = BinomicToPolar(Value, Imaginary)
            End If
        End Set
    End Property
    Public Property Imaginary() As Double
        Get
            If intETypeOfComplex = ETypeOfComplex.Binomical Then
                Return intY
            Else
                Return PolarToBinomic(intX, intY).Imaginario
            End If
        End Get
        Set(ByVal Value As Double)
            If intETypeOfComplex = ETypeOfComplex.Binomical Then
                intY = Value
            Else
                ' Reads the current real part first, so only the imaginary part changes and the
                ' result is stored back as modulus and angle.
                Polar = BinomicToPolar(Real, Value)
            End If
        End Set
    End Property
    Public Property [Module]() As Double
        Get
            If intETypeOfComplex = ETypeOfComplex.Polar Then
                Return intX
            Else
                Return BinomicToPolar(intX, intY).Modulo
            End If
        End Get
        Set(ByVal Value As Double)
            If intETypeOfComplex = ETypeOfComplex.Polar Then
                intX = Value
            Else
                ' In binomial form the current angle is kept and only the length changes: 3+4j set
                ' to modulus 10 becomes 6+8j.
                Binomical = PolarToBinomic(Value, BinomicToPolar(intX, intY).Angulo)
            End If
        End Set
    End Property
    Public Property Angle() As Double
        Get
            If intAngleType = EAngleType.Radians Then
                If intETypeOfComplex = ETypeOfComplex.Polar Then
                    Return intY
                Else

                    ' Binomial values get their angle from BinomicToPolar each time; nothing is
                    ' cached.
                    Return BinomicToPolar(intX, intY).Angulo
                End If
            Else
                If intETypeOfComplex = ETypeOfComplex.Polar Then
                    ' Only the returned copy is converted by Rad2Degree; intY itself stays in
                    ' radians.
                    Return Rad2Degree(intY, False)
                Else
                    Return Rad2Degree(BinomicToPolar(intX, intY).Angulo, False)
                End If
            End If
        End Get
        Set(ByVal Value As Double)
            If intAngleType = EAngleType.Radians Then
                If intETypeOfComplex = ETypeOfComplex.Polar Then
                    intY = Value
                Else
                    ' In binomial form the number is rebuilt with RotateVector using the new angle
                    ' in radians, then stored through Binomical, which keeps the binomial form.
                    Binomical = RotateVector(Me, Value).Binomical
                End If
            Else
                If intETypeOfComplex = ETypeOfComplex.Polar Then
                    ' Degree input is turned into radians before storing, so intY keeps the radian
                    ' rule.
                    intY = Degree2Rad(Value, False)
                Else
                    Binomical = RotateVector(Me, Degree2Rad(Value, False)).Binomical
                End If
            End If
        End Set
    End Property
    <ComponentModel.Browsable(False)> _
    Public Property Binomical() As CYSANEX.Math.ComplexBinomical
        Get
            If intETypeOfComplex = ETypeOfComplex.Binomical Then
                Return New CYSANEX.Math.ComplexBinomical(intX, intY)
            Else
                Return PolarToBinomic(intX, intY)
            End If
        End Get
        Set(ByVal Value As CYSANEX.Math.ComplexBinomical)
            ' The setter never changes the stored form: a binomial value given to a polar instance
            ' is converted and stored as modulus and angle.
            If intETypeOfComplex = ETypeOfComplex.Binomical Then
                intX = Value.Real
                intY = Value.Imaginario
            Else
                Dim Z As CYSANEX.Math.ComplexPolar = BinomicToPolar(Value)
                intX = Z.Modulo
                intY = Z.Angulo
            End If
        End Set
    End Property
    <ComponentModel.Browsable(False)> _
    Public Property Polar() As CYSANEX.Math.ComplexPolar
        Get
            If intETypeOfComplex = ETypeOfComplex.Polar Then
                Return New CYSANEX.Math.ComplexPolar(intX, intY)
            Else
                Return BinomicToPolar(intX, intY)
            End If
        End Get
        Set(ByVal Value As CYSANEX.Math.ComplexPolar)
            ' A polar value given to a binomial instance is converted to real and imaginary parts,
            ' so the binomial form is kept.
            If intETypeOfComplex = ETypeOfComplex.Polar Then
                intX = Value.Modulo
                intY = Value.Angulo
            Else
                Dim Z As CYSANEX.Math.ComplexBinomical = PolarToBinomic(Value)
                intX = Z.Real
                intY = Z.Imaginario
            End If
        End Set
    End Property
    Public ReadOnly Property IsInfinity() As Boolean
        Get
            ' Checks the stored pair as it is, so in polar form an infinite modulus or an infinite
            ' angle counts.
            If Double.IsInfinity(intX) OrElse Double.IsInfinity(intY) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property IsZero() As Boolean
        Get
            ' Compares the converted parts, so a polar value is tested through its binomial view.
            If Real <> 0 OrElse Imaginary <> 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    Public Overrides Function ToString() As String
        ' Always uses the binomial form, which Parse can read back, so the type converter
        ' round-trips the text.
        Return ToString(ETypeOfComplex.Binomical)
    End Function
    Public Overloads Function ToString(ByVal TypeOfComplex As ETypeOfComplex) As String
        If TypeOfComplex = ETypeOfComplex.Binomical Then
            ' The sign goes into the operator text, so 3 and -4 print as "3 -j*4". Polar text
            ' shows Angle in the current AngleType units.
            If Imaginary >= 0 Then
                Return Real.ToString() + " +j*" + Imaginary.ToString()
            Else
                Return Real.ToString() + " -j*" + System.Math.Abs(Imaginary).ToString()
            End If
        Else
            If Angle >= 0 Then
                Return [Module].ToString() + " e^(+j*" + Angle.ToString() + ")"
            Else
                Return [Module].ToString() + " e^(-j*" + System.Math.Abs(Angle).ToString() + ")"
            End If
        End If
    End Function
    ''' <summary>
    ''' With Convert True the stored pair is recalculated so the number stays the same, and asking
    ''' for the current form does nothing. With False only the flag changes, so binomial (3, 4) is
    ''' reread as modulus 3 at 4 radians.
    ''' </summary>
    Public Sub ConvertTo(ByVal TypeOfComplex As ETypeOfComplex, ByVal Convert As Boolean)
        If Convert Then
            If intETypeOfComplex <> TypeOfComplex Then
                If TypeOfComplex = ETypeOfComplex.Binomical Then
                    Dim Z As ComplexBinomical = PolarToBinomic(intX, intY)
                    intX = Z.Real
                    intY = Z.Imaginario
                Else
                    Dim Z As ComplexPolar = BinomicToPolar(intX, intY)
                    intX = Z.Modulo
                    intY = Z.Angulo
                End If
                intETypeOfComplex = TypeOfComplex
            End If
        Else
            intETypeOfComplex = TypeOfComplex
        End If
    End Sub
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Rebuilds the value through a constructor, so the copy keeps the number and its form but
        ' AngleType goes back to radians.
        If TypeOfComplex = ETypeOfComplex.Binomical Then
            Return New ComplexUndefinied(Binomical)
        Else
            Return New ComplexUndefinied(Polar)
        End If
    End Function
    Public Function Parse(ByVal str As String) As Boolean
        Try
            ' Fills Real and Imaginary of this instance and reports success instead of throwing,
            ' since any conversion error is caught and returns False. Tokens are tried in array
            ' order and the first one found decides the split, so the signed forms are checked
            ' before the bare "j*" and "j".
            Dim Strs(7) As String
            Strs(0) = "+j*"
            Strs(1) = "-j*"
            Strs(2) = "j*"
            Strs(3) = "- j"
            Strs(4) = "+j"
            Strs(5) = "-j"
            Strs(6) = "+ j"
            Strs(7) = "j"
            ' Spaces are dropped, so "-1 + j*2" meets "+j*" rather than the bare "j*".
            str = Replace(str, " ", "")
            Dim i As Integer
            Dim leftsize As Integer
            For i = 0 To Strs.GetUpperBound(0)
                leftsize = InStr(str, Strs(i))
                ' leftsize is the 1-based position of the token. For "3+j*4" (length 5) it is 2:
                ' the left 1 character gives 3, and the right 5 - 3 - 2 + 1 = 1 character gives 4.
                If leftsize > 0 Then
                    Dim sign As Double = 1
                    ' A leading minus in the token becomes the sign of the imaginary part.
                    ' "-2-j*3" misses "+j*", then finds "-j*" at position 3, giving Real -2 and
                    ' Imaginary -3.
                    If Strs(i).StartsWith("-") Then sign = -1
                    ' A token at the start means there is no real part: "j*5" gives Imaginary 5
                    ' and Real 0.
                    If leftsize = 1 Then
                        Imaginary = sign * CDbl(Trim(Right(str, Len(str) - Len(Strs(i)) - leftsize + 1)))
                        Real = 0
                        Return True
                    Else
                        Real = CDbl(Trim(Left(str, leftsize - 1)))
                        Imaginary = sign * CDbl(Trim(Right(str, Len(str) - Len(Strs(i)) - leftsize + 1)))
                        Return True
                    End If
                Else
                    ' A plain number is accepted on the first pass whose token is absent, so "5"
                    ' returns Real 5 and Imaginary 0 at once.
                    If IsNumeric(str) Then
                        Real = CDbl(str)
                        Imaginary = 0
                        Return True
                    End If
                End If

            Next
            ' Reached only when no token appears and the text is not numeric.
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function GetConjugated() As ComplexUndefinied
        ' Conjugates in the stored form: polar negates the angle, binomial negates the imaginary
        ' part. The result has AngleType radians.
        If intETypeOfComplex = ETypeOfComplex.Polar Then Return New ComplexUndefinied(New CYSANEX.Math.ComplexPolar(intX, -intY))
        Return New ComplexUndefinied(intX, -intY)
    End Function
    Public Function IsEqual(ByVal A As ComplexUndefinied) As Boolean
        ' Compares the stored fields directly with no conversion, so the two values must share a
        ' form for the result to mean numeric equality.
        If A.intX = Me.intX And A.intY = Me.intY Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsConjugate(ByVal A As ComplexUndefinied) As Boolean
        ' Also compares raw fields. In polar form this checks equal modulus and opposite angle, in
        ' binomial form equal real and opposite imaginary parts.
        If A.intX = Me.intX And A.intY = -Me.intY Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Overloads Shared Operator <>(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As Boolean
        ' Equality operators compare exact Double values of Real and Imaginary, so polar operands
        ' are converted first. A Double matches a complex value only when its imaginary part is
        ' exactly 0.
        If Z1.Real = Z2.Real AndAlso Z1.Imaginary = Z2.Imaginary Then
            Return False
        Else
            Return True
        End If
    End Operator
    Public Overloads Shared Operator <>(ByVal R As Double, ByVal Z As ComplexUndefinied) As Boolean
        If R = Z.Real AndAlso Z.Imaginary = 0 Then
            Return False
        Else
            Return True
        End If
    End Operator
    Public Overloads Shared Operator <>(ByVal Z As ComplexUndefinied, ByVal R As Double) As Boolean
        If Z.Real = R AndAlso Z.Imaginary = 0 Then
            Return False
        Else
            Return True
        End If
    End Operator
    Public Overloads Shared Operator =(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As Boolean
        If Z1.Real <> Z2.Real OrElse Z1.Imaginary <> Z2.Imaginary Then
            Return False
        Else
            Return True
        End If
    End Operator
    Public Overloads Shared Operator =(ByVal R As Double, ByVal Z As ComplexUndefinied) As Boolean
        If R <> Z.Real OrElse Z.Imaginary <> 0 Then
            Return False
        Else
            Return True
        End If
    End Operator
    Public Overloads Shared Operator =(ByVal Z As ComplexUndefinied, ByVal R As Double) As Boolean
        If Z.Real <> R OrElse Z.Imaginary <> 0 Then
            Return False
        Else
            Return True
        End If
    End Operator
    Public Overloads Shared Operator +(ByVal Z As ComplexUndefinied, ByVal R As Double) As ComplexUndefinied
        ' Arithmetic done on parts always returns a new binomial value with AngleType radians,
        ' whatever the operands' forms.
        Return New ComplexUndefinied(R + Z.Real, Z.Imaginary)
    End Operator
    Public Overloads Shared Operator +(ByVal R As Double, ByVal Z As ComplexUndefinied) As ComplexUndefinied
        Return New ComplexUndefinied(R + Z.Real, Z.Imaginary)
    End Operator
    Public Overloads Shared Operator +(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As ComplexUndefinied
        Return New ComplexUndefinied(Z1.Real + Z2.Real, Z1.Imaginary + Z2.Imaginary)
    End Operator
    Public Overloads Shared Operator -(ByVal Z As ComplexUndefinied, ByVal R As Double) As ComplexUndefinied
        ' Built from the other subtraction: (5+2j) minus 1 gives -(1-(5+2j)) = -(-4-2j) = 4+2j.
        Return -(R - Z)
    End Operator
    Public Overloads Shared Operator -(ByVal R As Double, ByVal Z As ComplexUndefinied) As ComplexUndefinied
        Return New ComplexUndefinied(R - Z.Real, -Z.Imaginary)
    End Operator
    Public Overloads Shared Operator -(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As ComplexUndefinied
        Return New ComplexUndefinied(Z1.Real - Z2.Real, Z1.Imaginary - Z2.Imaginary)
    End Operator
    Public Overloads Shared Operator -(ByVal Z As ComplexUndefinied) As ComplexUndefinied
        Return New ComplexUndefinied(-Z.Real, -Z.Imaginary)
    End Operator
    Public Overloads Shared Operator *(ByVal R As Double, ByVal Z As ComplexUndefinied) As ComplexUndefinied
        Return New CYSANEX.Math.ComplexUndefinied(R * Z.Real, R * Z.Imaginary)
    End Operator
    Public Overloads Shared Operator *(ByVal Z As ComplexUndefinied, ByVal R As Double) As ComplexUndefinied
        Return New CYSANEX.Math.ComplexUndefinied(R * Z.Real, R * Z.Imaginary)
    End Operator
    Public Overloads Shared Operator *(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As ComplexUndefinied
        Return New CYSANEX.Math.ComplexUndefinied((Z1.Real * Z2.Real) - (Z1.Imaginary * Z2.Imaginary), (Z1.Imaginary * Z2.Real) + (Z1.Real * Z2.Imaginary))
    End Operator
    Public Overloads Shared Operator /(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As ComplexUndefinied
        ' Divides the moduli and subtracts the angles, returning a polar value. A zero divisor
        ' gives +Infinity in both parts instead of an exception.
        If Z2.Module <> 0 Then
            Return New ComplexUndefinied(New ComplexPolar(Z1.Module / Z2.Module, Z1.Polar.Angulo - Z2.Polar.Angulo))
        Else
            Return New ComplexUndefinied(Double.PositiveInfinity, Double.PositiveInfinity)
        End If
    End Operator
    Public Overloads Shared Operator /(ByVal R As Double, ByVal Z As ComplexUndefinied) As ComplexUndefinied
        If Z.Module <> 0 Then
            ' Reciprocal scaled by R. For 1/(2j) the modulus is 1/2 = 0.5 and the angle is minus
            ' the angle of 2j.
            Return New ComplexUndefinied(New ComplexPolar(R / Z.Module, -Z.Polar.Angulo))
        Else
            Return New ComplexUndefinied(Double.PositiveInfinity, Double.PositiveInfinity)
        End If
    End Operator
    Public Overloads Shared Operator /(ByVal Z As ComplexUndefinied, ByVal R As Double) As ComplexUndefinied
        ' Divides each part by R and returns a binomial value.
        If R <> 0 Then
            Return New ComplexUndefinied(Z.Real / R, Z.Imaginary / R)
        Else
            Return New ComplexUndefinied(Double.PositiveInfinity, Double.PositiveInfinity)
        End If
    End Operator
    Public Overloads Shared Operator ^(ByVal Z As ComplexUndefinied, ByVal R As Double) As ComplexUndefinied
        ' Real operands are turned into binomial complex values, so every power goes through the
        ' complex-complex operator.
        Dim A As New ComplexUndefinied(R)
        Return Z ^ A
    End Operator
    Public Overloads Shared Operator ^(ByVal R As Double, ByVal Z As ComplexUndefinied) As ComplexUndefinied
        Dim A As New ComplexUndefinied(R)
        Return A ^ Z
    End Operator
    ''' <summary>
    ''' Special cases: an exponent of zero gives 1, including 0^0. A zero base with any nonzero
    ''' exponent gives 0. A real base with a real exponent uses Math.Pow with an imaginary part of
    ''' zero, a negative base only with a whole exponent.
    ''' </summary>
    Public Overloads Shared Operator ^(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As ComplexUndefinied
        Dim C As ComplexUndefinied
        If Z1.Imaginary = 0 Then
            If Z1.Real = 0 Then
                If Z2.Imaginary = 0 Then
                    If Z2.Real = 0 Then
                        C.Real = 1
                        C.Imaginary = 0
                    Else
                        C.Real = 0
                        C.Imaginary = 0
                    End If
                Else
                    ' A zero base with an exponent that has a nonzero imaginary part also gives 0.
                    C.Real = 0
                    C.Imaginary = 0
                End If
            Else
                ' Math.Pow is used only when the result is real: a positive base, or a whole
                ' exponent, since Int floors and equals the value only for integers. 2^3 gives 8
                ' and (-2)^3 gives -8, while (-2)^0.5 goes to the logarithm path.
                If Z2.Imaginary = 0 And (Z1.Real > 0 Or Z2.Real = Int(Z2.Real)) Then
                    If Z2.Real = 0 Then
                        C.Real = 1
                        C.Imaginary = 0
                    Else
                        C.Real = System.Math.Pow(Z1.Real, Z2.Real)
                        C.Imaginary = 0
                    End If
                Else
                    If Z2.Imaginary = 0 And Z2.Real = 0 Then
                        C.Real = 1
                        C.Imaginary = 0
                    Else
                        ' General path uses z1^z2 = exp(z2*(A + jB)), with A = ln|z1| and B the
                        ' angle from BVMathFunctions.Angle. For z2 = p + jq the modulus is exp(pA
                        ' - qB), which is d here, and the angle is qA + pB.
                        Dim A As Double = 0.5 * System.Math.Log((Z1.Real ^ 2) + (Z1.Imaginary ^ 2))
                        Dim B As Double = BVMathFunctions.Angle(Z1, True)
                        Dim d As Double = (Z2.Real * A) - (Z2.Imaginary * B)
                        ' A value of d above 80 returns +Infinity in both parts without calling
                        ' Exp, so any modulus beyond e^80 is reported as infinite.
                        If d > 80 Then
                            C.Real = Double.PositiveInfinity
                            C.Imaginary = Double.PositiveInfinity
                            Return C
                        End If
                        Dim r As Double = System.Math.Exp(d)
                        Dim phi As Double = Z2.Imaginary * A + Z2.Real * B
                        ' Stored through the Polar setter, which converts into whatever form C's
                        ' default fields select.
                        C.Polar = New ComplexPolar(r, phi)
                    End If
                End If
            End If
        Else
            ' A base with a nonzero imaginary part takes the same logarithm path; an exponent of
            ' exactly 0 returns 1 first.
            If Z2.Imaginary = 0 And Z2.Real = 0 Then
                C.Real = 1
                C.Imaginary = 0
            Else
                Dim A As Double = 0.5 * System.Math.Log((Z1.Real ^ 2) + (Z1.Imaginary ^ 2))
                Dim B As Double = BVMathFunctions.Angle(Z1, True)
                Dim d As Double = (Z2.Real * A) - (Z2.Imaginary * B)
                If d > 80 Then
                    C.Real = Double.PositiveInfinity
                    C.Imaginary = Double.PositiveInfinity
                    Return C
                End If
                Dim r As Double = System.Math.Exp(d)
                Dim phi As Double = Z2.Imaginary * A + Z2.Real * B
                C.Polar = New ComplexPolar(r, phi)
            End If
        End If
        Return C

    End Operator
End Structure
''' <summary>
''' Lets TypeConverter users such as property grids edit ComplexUndefinied as text; strings are the
''' only extra source and target type handled here.
''' </summary>
Public Class ComplexUTypeConverter
    Inherits System.ComponentModel.TypeConverter

    Public Sub New()

    End Sub

    Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overloads Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        Dim aComplexU As ComplexUndefinied
        If TypeOf value Is String Then
            Try
                ' Parse fills this default instance in place. On failure or an exception the base
                ' class decides, and it handles only the conversions it already knows.
                If aComplexU.Parse(CStr(value)) Then
                    Return aComplexU
                Else
                    Return MyBase.ConvertFrom(context, culture, value)

                End If
            Catch ex As Exception

                Return MyBase.ConvertFrom(context, culture, value)
            End Try
        Else
            Return MyBase.ConvertFrom(context, culture, value)
        End If
    End Function

    Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is GetType(String) Then
            ' Strings always come out in binomial form, which ConvertFrom accepts back.
            Dim aInstance As ComplexUndefinied = CType(value, ComplexUndefinied)
            Return aInstance.ToString
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

End Class
