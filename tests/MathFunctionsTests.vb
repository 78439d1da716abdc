''' <summary>
''' The math library: ComplexUndefinied, the BVMathFunctions helpers, BVStepUtil and
''' BVStrMath.
''' </summary>
Public Class MathFunctionsTests

    ''' <summary>
    ''' f(x) = x^2 for the real (ICalcS) and the complex (ICalcU) calculus helpers.
    ''' </summary>
    Private Class Square
        Implements ICalcS, ICalcU
        ''' <summary>
        ''' The same x^2 in both real and complex form, so the results can be checked by hand.
        ''' </summary>
        Public Function CalcS(ByVal s As Double) As Double Implements ICalcS.Calc
            Return s * s
        End Function
        Public Function CalcU(ByVal s As ComplexUndefinied) As ComplexUndefinied Implements ICalcU.Calc
            Return s * s
        End Function
    End Class

    Private Shared Function C(ByVal a As Double, ByVal b As Double) As ComplexUndefinied
        Return New ComplexUndefinied(a, b)
    End Function

    Private Shared Sub Near(ByVal z As ComplexUndefinied, ByVal re As Double, ByVal im As Double)
        ' Both parts must agree to six decimal places.
        Assert.Equal(re, z.Real, 6)
        Assert.Equal(im, z.Imaginary, 6)
    End Sub

    <Fact>
    Public Sub ComplexPartsOperatorsAndSetters()
        Dim z As ComplexUndefinied = C(3, 4)
        Assert.Equal(5.0, z.Module)
        ' Atan2(4, 3) = 0.927295 radians.
        Assert.Equal(0.927295, z.Angle, 6)
        ' (3+4j)(1-j) = 3 - 3j + 4j + 4 = 7 + j.
        Near(z + C(1, -1), 4, 3) : Near(z - 1, 2, 4) : Near(z * C(1, -1), 7, 1)
        ' (3+4j) / (2j) = (3+4j)(-j) / 2 = 2 - 1.5j, and (3+4j)^2 = 9 - 16 + 24j.
        Near(z / C(0, 2), 2, -1.5) : Near(z ^ 2, -7, 24)
        Assert.True(z = C(3, 4) AndAlso z <> z.GetConjugated() AndAlso z.GetConjugated() = C(3, -4))
        ' Converting to polar and back returns 3+4j, and the conjugate of that result is 3-4j.
        Near(New ComplexUndefinied(z.Polar), 3, 4) : Near(New ComplexUndefinied(z.Polar).GetConjugated(), 3, -4)
        Assert.Equal(4, New ComplexUndefinied(z.Polar).Binomical.Imaginario, 9)
        ' The setters keep the other component.
        z.Module = 10 : Near(z, 6, 8)
        z = C(3, 4) : z.Angle = 0 : Near(z, 5, 0)
        ' With Degree set, Angle is read in degrees: 90 degrees at modulus 5 gives 5j.
        z = C(3, 4) : z.AngleType = EAngleType.Degree : z.Angle = 90 : Near(z, 0, 5)
        Dim p As New ComplexUndefinied(New ComplexPolar(5, System.Math.Atan2(4, 3)))
        ' Setting Real keeps Imaginary at 4, even for a value built from polar form.
        p.Real = 0 : Near(p, 0, 4)
        p = New ComplexUndefinied(New ComplexPolar(5, System.Math.Atan2(4, 3)))
        p.Imaginary = 0 : Near(p, 3, 0)
        ' An angle read in degrees still divides, roots and projects in radians.
        Dim d As ComplexUndefinied = C(0, 2) : d.AngleType = EAngleType.Degree
        ' 2j / (1+j) = 2j(1-j) / 2 = 1 + j, and 1 / 2j = -0.5j.
        Near(d / C(1, 1), 1, 1) : Near(1 / d, 0, -0.5) : Near(BVMathFunctions.Division(d, C(1, 1)), 1, 1)
        ' (1+j)^2 = 2j, so its square root is 1 + j.
        Near(BVMathFunctions.Sqr(d), 1, 1) : Near(BVMathFunctions.Real(d), 0, 0)
    End Sub

    <Fact>
    Public Sub ComplexTextParseAndConverter()
        Dim z As New ComplexUndefinied()
        ' Parse accepts j with or without "*" and with or without spaces, and returns True when it
        ' succeeds.
        Assert.True(z.Parse("3-j4")) : Near(z, 3, -4)
        Assert.True(z.Parse("3 + j4")) : Near(z, 3, 4)
        Assert.True(z.Parse("-j*2")) : Near(z, 0, -2)
        Assert.True(z.Parse("-1 + j*2")) : Near(z, -1, 2)
        Assert.True(z.Parse("5")) : Near(z, 5, 0)
        ' Text that is not a number makes Parse return False.
        Assert.False(z.Parse("abc"))
        Dim tc As ComponentModel.TypeConverter = ComponentModel.TypeDescriptor.GetConverter(GetType(ComplexUndefinied))
        ' The converter writes "3 -j*4" and reads back the same format.
        Assert.Equal("3 -j*4", tc.ConvertToString(C(3, -4)))
        Near(CType(tc.ConvertFromString("3 +j*4"), ComplexUndefinied), 3, 4)
    End Sub

    <Fact>
    Public Sub ComplexFunctions()
        Dim z As ComplexUndefinied = C(1, 1)
        Near(BVMathFunctions.Add(z, z), 2, 2) : Near(BVMathFunctions.Sub(z, C(0, 1)), 1, 0)
        Near(BVMathFunctions.Product(z, z), 0, 2) : Near(BVMathFunctions.Division(C(0, 2), z), 1, 1)
        Near(BVMathFunctions.Inverse(z), 0.5, -0.5) : Near(BVMathFunctions.Sqr(C(-4, 0)), 0, 2)
        ' sin(j) = j sinh 1 and cos(j) = cosh 1.
        Near(BVMathFunctions.Sin(C(0, 1)), 0, System.Math.Sinh(1)) : Near(BVMathFunctions.Cos(C(0, 1)), System.Math.Cosh(1), 0)
        Near(BVMathFunctions.Tan(z), 0.271752585, 1.083923327) : Near(BVMathFunctions.Tanh(z), 1.083923327, 0.271752585)
        Near(BVMathFunctions.Sinh(z), 0.634963915, 1.298457581) : Near(BVMathFunctions.Cosh(z), 0.833730025, 0.988897706)
        Near(BVMathFunctions.Sinc(C(0, 0)), 1, 0)
        ' ln(-1) = j pi; Log is base 10, so log(100) = 2.
        Near(BVMathFunctions.Ln(C(-1, 0)), 0, System.Math.PI) : Near(BVMathFunctions.Log(C(100, 0)), 2, 0)
        ' log10(-1) = j pi / ln 10, whether the input is given in binomial form or in polar form
        ' as below.
        Near(BVMathFunctions.Log(C(-1, 0)), 0, System.Math.PI / System.Math.Log(10))
        Near(BVMathFunctions.Log(New ComplexPolar(1, System.Math.PI)), 0, System.Math.PI / System.Math.Log(10))
        Near(BVMathFunctions.Power(z, C(0, 0)), 1, 0) : Near(BVMathFunctions.Power(C(0, 1), C(2, 0)), -1, 0)
        ' The instance overload with a single argument raises it to e: 2^e.
        Near(New BVMathFunctions().Power(C(2, 0)), 2 ^ System.Math.E, 0)
        Near(BVMathFunctions.ArcTan(C(1, 0)), System.Math.PI / 4, 0) : Near(BVMathFunctions.ArcTanh(C(0.5, 0)), 0.549306144, 0)
        Near(BVMathFunctions.ArcTan(C(-3, 0)), System.Math.Atan(-3), 0)
        ' Both the function and the ^ operator give (-4)^0.5 = 2j.
        Near(BVMathFunctions.Power(C(-4, 0), C(0.5, 0)), 0, 2) : Near(C(-4, 0) ^ 0.5, 0, 2)
        ' Angle 7 puts the real part at cos 7, about 0.75, and angle 4 at cos 4, about -0.65; the
        ' cases below likewise sit on either side of zero on the real axis.
        Assert.Equal(1.0, BVMathFunctions.ComplexEsc(New ComplexPolar(1, 7)).Modulo)
        Assert.Equal(0.0, BVMathFunctions.ComplexEsc(New ComplexPolar(1, 4)).Modulo)
        ' The ramp of 2 + 5j is 2.
        Near(BVMathFunctions.ComplexEsc(C(-1, 0)), 0, 0) : Near(BVMathFunctions.ComplexRamp(C(2, 5)), 2, 0)
        Near(BVMathFunctions.ComplexPulse(C(1, 0)), 0, 0)
    End Sub

    <Fact>
    Public Sub PolarAndAngleHelpers()
        Dim p As ComplexPolar = BVMathFunctions.BinomicToPolar(-1, -1)
        ' -1-j in polar form has modulus sqrt 2 and angle 5 pi / 4, within 0 to 2 pi.
        Assert.Equal(System.Math.Sqrt(2), p.Modulo, 9) : Assert.Equal(5 * System.Math.PI / 4, p.Angulo, 9)
        ' Angle returns the same direction as -3 pi / 4.
        Assert.Equal(-3 * System.Math.PI / 4, BVMathFunctions.Angle(-1, -1, False), 9)
        Assert.Equal(-1, BVMathFunctions.PolarToBinomic(p).Imaginario, 9)
        Assert.Equal(BVMathFunctions.Pi10, BVMathFunctions.Degree2Rad(370, True), 9)
        Assert.Equal(180, BVMathFunctions.Rad2Degree(System.Math.PI, False), 9)
        ' 270 degrees folds to -90.
        Assert.Equal(-90, BVMathFunctions.ShrinkAngleDegree(270, False), 9)
        Assert.Equal(-10, BVMathFunctions.ShrinkAngleDegree(-370, True), 9)
        Assert.Equal(-System.Math.PI / 2, BVMathFunctions.ShrinkAngle(3 * System.Math.PI / 2, False), 9)
        ' 7 radians folds to 7 minus Pi2.
        Assert.Equal(7 - BVMathFunctions.Pi2, BVMathFunctions.ShrinkAngle(7, False), 9)
        ' The result keeps the modulus 5 and lies at angle pi / 2, giving 5j.
        Near(BVMathFunctions.RotateVector(C(3, 4), System.Math.PI / 2), 0, 5)
    End Sub

    <Fact>
    Public Sub CalculusHelpers()
        Dim f As New Square
        ' The result is 6 to nine places, which (f(3.1) - f(2.9)) / 0.2 = (9.61 - 8.41) / 0.2
        ' gives exactly.
        Assert.Equal(6, BVMathFunctions.Derivade(3, 0.1, f), 9)
        ' With the bounds given as 2 then 0, the result is the integral of x^2 from 0 to 2, which
        ' is 8/3.
        Assert.Equal(8 / 3, BVMathFunctions.Integral(2, 0, 1000, f), 4)
        ' With the bounds given as 0 then 2, the result is exactly 0.
        Assert.Equal(0.0, BVMathFunctions.Integral(0, 2, 1000, f))
        ' Simpson's rule with 2 intervals is exact for a quadratic: (1/3)(0 + 4 * 1 + 4) = 8/3.
        Assert.Equal(8 / 3, BVMathFunctions.IntSimpson(0, 2, 2, f), 9)
        ' The derivative of z^2 is 2z, which at 3+4j is 6+8j.
        Near(BVMathFunctions.ComplexDerivade(C(3, 4), AddressOf f.CalcU), 6, 8)
        ' 4, which equals the trapezoid (f(0) + f(2)) / 2 * 2.
        Near(BVMathFunctions.ComplexDifferencialArea(C(0, 0), C(2, 0), f), 4, 0)
        ' (f(z - d) + f(z + d)) * d with the step d = |z| / 10000.
        Near(BVMathFunctions.ComplexIntegral(C(3, 4), f), -0.007, 0.024)
    End Sub

    <Fact>
    Public Sub FactorialGammaCombinatory()
        Dim m As New BVMathFunctions
        Assert.Equal(120.0, m.Factorial(5))
        ' GammaLn(5) = ln 4! = ln 24.
        Assert.Equal(System.Math.Log(24), m.GammaLn(5), 6)
        Assert.Equal(System.Math.Log(3628800), m.vbFactLn(10), 6)
        ' C(10, 3) = 10 * 9 * 8 / 6 = 120.
        Assert.Equal(120.0, m.Combinatory(10, 3))
    End Sub

    <Fact>
    Public Sub GaussJordanSolvesAndInverts()
        ' x + 3y = 5, 2x + y = 5; the largest pivot is off the diagonal, so rows are swapped.
        Dim a(,) As Double = {{1, 3}, {2, 1}}
        Dim b()() As Double = {New Double() {5}, New Double() {5}}
        ' a is replaced by its inverse in place and b by the solution.
        Call New BVMathFunctions().gaussj(a, 2, b, 1)
        ' x = 2 and y = 1: 2 + 3 = 5 and 4 + 1 = 5.
        Assert.Equal(2, b(0)(0), 9) : Assert.Equal(1, b(1)(0), 9)
        ' The determinant is 1 - 6 = -5, so the inverse is [[1,-3],[-2,1]] / -5.
        Dim inv() As Double = {-0.2, 0.6, 0.4, -0.2}
        For i As Integer = 0 To 3
            ' i \ 2 is the row and i Mod 2 the column.
            Assert.Equal(inv(i), a(i \ 2, i Mod 2), 9)
        Next
    End Sub

    <Fact>
    Public Sub RoundingAndScaleHelpers()
        Assert.Equal(1230.0, BVMathFunctions.RoundNumber(1234.5, 2))
        Assert.Equal(0.012, BVMathFunctions.RoundNumber(0.01234, 2), 12)
        ' Decimales truncates: 1.239 gives 1.23, not 1.24.
        Assert.Equal(1.23, BVMathFunctions.Decimales(1.239, 2), 12)
        ' log10 0.05 is about -1.3, and its order is -2.
        Assert.Equal(-2.0, BVMathFunctions.Order(0.05))
        Assert.Equal(5.0, BVMathFunctions.RoundLog(3, True)) : Assert.Equal(2.0, BVMathFunctions.RoundLog(3, False))
        Assert.Equal(10.0, BVMathFunctions.ChangeValueLog(5, True)) : Assert.Equal(2.0, BVMathFunctions.ChangeValueLog(5, False))
        ' Only the leading figure is kept and the rest dropped: 4567 gives 4000, not 5000.
        Assert.Equal(4000.0, BVMathFunctions.RoundMoreClose(4567, 1))
        ' 20 * log10 100 = 40.
        Assert.Equal(100.0, BVMathFunctions.Exp10(2)) : Assert.Equal(40.0, BVMathFunctions.DeciBell(100))
        Assert.Equal(100.0, BVMathFunctions.InvDeciBell(40))
        Assert.Equal(8L, BVMathFunctions.NextPowerOfTwo(5)) : Assert.Equal(4L, BVMathFunctions.PreviousPowerOfTwo(6))
        ' At zero the result is NaN.
        Assert.True(Double.IsNaN(BVMathFunctions.BetweenDecadePercent(0)))
        Dim a As Object = 1, b As Object = 2
        ' SWAP exchanges the two ByRef arguments.
        BVMathFunctions.SWAP(a, b) : Assert.True(a = 2 AndAlso b = 1)
    End Sub

    <Fact>
    Public Sub StepUpDownHelpers()
        ' 100 steps up to 135, the next multiple of 45; -100 steps to -135.
        Assert.Equal(135.0F, BVStepUtil.UpDown45Degrees(100, True)) : Assert.Equal(-135.0F, BVStepUtil.UpDown45Degrees(-100, False))
        Assert.Equal(10.0F, BVStepUtil.IncPosToFromNegExp(5, True, 0.001)) : Assert.Equal(-2.0F, BVStepUtil.IncPosToFromNegExp(-5, True, 0.001))
        ' Stepping down from 0 goes to minus the given smallest value.
        Assert.Equal(-0.001, BVStepUtil.IncPosToFromNegExp(0, False, 0.001), 6)
        ' 350 steps by 100, the unit of its leading figure.
        Assert.Equal(400.0F, BVStepUtil.IncSameOrder(350, True, False)) : Assert.Equal(300.0F, BVStepUtil.IncSameOrder(350, False, False))
        ' 2.3 steps up to 2.5, and 3 steps down to 2.5.
        Assert.Equal(2.5, BVStepUtil.IncPosToFromNegLowExp(2.3, True, 0.001), 5)
        Assert.Equal(2.5, BVStepUtil.IncPosToFromNegLowExp(3, False, 0.001), 5)
        Assert.Equal(8L, BVStepUtil.GetPowerOf2(5, True)) : Assert.Equal(4L, BVStepUtil.GetPowerOf2(6, False))
        ' 4.2 million steps up to 5 million.
        Assert.Equal(5000000.0F, BVStepUtil.UpDwnOctavas(4200000, True))
        ' Down from a decade unit halves it; a negative value steps by its magnitude, the direction swapped.
        Assert.Equal(0.5F, BVStepUtil.UpDwnOctavas(1, False)) : Assert.Equal(0.05F, BVStepUtil.UpDwnOctavas(0.1, False))
        Assert.Equal(-2000000.0F, BVStepUtil.UpDwnOctavas(-4200000, True)) : Assert.Equal(-5000000.0F, BVStepUtil.UpDwnOctavas(-4200000, False))
        ' A step goes the way asked to the next whole multiple, whatever the fraction.
        Assert.Equal(0.0F, BVStepUtil.IncSameOrder(0.5, False, False)) : Assert.Equal(2.0F, BVStepUtil.IncSameOrder(1.5, True, False))
    End Sub

    <Fact>
    Public Sub EngineeringNotation()
        Assert.Equal(0.0000047, BVStrMath.DecodeMultiplos("4,7u"), 10)
        ' 1.5k gives 1500. Error is shared and set by each call, so it is read right after the
        ' call it describes.
        Assert.Equal(1500.0F, BVStrMath.DecodeMultiplos("1.5k")) : Assert.False(BVStrMath.Error)
        ' Text that cannot be decoded gives -1 and sets Error.
        Assert.Equal(-1.0F, BVStrMath.DecodeMultiplos("abc")) : Assert.True(BVStrMath.Error)
        ' Trailing zeros, and a comma decimal after a minus sign.
        Assert.Equal(1000.0F, BVStrMath.DecodeMultiplos("1.0k"))
        Assert.Equal(-0.0000047, BVStrMath.DecodeMultiplos("-4,7u"), 10) : Assert.False(BVStrMath.Error)
        Assert.Equal(-1500.0F, BVStrMath.DecodeMultiplos("-1,5k")) : Assert.Equal(500.0F, BVStrMath.DecodeMultiplos(".5k"))
        Assert.Equal(-500.0F, BVStrMath.DecodeMultiplos("-,5k"))
        ' Multiplos writes its numbers with CStr, which follows the culture, so it is fixed here.
        Dim old As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Try
            Assert.Equal("4.7m", BVStrMath.Multiplos(0.0047, 2, BVStrMath.TypeOfDecimales.TCifrasSignificativas))
            ' -12345 with 2 decimals gives -12.34 with an upper-case K: 12.345 is cut, not rounded
            ' up.
            Assert.Equal("-12.34K", BVStrMath.Multiplos(-12345, 2, BVStrMath.TypeOfDecimales.TDecimales))
            ' No figure is lost to binary noise, in any band nor in RoundNumber.
            Dim v() As Double = {0.0033, 0.0018, 4.7, 8.2, 0.0000033, 0.0056, 0.0029, 0.0000000047, 4.7E-12, 6.8E-15, 2.2E-16, 8200000000.0}
            ' 2.2E-16 is written as 220 in the a band, since 2.2E-16 = 220E-18.
            Dim t() As String = {"3.3m", "1.8m", "4.7", "8.2", "3.3u", "5.6m", "2.9m", "4.7n", "4.7p", "6.8f", "220a", "8.2G"}
            For i As Integer = 0 To v.Length - 1
                Assert.Equal(t(i), BVStrMath.Multiplos(v(i), 2, BVStrMath.TypeOfDecimales.TCifrasSignificativas))
            Next
            ' TDecimales also writes 0.0033 as 3.3m.
            Assert.Equal("3.3m", BVStrMath.Multiplos(0.0033, 2, BVStrMath.TypeOfDecimales.TDecimales))
            Assert.Equal(0.0029, BVMathFunctions.RoundNumber(0.0029, 2))
        Finally
            ' Restored in Finally so that later code on this thread keeps its own culture.
            System.Threading.Thread.CurrentThread.CurrentCulture = old
        End Try
    End Sub

End Class
