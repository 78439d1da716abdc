Imports System.Math
''' <summary>
''' Shared helper routines for real and complex maths. Several of them report trouble through the
''' shared fields BlnError and PointResult instead of throwing.
''' </summary>
Public NotInheritable Class BVMathFunctions

#Region " Declaraciones "

    Public Const PiSobre2 As Double = Pi / 2      'Pi/2 radianes 90=grados
    ''' <summary>
    ''' Holds 2 * Pi, one full turn. The 360-degree forms of Angle return values in [0, Pi2).
    ''' </summary>
    Public Const Pi2 As Double = 2 * Pi          'Pi 180 grados
    Public Const Pi1 As Double = 0.017453292519943295 'Pi/180  1 grado
    Public Const Pi10 As Double = 0.17453292519943295  'Pi/18   10 grados
    Public Const Neper As Double = E      ' Constante del numero de nepper
    Public Const cteLn10 As Double = 2.302585092994046 ' ln(10)
    Public Const cteLn2 As Double = 0.6931471805599453   ' ln(2)
    Public Const cteInvLn2 As Double = 1.4426950408889634 ' Inversa de ln2
    Public Const cte2Pow63 As Double = 9223372036854775808.0
    ''' <summary>
    ''' Returned in place of an infinite or undefined result by the division, inverse, logarithm,
    ''' power and exponential helpers.
    ''' </summary>
    Public Const intOverflow As Double = 1.0E+30  ' Overflow tipico
    ''' <summary>
    ''' Ln treats both parts at or below this magnitude as zero.
    ''' </summary>
    Public Const intInfinitecimal As Double = 1.0E-30 ' Infinitesimal tipico

    ' Variables estaticas
    Protected Shared intDX As Double = 0.00000001 ' Valor en Rad
    ''' <summary>
    ''' IncrementY reads and writes this value. ComplexIntegral and ComplexDerivade overwrite both
    ''' intDX and intDY with a step scaled from their argument, and that step stays in effect for
    ''' later calls.
    ''' </summary>
    Protected Shared intDY As Double = 0.00000001 ' Valor en Rad
    ''' <summary>
    ''' Relative step of 0.0001 (0.01 %). For example, an argument of modulus 5 gives a step of
    ''' 0.0005.
    ''' </summary>
    Protected Shared intModPercent As Single = 0.01 / 100  ' Porcentaje de variacion
    ' Variables Publicas
    Public Shared BlnError As TypeOfError = TypeOfError.ENone
    ''' <summary>
    ''' Like BlnError, this is set on overflow or degenerate points and is never set back to pNormal
    ''' here.
    ''' </summary>
    Public Shared PointResult As PointDescriptor = PointDescriptor.pNormal
#End Region

#Region " Propiedades "
    ''' <summary>
    ''' Propiedad que devuelve o asigna el diferencial de calculo
    ''' para todos los cálculos que se efectuen en la forma general,
    ''' sin especializar eje X o Y. Por defecto es de 0.00000001
    ''' </summary>
    ''' <value>Valor expresado en float o doble precision, que 
    ''' indica el valor del incremento </value>
    ''' <remarks>El valor inicial que se asigna es 0.00000001, y
    ''' deberá de ser un valor positivo, ya que si no se obtendrán
    ''' resultados erroneos en las llamadas a las funciones. Difere
    ''' de la propiedad <see cref="IncrementX">IncrementoX</see> 
    ''' en que no especializa eje de incremento.</remarks>
    Public Shared Property DefaultIncrement() As Double
        Get
            Return intDX
        End Get
        Set(ByVal Value As Double)
            ' DefaultIncrement and IncrementX both store into intDX, so setting one changes the
            ' other. Zero and negative values raise an exception.
            If Value > 0D Then
                intDX = Value
            Else
                Throw New Exception("Invalid Value for a increment")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Propiedad que devuelve o asigna el diferencial de calculo
    ''' para todos los cálculos que se efectuen en el eje X.
    ''' Por defecto es de 0.00000001
    ''' </summary>
    ''' <value>Valor expresado en float o doble precision, que 
    ''' indica el valor del incremento en el eje X. </value>
    ''' <remarks>El valor inicial que se asigna es 0.00000001, y
    ''' deberá de ser un valor positivo, ya que si no se obtendrán
    ''' resultados erroneos en las llamadas a las funciones. Este
    ''' incremento solo se aplica al eje X. Si se asignara el mismo
    ''' valor al eje X e Y, se debería de emplear la propiedad 
    ''' <see cref="DefaultIncrement">IncrementoDefaultIncrementoDXDY</see>, 
    ''' en donde el calculo de las funciones se realiza en las
    ''' dos direcciones. El valor de incremento solo se aplica al 
    ''' cálculo de el eje X </remarks>
    Public Shared Property IncrementX() As Double
        Get
            Return intDX
        End Get
        Set(ByVal Value As Double)
            If Value > 0D Then
                ' Same field as DefaultIncrement.
                intDX = Value
            Else
                Throw New Exception("Invalid Value for a increment")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Propiedad que devuelve o asigna el diferencial de calculo
    ''' para todos los cálculos que se efectuen en el eje y.
    ''' Por defecto es de 0.00000001
    ''' </summary>
    ''' <value>Valor expresado en float o doble precision, que 
    ''' indica el valor del incremento en el eje Y. </value>
    ''' <remarks>El valor inicial que se asigna es 0.00000001, y
    ''' deberá de ser un valor positivo, ya que si no se obtendrán
    ''' resultados erroneos en las llamadas a las funciones.
    ''' Este incremento solo se aplica al eje Y. Si se asignara 
    ''' el mismo valor al eje X e Y, se debería de emplear la 
    ''' propiedad <see cref="DefaultIncrement">IncrementoDfaultIncrementoDXDY</see>, 
    ''' en donde el calculo de las funciones se realiza en las
    ''' dos direcciones</remarks>
    Public Shared Property IncrementY() As Double
        Get
            Return intDY
        End Get
        Set(ByVal Value As Double)
            If Value > 0D Then
                intDY = Value
            Else
                Throw New Exception("Invalid Value for a increment")
            End If
        End Set
    End Property
#End Region

#Region " Calculos derivados de la función "

#Region "Valores de tipo Doble"
    ''' <summary>
    ''' Función que calcula la derivada de una funcion mediante la 
    ''' function interna conocida <see cref="ICalcS">ICalcS</see> 
    ''' </summary>
    ''' <param name="X1">Punto X en donde se evaluara la derivada</param>
    ''' <param name="c">Objeto que implemente la interface de la
    ''' función y esté instanciado.</param>
    ''' <returns>Retorna un valor Doble que representa el resultado 
    ''' de la derivada en ese punto X1 para dicha funcion.</returns>
    ''' <remarks>El cálculo se empleará la propiedad <see cref="IncrementX">
    ''' IncrementoX</see> </remarks>
    Public Shared Function Derivade(ByVal X1 As Double, ByVal c As ICalcS) As Double
        ' Uses whatever intDX holds at the time of the call, including a step left behind by
        ' ComplexIntegral or ComplexDerivade.
        Return Derivade(X1, intDX, c)
    End Function


    ''' <summary>
    ''' Función que calcula la derivada de una funcion mediante la 
    ''' function interna conocida <see cref="ICalcS">ICalcS</see> 
    ''' </summary>
    ''' <param name="X1">Punto X en donde se evaluara la derivada</param>
    ''' <param name="dx">Incremento que se empleara en el cálculo</param>
    ''' <param name="c">Objeto que implemente la interface de la
    ''' función y esté instanciado.</param>
    ''' <returns>Retorna un valor Doble que representa el resultado 
    ''' de la derivada en ese punto X1 para dicha funcion.</returns>
    ''' <remarks>Se puede emplear el valor de la propiedad <see cref="IncrementX">
    ''' IncrementoX</see> </remarks>
    Public Shared Function Derivade(ByVal X1 As Double, ByVal dx As Double, ByVal c As ICalcS) As Double
        Dim lnCalcnext As Double, lncalcPrev As Double, lnresult As Double
        ' Central difference (f(x+dx) - f(x-dx)) / (2 dx). For f(x) = x^2, x = 3, dx = 0.1: 0.5 *
        ' (9.61 - 8.41) / 0.1 = 6.
        lncalcPrev = c.Calc(X1 - dx)
        lnCalcnext = c.Calc(X1 + dx)
        lnresult = 0.5 * (lnCalcnext - lncalcPrev) / dx
        Return lnresult
    End Function


    '-------------------------------------------------------------------------------------------------
    '----------------  Calcula la integral mediante la Integral de REIMANN para una funcion --------
    '------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Calcula la integral de una funcion entr los punto A y B, utilizando un
    ''' objeto (clase) que encapsule la funcion que se quiere integrar y que 
    ''' implemente <see cref="ICalcS">ICalcS</see>. La integracion en este Script
    ''' es por medio de Reimman, y no presenta calculos de integrales entre
    ''' asintotas, maximos o minimos.
    ''' </summary>
    ''' <param name="A">Punto Inicio de la integral.(Limite 1)</param>
    ''' <param name="B">Punto final de la integral (Limite 2)</param>
    ''' <param name="n">Número de intervalos que se usarán para la 
    ''' evaluación de la integral. Como el cálculo se efectúa mediante
    ''' la integral de reimman suma superior e inferior.</param>
    ''' <param name="c">Objeto que implementa la Interface Calc funcion. 
    ''' </param>
    ''' <returns>Retorna un valor que representa el valor de la integral
    ''' calculada</returns>
    Public Shared Function Integral(ByVal A As Double, _
                                     ByVal B As Double, _
                                     ByVal n As Double, _
                                     ByVal c As ICalcS) As Double
        Dim increment As Double, FI As Double, i As Integer
        ' Only A > B is integrated; A <= B returns 0. The upper limit must therefore be passed
        ' first.
        If A > B Then
            ' n is the number of intervals and must be at least 1. With n = 1 the inner sum is
            ' empty and only the two end points count.
            increment = (A - B) / n
            FI = 0
            For i = 1 To n - 1
                FI = FI + c.Calc(B + i * increment)
            Next
            ' Trapezoidal rule starting from B. For f(x) = x, A = 2, B = 0, n = 2: increment 1, FI
            ' = f(1) = 1, result 0.5 * 1 * (2 + 0 + 2) = 2.
            Integral = 0.5 * increment * (c.Calc(A) + c.Calc(B) + 2.0 * FI)
        Else
            Integral = 0
        End If
    End Function
    '                b              N-1            N-2
    '  Integral f(x) de dx = h/3 * [f(a) + 4* Sum f(x i.x) + 2* 
    'a                                i=1            i =2
    '
    '                 N
    '               Sum (f(x i-1)+ 4f(x i - 1/2) + f(x i))]
    '                i =1

    Public Shared Function IntSimpson(ByVal a As Double, _
                                      ByVal b As Double, _
                                      ByVal N As Integer, _
                                      ByVal c As ICalcS) As Double
        Dim i As Integer, X As Double, Y As Double, h As Double
        Dim Sum0 As Double, Sum1 As Double, Sum2 As Double
        ' Composite Simpson rule with N intervals of width h. The 4-2-4 weighting closes correctly
        ' only when N is even.
        h = (b - a) / N
        Sum0 = c.Calc(a) + c.Calc(b)
        Sum2 = 0 : Sum1 = 0
        For i = 1 To N - 1
            X = a + i * h
            ' Interior points with even i get weight 2 (Sum1) and points with odd i get weight 4
            ' (Sum2).
            If ((i Mod 2) = 0) Then
                Sum1 = Sum1 + c.Calc(X)
            Else
                Sum2 = Sum2 + c.Calc(X)
            End If
        Next
        ' For f(x) = x^2, a = 0, b = 2, N = 2: h = 1, Sum0 = 4, Sum2 = 1, Sum1 = 0, so Y = (4 + 0
        ' + 4) / 3 = 8/3.
        Y = h * (Sum0 + (2 * Sum1) + (4 * Sum2)) / 3.0
        Return Y
    End Function


#End Region

#Region "Valores de tipo Complejo"
    ''' <summary>
    ''' Función que calcula el área diferencial en Reimman de una función
    ''' compleja
    ''' </summary>
    ''' <param name="z1">Punto inferior X</param>
    ''' <param name="z2">Punto Superior X</param>
    ''' <param name="calcObj">Objeto compatible que implemente <see cref="ICalcU">
    ''' ICalcU</see></param>
    ''' <returns>Retorna un objeto de tipo complejo</returns>
    ''' <remarks>No es necesario que el punto inferior sea menor que el punto 
    ''' superior, ya que se arrojaria un valor negativo</remarks>
    Public Shared Function ComplexDifferencialArea(ByVal z1 As ComplexUndefinied, _
                            ByVal z2 As ComplexUndefinied, _
                            ByVal calcObj As ICalcU) As ComplexUndefinied
        Dim cA As ComplexUndefinied, cB As ComplexUndefinied, cR As ComplexUndefinied

        cA = calcObj.Calc(z1)
        cB = calcObj.Calc(z2)
        ' Trapezoid on one segment: the mean of f(z1) and f(z2) multiplied by z2 - z1. Swapping z1
        ' and z2 flips the sign.
        cR = (cB + cA)
        cR.Real = cR.Real * 0.5
        cR.Imaginary = cR.Imaginary * 0.5
        Return Product(cR, [Sub](z2, z1))
    End Function

    ''' <summary>
    ''' Calcula la integral compleja de una funcion, procediendo de la misma
    ''' manera que un cálculo real
    ''' </summary>
    ''' <param name="z1">Punto de cálculo de la función</param>
    ''' <param name="calcObj">Objeto que manera la funcion compleja, y que 
    ''' hereda de ICalcU</param>
    ''' <returns>Retorna el compleja resultante de la suma de las áreas
    ''' diferenciales</returns>
    ''' <remarks>Para el cálculo infinitesimal se realiza un cálculo de
    ''' Reimman</remarks>
    Public Shared Function ComplexIntegral(ByVal z1 As ComplexUndefinied, _
                                                ByVal calcObj As ICalcU) As ComplexUndefinied
        Dim cBase As ComplexUndefinied, cmas As ComplexUndefinied, cresta As ComplexUndefinied

        ' At z1 = 0 the step falls back to intModPercent itself, so it never becomes zero.
        If z1.Module <> 0 Then
            intDX = z1.Module * intModPercent
        Else
            intDX = intModPercent
        End If
        ' Overwrites the shared steps, which changes IncrementX, IncrementY and DefaultIncrement
        ' for every later caller.
        intDY = intDX
        cBase = calcObj.Calc(New ComplexUndefinied(z1.Real - intDX, z1.Imaginary))
        cmas = calcObj.Calc(New ComplexUndefinied(z1.Real + intDX, z1.Imaginary))
        cresta = Add(cmas, cBase)
        ' The sum of the differential areas f(z1 - intDX) * intDX and f(z1 + intDX) * intDX, taken
        ' along the real axis.
        Return Product(cresta, New ComplexUndefinied(intDX, 0))
    End Function


    ''' <summary>
    ''' Calcula la diferencial compleja de una funcion, procediendo de la misma
    ''' manera que un cálculo real
    ''' </summary>
    ''' <param name="z1">Punto de cálculo de la función</param>
    ''' <param name="calcObj">Objeto delegado que calculo la funcion de variable
    ''' compleja</param>
    ''' <returns>Retorna el compleja resultante de la derivada</returns>
    ''' <remarks>Para el cálculo infinitesimal se realiza un cálculo en la 
    ''' forma de derivada diferencial</remarks>
    Public Shared Function ComplexDerivade(ByVal z1 As ComplexUndefinied, _
                                                ByVal calcObj As OperDelegateUU) As ComplexUndefinied
        Dim cBase As ComplexUndefinied, cmas As ComplexUndefinied, cresta As ComplexUndefinied

        ' Same shared-step rule as ComplexIntegral: the step is |z1| * 0.0001, or 0.0001 at the
        ' origin, and it stays in intDX and intDY afterwards.
        If z1.Module <> 0 Then
            intDX = z1.Module * intModPercent
        Else
            intDX = intModPercent
        End If
        intDY = intDX
        ' Both points move along the diagonal by d = intDX * (1 + i).
        cBase = calcObj(New ComplexUndefinied(z1.Real - intDX, z1.Imaginary - intDY))
        cmas = calcObj(New ComplexUndefinied(z1.Real + intDX, z1.Imaginary + intDY))
        cresta = 0.5 * (cmas - cBase)
        ' Gives (f(z + d) - f(z - d)) / (2d). With |z1| = 5 each part of d is 0.0005.
        Return cresta / New ComplexUndefinied(intDX, intDY)
    End Function

#End Region
#End Region

#Region "Comparadores de Valores "


    ''' <summary>
    ''' Función que compara si el punto X1 hay en el rango X en delta positivo o negativo
    ''' de X.
    ''' </summary>
    ''' <param name="x1">Punto de prueba</param>
    ''' <param name="x">Punto en donde se compara</param>
    ''' <param name="Dx">Diferencial en donde se compara</param>
    ''' <returns>Retorna un valor lógico que indica si para el punto X1, se 
    ''' encuentra en el rango de x - dx y x + dx</returns>
    ''' <remarks></remarks>
    Public Shared Function CompareRange(ByVal x1 As Double, ByVal x As Double, ByVal Dx As Double) As Boolean
        ' Both ends are inclusive. With x = 1 and Dx = 0.1, both 0.9 and 1.1 return True.
        If x1 <= (x + Dx) AndAlso x1 >= (x - Dx) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Compara si un punto hay en el rango de otro punto en los dos ejes
    ''' </summary>
    ''' <param name="p1">Punto a comprobar</param>
    ''' <param name="p">Punto donde se hace la comparación</param>
    ''' <param name="r">Diferencial de calculo</param>
    ''' <returns>Retorna un valor lógico con el valor lógico del cálculo</returns>
    ''' <remarks></remarks>
    Public Shared Function CompareRange(ByVal p1 As System.Drawing.PointF, ByVal p As System.Drawing.PointF, ByVal r As Double) As Boolean
        If CompareRange(p1.X, p.X, r) AndAlso CompareRange(p1.Y, p.Y, r) Then Return True
        Return False
    End Function
    Public Shared Function CompareRange(ByVal z1 As ComplexUndefinied, ByVal z As ComplexUndefinied, ByVal r As Double) As Boolean
        If CompareRange(z1.Real, z.Real, r) AndAlso CompareRange(z1.Imaginary, z.Imaginary, r) Then Return True
        Return False
    End Function

    Public Shared Function IsEqual(ByVal z1 As ComplexPolar, ByVal z2 As ComplexPolar) As Boolean
        ' Exact comparison. The same point written with angles that differ by 2*Pi compares as
        ' unequal.
        If z1.Modulo = z2.Modulo Then
            If z1.Angulo = z2.Angulo Then
                Return True
            End If
            Return False
        End If
        Return False
    End Function
    Public Shared Function IsEqual(ByVal z1 As ComplexBinomical, ByVal z2 As ComplexBinomical) As Boolean
        If z1.Real = z2.Real Then
            If z1.Imaginario = z2.Imaginario Then
                Return True
            End If
            Return False
        End If
        Return False
    End Function
    Public Shared Function IsEqual(ByVal z1 As ComplexUndefinied, ByVal z2 As ComplexUndefinied) As Boolean
        Return (z1 = z2)
    End Function
    Public Shared Function IsNotEqual(ByVal z1 As ComplexUndefinied, ByVal z2 As ComplexUndefinied) As Boolean
        Return (z1 <> z2)
    End Function

    Public Shared Function IsModuleMajor(ByVal z1 As ComplexPolar, ByVal z2 As ComplexPolar) As Boolean
        Return (z1.Modulo > z2.Modulo)
    End Function
    Public Shared Function IsModuleMinus(ByVal z1 As ComplexPolar, ByVal z2 As ComplexPolar) As Boolean
        Return (z1.Modulo < z2.Modulo)
    End Function
    Public Shared Function IsModuleMinusOrEqual(ByVal z1 As ComplexPolar, ByVal z2 As ComplexPolar) As Boolean
        Return (z1.Modulo <= z2.Modulo)
    End Function
    Public Shared Function IsModuleMajorOrEqual(ByVal z1 As ComplexPolar, ByVal z2 As ComplexPolar) As Boolean
        Return (z1.Modulo >= z2.Modulo)
    End Function
#End Region

#Region "Combinatorio"


#Region "Campos privados para el calculo del contador"
    ''' <summary>
    ''' Highest index of the factorial table filled so far for this instance. Factorial reads and
    ''' advances it.
    ''' </summary>
    Private contadorFactorial As Integer
#End Region


    ''' <summary>
    ''' Función que obtiene el número combinatorio
    ''' mediante la siguiente formula:  n!/m!n-m!
    ''' </summary>
    ''' <param name="n">El número de elementos</param>
    ''' <param name="m">El número de objetos a elegir</param>
    ''' <returns>El valor del combinatorio n,m </returns>
    ''' <remarks>
    ''' Lo hace mediante el cálculo en Ln(n!) y el módulo estándard
    ''' en vez de utilizar una npi variable para 
    ''' guardar el resultado intermedio.
    ''' </remarks>
    Public Function Combinatory(ByVal n As Integer, ByVal m As Integer) As Double
        ' Binomial coefficient from logarithms of factorials. Requires 0 <= m <= n; otherwise
        ' vbFactLn receives a negative argument and shows a message box.
        Combinatory = 0.5 + Exp(vbFactLn(n) - vbFactLn(m) - vbFactLn(n - m))
        ' The 0.5 added before Int rounds to the nearest integer. For C(5,2), exp(ln 120 - ln 2 -
        ' ln 6) is about 10, plus 0.5 gives 10.5, and Int returns 10.
        Combinatory = Int(Combinatory)
    End Function

    ''' <summary>
    ''' Función que devuelve el valor de la función Gamma
    ''' </summary>
    ''' <param name="n">Número del que se quiere calcular el factorial</param>
    ''' <returns>Retorna un valor de Doble precisión que contiene el modulo
    ''' de la funcion Gamma</returns>
    ''' <remarks>No posee inversion de variable y su rango está entre 
    ''' 0 &lt; n &lt; 32586</remarks>
    Public Function GammaLn(ByVal n As Integer) As Double
        Dim ser As Double, cX As Double, tmp As Double, iFor As Integer
        ' Static in an instance method, so there is one array per instance. It is refilled on
        ' every call before use.
        Static cof(5) As Double ' 6 Elementos 0 a 5

        cof(0) = 76.1800917294715
        cof(1) = -86.5053203294168
        cof(2) = 24.0140982408309
        cof(3) = -1.23173957245015
        cof(4) = 0.00120865097386618
        cof(5) = -0.000005395239384953
        ' n is Integer, so only integral arguments reach the series. The later division by n needs
        ' n > 0.
        cX = n : tmp = n
        tmp = tmp + 5.5
        tmp = tmp - ((cX + 0.5) * System.Math.Log(tmp))
        ser = 1.00000000019001
        For iFor = 0 To 5
            cX = cX + 1
            ser = ser + (cof(iFor) / cX)
        Next
        GammaLn = -tmp + System.Math.Log(2.506628274631 * ser / n)
    End Function

    ''' <summary>
    ''' Función que devuelve el valor del factorial de un
    ''' número mediante el cálculo en la funccion LnGamma
    ''' </summary>
    ''' <param name="n">Número del que se quiere calcular el factorial</param>
    ''' <returns>Retorna un valor de Doble precisión que contiene el modulo
    ''' del factorial</returns>
    ''' <remarks>No posee inversion de variable, y cachea los primeros 
    ''' 101 resultados</remarks>
    Public Function vbFactLn(ByVal n As Integer) As Double

        ' Per-instance cache for n from 2 to 100. ln(n!) is positive for n >= 2, so a stored 0
        ' always means the entry has not been computed yet.
        Static chache_vbFactLn(101) As Double ' 102 Elementos del 0 al 101

        ' Shows a modal message box and then returns 0.
        If n < 0 Then
            MsgBox("Negative Factorial in Routine vbFactLn", MsgBoxStyle.Critical, "Error")
        ElseIf n <= 1 Then
            vbFactLn = 0
        ElseIf n <= 100 Then ' En el cache
            If chache_vbFactLn(n) Then
                vbFactLn = chache_vbFactLn(n)
            Else
                chache_vbFactLn(n) = GammaLn(n + 1)
                vbFactLn = chache_vbFactLn(n)
            End If
        Else
            ' Above 100 every call recomputes without caching.
            vbFactLn = GammaLn(n + 1)
        End If
    End Function

    ''' <summary>
    ''' Función que devuelve el valor del factorial de un
    ''' número mediante una tabla en donde se guardan los primeros
    ''' factoriales
    ''' </summary>
    ''' <param name="n">Número del que se quiere calcular el factorial</param>
    ''' <returns>Retorna un valor de Doble precisión que contiene el modulo
    ''' del factorial</returns>
    ''' <remarks>No posee inversion de variable y su rango está entre 
    ''' 0 &lt;= n &lt;= 32 . </remarks>
    Public Function Factorial(ByVal n As Integer) As Double
        ' Static per instance. Starts with 0! to 4! and grows to 33 entries (0 to 32) on the first
        ' call with n >= 0.
        Static factTable() As Double = {1.0R, 1.0R, 2.0R, 6.0R, 24.0R}

        If n < 0 Then
            MsgBox("Error", MsgBoxStyle.Critical)
        Else
            ' Above 32 the function returns 1.0 instead of a factorial. Below 0 it shows a message
            ' box and returns 0.
            If n > 32 Then
                Factorial = 1.0
                Exit Function
            End If
            If factTable.Length <= 32 Then ReDim Preserve factTable(32)
            ' Fills only the entries between the last computed index and n. Because the counter
            ' starts at 0, entries 1 to 4 are recomputed once with the same values.
            While contadorFactorial < n
                contadorFactorial = contadorFactorial + 1
                factTable(contadorFactorial) = factTable(contadorFactorial - 1) * contadorFactorial
            End While
            Factorial = factTable(n)
        End If
    End Function
#End Region

#Region "Funciones Predefinidas"

#Region "Reales"
    Public Shared Function ComplexEsc(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        ' Unit step on the real part: 1 for Real >= 0, otherwise 0. The imaginary part is left at
        ' its default.
        If Z1.Real >= 0 Then ComplexEsc.Real = 1 Else ComplexEsc.Real = 0
    End Function

    Public Shared Function ComplexEsc(ByVal Z1 As ComplexPolar) As ComplexPolar
        Dim locComplPolar As ComplexPolar, cAux As ComplexPolar
        ' Angles within plus or minus Pi/2, the right half-plane, give modulus 1.
        If Z1.Angulo <= BVMathFunctions.PiSobre2 And Z1.Angulo >= -BVMathFunctions.PiSobre2 Then
            locComplPolar.Modulo = 1
        ElseIf Z1.Angulo <= PI And Z1.Angulo >= -PI Then
            locComplPolar.Modulo = 0
        Else
            cAux.Angulo = BVMathFunctions.ShrinkAngle(Z1.Angulo, False)
            cAux.Modulo = Z1.Modulo
            locComplPolar = ComplexEsc(cAux)
        End If
        ComplexEsc = locComplPolar
    End Function

    Public Shared Function ComplexRamp(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        If Z1.Real >= 0 Then ComplexRamp.Real = Z1.Real Else ComplexRamp.Real = 0
    End Function

    Public Shared Function ComplexPulse(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        ' Pulse of height 1 on [0, 1): Real = 1 returns 0.
        If Z1.Real >= 0 And Z1.Real < 1 Then ComplexPulse.Real = 1 Else ComplexPulse.Real = 0
    End Function
    ' "Función " Senc " (Numérica)
    Public Shared Function Sinc(ByVal x As Double) As Double
        ' A nonzero Double converts to True. At x = 0 the limit value 1 is returned instead of
        ' 0/0.
        If x Then Sinc = System.Math.Sin(x) / x Else Sinc = 1
    End Function
#End Region
#Region "COMPLEJOS"
    Public Shared Function Sin(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        ' A purely real argument skips Cosh and Sinh.
        If Z1.Imaginary = 0 Then
            Sin.Real = System.Math.Sin(Z1.Real)
            Sin.Imaginary = 0
        Else
            ' sin(x + iy) = sin x cosh y + i cos x sinh y.
            Sin.Real = System.Math.Sin(Z1.Real) * System.Math.Cosh(Z1.Imaginary)
            Sin.Imaginary = System.Math.Cos(Z1.Real) * System.Math.Sinh(Z1.Imaginary)
        End If
    End Function

    '"Función " Cos " (Compleja)
    Public Shared Function Cos(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        If Z1.Imaginary = 0 Then
            Cos.Real = System.Math.Cos(Z1.Real)
            Cos.Imaginary = 0
        Else
            ' cos(x + iy) = cos x cosh y - i sin x sinh y.
            Cos.Real = System.Math.Cos(Z1.Real) * System.Math.Cosh(Z1.Imaginary)
            Cos.Imaginary = -System.Math.Sin(Z1.Real) * System.Math.Sinh(Z1.Imaginary)
        End If
    End Function


    '"Función " Tan " (Compleja)
    Public Shared Function Tan(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        Dim locActiveComplej As ComplexUndefinied
        Dim ComplParcial1 As ComplexUndefinied
        Dim ComplParcial2 As ComplexUndefinied
        If Z1.Imaginary = 0 Then
            ComplParcial2.Real = System.Math.Cos(Z1.Real)

            ' Only an exact zero is caught; the result is intOverflow. Tan does not change
            ' PointResult on either overflow path.
            If ComplParcial2.Real = 0 Then
                ' División por cero

                locActiveComplej.Real = BVMathFunctions.intOverflow
                locActiveComplej.Imaginary = 0
            Else
                ComplParcial1.Real = System.Math.Sin(Z1.Real)
                locActiveComplej.Real = ComplParcial1.Real / ComplParcial2.Real
            End If
            locActiveComplej.Imaginary = 0

        Else

            ' Obtiene un complejo denominador

            ComplParcial2 = Cos(Z1)
            If ComplParcial2.Real = 0 And ComplParcial2.Imaginary = 0 Then
                locActiveComplej.Real = BVMathFunctions.intOverflow
                locActiveComplej.Imaginary = BVMathFunctions.intOverflow
            Else

                ComplParcial1 = Sin(Z1)

                ' Division returns intOverflow in its Module and Angle when the denominator is
                ' zero.
                locActiveComplej = CYSANEX.Math.BVMathFunctions.Division(ComplParcial1, ComplParcial2)

            End If

        End If
        Tan = locActiveComplej
    End Function

    Public Shared Function ComplexCosec(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        Dim ComplParcial2 As ComplexUndefinied
        Dim local As ComplexUndefinied
        If Z1.Imaginary = 0 Then
            ComplParcial2.Real = System.Math.Sin(Z1.Real)

            ' Unlike Tan, this sets PointResult to pOverflow when the sine is exactly zero.
            If ComplParcial2.Real = 0 Then
                ' División por cero
                local.Real = BVMathFunctions.intOverflow
                local.Imaginary = 0
                PointResult = PointDescriptor.pOverflow
            Else
                local.Real = 1 / ComplParcial2.Real
            End If
            local.Imaginary = 0
        Else

            '  Obtiene un complejo denominador
            ComplParcial2 = Sin(Z1)
            If ComplParcial2.Real = 0 And ComplParcial2.Imaginary = 0 Then
                ' División por cero
                local.Real = BVMathFunctions.intOverflow
                local.Imaginary = BVMathFunctions.intOverflow
                BVMathFunctions.PointResult = PointDescriptor.pOverflow
            Else

                local = CYSANEX.Math.BVMathFunctions.Inverse(ComplParcial2)

            End If

        End If
        Return local
    End Function

    Public Shared Function ComplexSec(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        Dim ComplParcial2 As ComplexUndefinied
        Dim ComplLocal As ComplexUndefinied
        If Z1.Imaginary = 0 Then
            ComplParcial2.Real = System.Math.Cos(Z1.Real)

            If ComplParcial2.Real = 0 Then

                '  División por cero

                ComplLocal.Real = BVMathFunctions.intOverflow
                ComplLocal.Imaginary = 0
                BVMathFunctions.PointResult = PointDescriptor.pOverflow
            Else
                ComplLocal.Real = 1 / ComplParcial2.Real
            End If
            ComplLocal.Imaginary = 0
        Else

            '  Obtiene un complejo denominador

            ComplParcial2 = Cos(Z1)
            If ComplParcial2.Real = 0 And ComplParcial2.Imaginary = 0 Then

                '  División por cero

                ComplLocal.Real = BVMathFunctions.intOverflow
                ComplLocal.Imaginary = BVMathFunctions.intOverflow
                BVMathFunctions.PointResult = PointDescriptor.pOverflow
            Else

                ComplLocal = CYSANEX.Math.BVMathFunctions.Inverse(ComplParcial2)

            End If

        End If
        Return ComplLocal
    End Function

    ' "Función " Cot " (Compleja)
    Public Shared Function ComplexCoTan(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        Dim locIntermed As ComplexUndefinied
        Dim locComplParcial1 As ComplexUndefinied
        Dim locComplParcial2 As ComplexUndefinied
        If Z1.Imaginary = 0 Then
            locComplParcial2.Real = System.Math.Sin(Z1.Real)

            If locComplParcial2.Real = 0 Then

                ' División por cero

                locIntermed.Real = BVMathFunctions.intOverflow
                locIntermed.Imaginary = 0
                BVMathFunctions.PointResult = PointDescriptor.pOverflow
            Else
                locComplParcial1.Real = System.Math.Cos(Z1.Real)
                locIntermed.Real = locComplParcial1.Real / _
                        locComplParcial2.Real
            End If
            locIntermed.Imaginary = 0
        Else

            '  Obtiene un complejo denominador

            locComplParcial2 = Sin(Z1)
            If locComplParcial2.Real = 0 And locComplParcial2.Imaginary = 0 Then

                '  División por cero

                locIntermed.Real = BVMathFunctions.intOverflow
                locIntermed.Imaginary = BVMathFunctions.intOverflow
                BVMathFunctions.PointResult = PointDescriptor.pOverflow
            Else
                locComplParcial1 = Cos(Z1)
                locIntermed = CYSANEX.Math.BVMathFunctions.Division(locComplParcial1, locComplParcial2)

            End If

        End If
        Return locIntermed
    End Function
    ' "Función " Tanh " (Compleja)
    Public Shared Function Tanh(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        If Z1.Imaginary = 0 Then
            Tanh.Real = System.Math.Sinh(Z1.Real) / System.Math.Cosh(Z1.Real)
        Else
            Tanh = CYSANEX.Math.BVMathFunctions.Division(CYSANEX.Math.BVMathFunctions.Sinh(Z1), CYSANEX.Math.BVMathFunctions.Cosh(Z1))
        End If
    End Function
    ' "Función " Senh " (Compleja)
    Public Shared Function Sinh(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        If Z1.Imaginary = 0 Then
            Sinh.Real = System.Math.Sinh(Z1.Real)
            Sinh.Imaginary = 0
        Else
            Sinh.Real = System.Math.Cos(Z1.Imaginary) * System.Math.Sinh(Z1.Real)
            ' -Sin(-y) equals sin y, giving sinh(x + iy) = sinh x cos y + i cosh x sin y.
            Sinh.Imaginary = -System.Math.Sin(-Z1.Imaginary) * System.Math.Cosh(Z1.Real)
        End If
    End Function

    ' "Función " Senc " (Compleja)
    Public Shared Function Sinc(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        Dim locRexto As Double
        Dim lngSenh_k As Double
        Dim lngRexto As Double

        ' Nonzero parts convert to True, which selects one of four cases: general, real axis,
        ' imaginary axis, origin.
        If Z1.Real Then
            If Z1.Imaginary Then
                lngSenh_k = System.Math.Sinh(Z1.Imaginary) * System.Math.Cos(Z1.Real)
                lngRexto = System.Math.Sin(Z1.Real) * System.Math.Cosh(Z1.Imaginary)
                ' |z|^2, which is nonzero here because both parts are nonzero.
                locRexto = System.Math.Pow(Z1.Real, 2) + System.Math.Pow(Z1.Imaginary, 2)
                ' sin z / z computed as sin z times conj(z) / |z|^2.
                Sinc.Real = (Z1.Real * lngRexto + Z1.Imaginary * lngSenh_k) / locRexto
                Sinc.Imaginary = (Z1.Real * lngSenh_k - Z1.Imaginary * lngRexto) / locRexto
            Else
                Sinc.Real = System.Math.Sin(Z1.Real) / Z1.Real
                Sinc.Imaginary = 0
            End If
        Else
            If Z1.Imaginary Then
                ' On the imaginary axis, sin(iy) / (iy) = sinh y / y, a real number.
                Sinc.Real = System.Math.Sinh(Z1.Imaginary) / Z1.Imaginary
                Sinc.Imaginary = 0
            Else
                Sinc.Real = 1
                Sinc.Imaginary = 0
            End If
        End If
    End Function

    ' "Función " Cosh " (Compleja)
    Public Shared Function Cosh(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        If Z1.Imaginary = 0 Then
            Cosh.Real = System.Math.Cosh(Z1.Real)
            Cosh.Imaginary = 0
        Else
            ' cosh(x + iy) = cosh x cos y + i sinh x sin y.
            Cosh.Real = System.Math.Cos(Z1.Imaginary) * System.Math.Cosh(Z1.Real)
            Cosh.Imaginary = System.Math.Sin(Z1.Imaginary) * System.Math.Sinh(Z1.Real)
        End If
    End Function
    ' "Funcion " Exp(x+iy) = EXP(x) * (COS(y)+ i SIN(y)) 
    ' "Función" Pot (Compleja)
    Public Shared Function Power(ByVal Z1 As ComplexUndefinied, _
                                 ByVal Z2 As ComplexUndefinied) As _
                                  ComplexUndefinied
        Dim ComplParcial1 As ComplexPolar, Local1ComplD As ComplexUndefinied
        Dim sValue As Double, lXRate1 As Double, lAngle As Double
        ' z1^z2 is computed as exp(z2 * ln z1). Purely real operands use the shortcut branches
        ' first.
        If Z1.Imaginary = 0 Then
            If Z1.Real = 0 Then
                If Z2.Imaginary = 0 Then
                    ' 0^0 returns 1 and sets PointResult to pZeroExpZero. A zero base with any
                    ' other exponent returns 0.
                    If Z2.Real = 0 Then
                        '  Base real cero y exponente real 0
                        Local1ComplD.Real = 1
                        Local1ComplD.Imaginary = 0
                        BVMathFunctions.PointResult = PointDescriptor.pZeroExpZero
                    Else
                        '  Base real cero y exponente real

                        Local1ComplD.Real = 0
                        Local1ComplD.Imaginary = 0
                    End If
                Else
                    '  Base real cero y exponente complejo

                    Local1ComplD.Real = 0
                    Local1ComplD.Imaginary = 0
                End If
            Else
                ' A real base with a real exponent goes through Math.Pow, a negative base only with a
                ' whole exponent: with any other it takes the exp(z2 * ln z1) branch, a complex root.
                If Z2.Imaginary = 0 And (Z1.Real > 0 Or Z2.Real = Int(Z2.Real)) Then
                    If Z2.Real = 0 Then
                        '  Base real y exponente real cero

                        Local1ComplD.Real = 1
                        Local1ComplD.Imaginary = 0
                    Else
                        '  Base real y exponente real

                        Local1ComplD.Real = System.Math.Pow(Z1.Real, Z2.Real)
                        Local1ComplD.Imaginary = 0
                    End If
                Else
                    '  Base real y exponente complejo

                    If Z2.Imaginary = 0 And Z2.Real = 0 Then
                        Local1ComplD.Real = 1
                        Local1ComplD.Imaginary = 1
                    Else

                        '   Base real y exponente complejo

                        lXRate1 = 0.5 * System.Math.Log(System.Math.Pow(Z1.Real, 2) + _
                                                    System.Math.Pow(Z1.Imaginary, 2))
                        ' Phase in [0, 2*Pi), the same convention used by Ln.
                        lAngle = BVMathFunctions.Angle(Z1, True)

                        ' Real part of z2 * ln z1, which is the logarithm of the result's modulus:
                        ' c*ln r - d*theta for z2 = c + id.
                        sValue = Z2.Real * lXRate1 - Z2.Imaginary * lAngle

                        ' exp(80) is about 5.5e34, already above intOverflow, so larger exponents
                        ' are flagged instead of being evaluated.
                        If sValue > 80 Then
                            Local1ComplD.Real = BVMathFunctions.intOverflow
                            Local1ComplD.Imaginary = BVMathFunctions.intOverflow
                            BVMathFunctions.PointResult = PointDescriptor.pOverflow
                        Else
                            ComplParcial1.Modulo = System.Math.Exp(sValue)
                            ' Imaginary part of z2 * ln z1, which becomes the result's angle: d*ln
                            ' r + c*theta.
                            ComplParcial1.Angulo = Z2.Imaginary * lXRate1 + Z2.Real * lAngle
                            Local1ComplD.Polar = ComplParcial1
                        End If
                    End If
                End If
            End If
        Else

            ' Base compleja

            If Z2.Imaginary = 0 And Z2.Real = 0 Then
                Local1ComplD.Real = 1
                Local1ComplD.Imaginary = 0
            Else
                ' Same exp(z2 * ln z1) path as the real-base case, with the same cap at 80.
                lXRate1 = 0.5 * System.Math.Log(System.Math.Pow(Z1.Real, 2) + _
                                            System.Math.Pow(Z1.Imaginary, 2))
                lAngle = BVMathFunctions.Angle(Z1, True)

                sValue = Z2.Real * lXRate1 - Z2.Imaginary * lAngle

                If sValue > 80 Then
                    Local1ComplD.Real = BVMathFunctions.intOverflow
                    Local1ComplD.Imaginary = BVMathFunctions.intOverflow
                    BVMathFunctions.PointResult = PointDescriptor.pOverflow
                Else
                    ComplParcial1.Modulo = System.Math.Exp(sValue)
                    ComplParcial1.Angulo = Z2.Imaginary * lXRate1 + Z2.Real * lAngle
                    Local1ComplD.Polar = ComplParcial1
                End If
            End If
        End If
        Power = Local1ComplD
    End Function
    ' "Función " Potencia " = z1 ^ z2 pero con z2="e^1" ==> Exp(z1)
    Public Function Power(ByVal Z As ComplexUndefinied) As ComplexUndefinied
        ' Asigna la función exponencial a un complejo.
        Dim ComplParcial1 As ComplexPolar, Local1ComplD As ComplexUndefinied
        Dim sValue As Double, lXRate1 As Double, lAngle As Double, Z2 As ComplexUndefinied
        ' The exponent is fixed at the real number e. A real nonzero Z takes the Math.Pow(Z.Real,
        ' e) branch, Z = 0 returns 0, and a complex Z takes the polar branch.
        Z2 = New ComplexUndefinied(CYSANEX.Math.BVMathFunctions.Neper, 0)
        If Z.Imaginary = 0 Then
            If Z.Real = 0 Then

                If Z2.Imaginary = 0 Then
                    If Z2.Real = 0 Then
                        '  Base real cero y exponente real 0
                        Local1ComplD.Real = 1
                        Local1ComplD.Imaginary = 1
                        BVMathFunctions.PointResult = PointDescriptor.pZeroExpZero
                    Else
                        '  Base real cero y exponente real

                        Local1ComplD.Real = 0
                        Local1ComplD.Imaginary = 0
                    End If
                Else
                    '  Base real cero y exponente complejo

                    Local1ComplD.Real = 0
                    Local1ComplD.Imaginary = 0
                End If


            Else

                If Z2.Imaginary = 0 Then
                    If Z2.Real = 0 Then
                        '  Base real y exponente real cero
                        Local1ComplD.Real = 1
                        Local1ComplD.Imaginary = 1
                    Else

                        '  Base real y exponente real
                        Local1ComplD.Real = System.Math.Pow(Z.Real, Z2.Real)
                        Local1ComplD.Imaginary = 0
                    End If
                Else

                    '  Base real y exponente complejo

                    If Z2.Imaginary = 0 And Z2.Real = 0 Then
                        Local1ComplD.Real = 1
                        Local1ComplD.Imaginary = 1
                    Else

                        '   Base real y exponente complejo

                        lXRate1 = 0.5 * System.Math.Log(System.Math.Pow(Z.Real, 2) + _
                        System.Math.Pow(Z.Imaginary, 2))


                        ' Obtiene la fase del complejo
                        lAngle = BVMathFunctions.Angle(Z, True)

                        sValue = Z2.Real * lXRate1 - Z2.Imaginary * lAngle

                        If sValue > 80 Then
                            Local1ComplD.Real = BVMathFunctions.intOverflow
                            Local1ComplD.Imaginary = BVMathFunctions.intOverflow
                            BVMathFunctions.PointResult = PointDescriptor.pOverflow
                        Else
                            ComplParcial1.Modulo = System.Math.Exp(sValue)
                            ComplParcial1.Angulo = Z2.Imaginary * lXRate1 + Z2.Real * lAngle
                            Local1ComplD.Polar = ComplParcial1
                        End If
                    End If
                End If
            End If
        Else

            ' Base compleja

            If Z2.Imaginary = 0 And Z2.Real = 0 Then
                Local1ComplD.Real = 1
                Local1ComplD.Imaginary = 1
            Else
                lXRate1 = 0.5 * System.Math.Log(System.Math.Pow(Z.Real, 2) + System.Math.Pow(Z.Imaginary, 2))
                lAngle = Angle(Z, True)
                sValue = Z2.Real * lXRate1 - Z2.Imaginary * lAngle
                If sValue > 80 Then
                    Local1ComplD.Real = BVMathFunctions.intOverflow
                    Local1ComplD.Imaginary = BVMathFunctions.intOverflow
                    BVMathFunctions.PointResult = PointDescriptor.pOverflow
                Else
                    ComplParcial1.Modulo = System.Math.Exp(sValue)
                    ComplParcial1.Angulo = Z2.Imaginary * lXRate1 + Z2.Real * lAngle
                    Local1ComplD.Polar = ComplParcial1
                End If
            End If
        End If
        Power = Local1ComplD
    End Function

    ' "Función " Log " natural (Compleja)
    Public Shared Function Ln(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        ' Both parts at or below 1e-30 count as zero. The real part then becomes -intOverflow and
        ' PointResult is flagged.
        If System.Math.Abs(Z1.Real) > intInfinitecimal Or System.Math.Abs(Z1.Imaginary) > intInfinitecimal Then
            Ln.Real = 0.5 * System.Math.Log(System.Math.Pow(Z1.Real, 2) + System.Math.Pow(Z1.Imaginary, 2))
            ' Imaginary part in [0, 2*Pi), not in (-Pi, Pi].
            Ln.Imaginary = Angle(Z1, True)
        Else
            Ln.Real = -BVMathFunctions.intOverflow
            PointResult = PointDescriptor.pOverflow
        End If
    End Function
    ' "Función " Log " natural (Complejo polar)
    Public Shared Function Ln(ByVal Z1 As ComplexPolar) As ComplexUndefinied
        If Z1.Modulo > 0 Then
            Ln.Real = System.Math.Log(Z1.Modulo)
        Else
            Ln.Real = -BVMathFunctions.intOverflow
            PointResult = PointDescriptor.pOverflow
        End If
        ' The polar angle is copied through unchanged, without normalisation.
        Ln.Imaginary = Z1.Angulo
    End Function

    ' "Función " Log " decimal (Compleja)
    Public Shared Function Log(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        If Not (Z1.Real = 0 And Z1.Imaginary = 0) Then
            ' Base-10 real part: 0.5 * ln(|z|^2) / ln 10. For z = 100 this gives 2.
            Log.Real = 0.5 * System.Math.Log(System.Math.Pow(Z1.Real, 2) + System.Math.Pow(Z1.Imaginary, 2)) / cteLn10
        Else
            Log.Real = -BVMathFunctions.intOverflow
            BVMathFunctions.PointResult = PointDescriptor.pOverflow
        End If
        Log.Imaginary = Angle(Z1, True) / cteLn10
    End Function

    ' "Función " Log " decimal (Complejo Polar)
    Public Shared Function Log(ByVal Z1 As ComplexPolar) As ComplexUndefinied
        If Z1.Modulo > 0 Then
            Log.Real = System.Math.Log(Z1.Modulo) / cteLn10
        Else
            Log.Real = -BVMathFunctions.intOverflow
            BVMathFunctions.PointResult = PointDescriptor.pOverflow
        End If
        Log.Imaginary = Z1.Angulo / cteLn10
    End Function
    '⇒ ArcTan(z) 
    ' (i/2)*[(Ln (1-i*z) + (Ln(1/(i*z+1))]
    ' (i/2)*[(Ln (1-i*z) – (Ln(i*z+1))]
    ' i*Ln((1-i*z)/(1+i*z)
    Public Shared Function ArcTan(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        Dim local As ComplexUndefinied, LocCambio As ComplexUndefinied, LocCambio2 As ComplexUndefinied
        LocCambio.Real = 1 - Z1.Imaginary
        LocCambio.Imaginary = Z1.Real
        LocCambio2.Real = 1 + Z1.Imaginary
        LocCambio2.Imaginary = -Z1.Real
        LocCambio2 = Division(LocCambio, LocCambio2)
        LocCambio2 = Ln(LocCambio2)
        ' Ln's phase is in [0, 2*Pi); the principal one in (-Pi, Pi] keeps the result in (-Pi/2, Pi/2].
        LocCambio2.Imaginary = ShrinkAngle(LocCambio2.Imaginary, False)
        LocCambio.Real = 0
        LocCambio.Imaginary = -0.5
        local = Product(LocCambio2, LocCambio)
        Return local
    End Function

    '⇒ ArcTanh(z)  
    ' Ln( (a+z)/(a-z) )/2
    ' Ln( z-1/z+1 )/2
    ' Ln( 1+z/1-z )/2
    Public Shared Function ArcTanh(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        Dim local As ComplexUndefinied, LocCambio As ComplexUndefinied, LocCambio2 As ComplexUndefinied
        ' artanh z = 0.5 * ln((1 + z) / (1 - z)).
        LocCambio.Real = 1 + Z1.Real
        LocCambio.Imaginary = Z1.Imaginary
        LocCambio2.Real = 1 - Z1.Real
        LocCambio2.Imaginary = -Z1.Imaginary
        ' At z = 1 the denominator is zero, and the intOverflow result of Division passes on into
        ' Ln.
        LocCambio2 = CYSANEX.Math.BVMathFunctions.Division(LocCambio, LocCambio2)
        LocCambio2 = CYSANEX.Math.BVMathFunctions.Ln(LocCambio2)
        LocCambio.Real = 0.5
        LocCambio.Imaginary = 0
        local = CYSANEX.Math.BVMathFunctions.Product(LocCambio2, LocCambio)
        Return local
    End Function
#End Region

#End Region

#Region "Operaciones"
#Region "Complejos"
    Public Shared Function Add(ByVal Z1 As ComplexUndefinied, _
                                  ByVal Z2 As ComplexUndefinied) As _
                                   ComplexUndefinied
        'Suma
        Add.Real = Z1.Real + Z2.Real
        Add.Imaginary = Z1.Imaginary + Z2.Imaginary

    End Function

    Public Shared Function [Sub](ByVal Z1 As ComplexUndefinied, _
                                           ByVal Z2 As ComplexUndefinied) As ComplexUndefinied

        [Sub].Real = Z1.Real - Z2.Real
        [Sub].Imaginary = Z1.Imaginary - Z2.Imaginary

    End Function
    Public Shared Function Product(ByVal Z1 As ComplexUndefinied, _
                                           ByVal Z2 As ComplexUndefinied) As _
                                                ComplexUndefinied
        Product.Real = Z1.Real * Z2.Real - Z1.Imaginary * Z2.Imaginary
        Product.Imaginary = Z1.Imaginary * Z2.Real + Z1.Real * Z2.Imaginary

    End Function

    Public Shared Function Division(ByVal Z1 As ComplexUndefinied, _
                              ByVal Z2 As ComplexUndefinied) As _
                                 ComplexUndefinied
        Dim ComPolar2 As ComplexPolar
        ' Any nonzero modulus converts to True. Division is done in polar form: the moduli are
        ' divided and the angles subtracted.
        If Z2.Module Then

            ' For (2i) / (1 + i): modulus 2 / sqrt(2) = sqrt(2), angle Pi/2 - Pi/4 = Pi/4, so the
            ' result is 1 + i.
            ComPolar2 = New ComplexPolar(Z1.Module / Z2.Module, Z1.Polar.Angulo - Z2.Polar.Angulo)

            Division.Polar = ComPolar2


        Else
            ' A zero divisor sets intOverflow in the result's Module and Angle and does not touch
            ' PointResult.
            Division.Module = CYSANEX.Math.BVMathFunctions.intOverflow
            Division.Angle = CYSANEX.Math.BVMathFunctions.intOverflow
        End If
    End Function

    Public Shared Function Sqr(ByVal Z1 As ComplexUndefinied) As _
                             ComplexUndefinied
        ' Square root of the modulus and half of the angle. With Angle = Pi, -4 gives 2i.
        Sqr.Module = System.Math.Sqrt(Z1.Module)
        Sqr.Angle = Z1.Polar.Angulo / 2
    End Function
    ' En la propiedad Fase de Complejo
    Public Shared Function Angle(ByVal SValue As ComplexUndefinied) As _
                                                    ComplexUndefinied
        Dim a As Double, local As ComplexUndefinied = New ComplexUndefinied

        ' The phase is returned in the Real part of the result. A zero real part gives Pi/2 before
        ' the quadrant step, so the origin yields Pi/2.
        If SValue.Real Then
            a = System.Math.Atan(System.Math.Abs(SValue.Imaginary / SValue.Real))
        Else
            a = BVMathFunctions.PiSobre2 '1.5708 ' +- Pi/2 radianes
        End If
        ' Quadrant mapping into [0, 2*Pi). For (1, -1): a = Pi/4, so the result is 2*Pi - Pi/4.
        If SValue.Real >= 0 And SValue.Imaginary >= 0 Then

            local.Real = a

        ElseIf SValue.Real < 0 And SValue.Imaginary >= 0 Then

            local.Real = PI - a

        ElseIf SValue.Real >= 0 And _
                SValue.Imaginary < 0 Then

            local.Real = BVMathFunctions.Pi2 - a

        ElseIf SValue.Real < 0 And SValue.Imaginary < 0 Then

            local.Real = a + PI
        End If
        Return local
    End Function


    ' Función " Conjugado " de un Complejo
    Public Shared Function Conjugate(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied


        Z1.Imaginary = -Z1.Imaginary
        Conjugate = Z1

    End Function
    ' Función " Não Complejo " o Complejo opuesto
    Public Shared Function [Not](ByVal Z1 As ComplexUndefinied) As ComplexUndefinied


        Z1.Real = -Z1.Real
        Z1.Imaginary = -Z1.Imaginary
        [Not] = Z1

    End Function
    ' Función " Inversa Video " de un Complejo
    Public Shared Function Inverse(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        Dim XRateIntermed As Double
        Dim local As ComplexUndefinied
        ' 1/z = conj(z) / |z|^2. For 1 + i: 0.5 - 0.5i.
        XRateIntermed = System.Math.Pow(Z1.Real, 2) + System.Math.Pow(Z1.Imaginary, 2)
        ' A nonzero Double converts to True. Zero returns intOverflow in both parts and sets
        ' pOverflow.
        If XRateIntermed Then


            local.Real = Z1.Real / XRateIntermed
            local.Imaginary = -Z1.Imaginary / XRateIntermed
        Else
            local.Real = CYSANEX.Math.BVMathFunctions.intOverflow
            local.Imaginary = CYSANEX.Math.BVMathFunctions.intOverflow
            PointResult = PointDescriptor.pOverflow
        End If
        Return local
    End Function

    Public Shared Function Real(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        Real.Real = Z1.Module * System.Math.Cos(Z1.Polar.Angulo)
        Real.Imaginary = 0
    End Function

    '  Pasa una componete polar a binomica,
    '  Real y Imaginaria respectivamente
    ' Función " Real " de un Complejo polar
    Public Shared Function Real(ByVal Modulo As Double, ByVal Angulo As Double) As Double
        Real = Modulo * System.Math.Cos(Angulo)
    End Function

    ' Función " Imaginaria " de un Complejo polar
    Public Shared Function Imaginary(ByVal Modulo As Double, ByVal Angulo As Double) As Double
        Imaginary = Modulo * System.Math.Sin(Angulo)
    End Function

    ' Función " Imaginaria " de un Complejo
    Public Shared Function Imaginary(ByVal Z As ComplexUndefinied) As ComplexUndefinied

        Imaginary.Imaginary = Z.Imaginary

    End Function


    ' Función " Módulo " de un Complejo
    Public Shared Function ComplexModule(ByVal Real As Double, ByVal Imaginario As Double) As Double
        If Real = 0 Then
            ComplexModule = System.Math.Abs(Imaginario)
        Else

            If Imaginario = 0 Then
                ComplexModule = System.Math.Abs(Real)
            Else
                ' |a| * sqrt(1 + (b/a)^2) equals sqrt(a^2 + b^2) and avoids squaring the larger
                ' part. For (3, 4): 4 * sqrt(1 + 0.5625) = 5.
                If Real > Imaginario Then
                    ComplexModule = System.Math.Abs(Real) * System.Math.Sqrt(1 + ((Imaginario / Real) ^ 2))
                Else
                    ComplexModule = System.Math.Abs(Imaginario) * System.Math.Sqrt(1 + ((Real / Imaginario) ^ 2))
                End If
            End If
        End If
    End Function
    ' Función " Módulo " de un Complejo
    Public Shared Function ComplexModule(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
        ComplexModule.Real = [Module](Z1)

    End Function

    Public Shared Function BinomicToPolar(ByVal Z1 As ComplexBinomical) As ComplexPolar
        BinomicToPolar.Modulo = [Module](Z1)
        BinomicToPolar.Angulo = Angle(Z1.Real, Z1.Imaginario, True)
    End Function

    Public Shared Function BinomicToPolar(ByVal real As Double, ByVal imaginario As Double) As ComplexPolar
        BinomicToPolar.Modulo = ComplexModule(real, imaginario)
        BinomicToPolar.Angulo = Angle(real, imaginario, True)
    End Function

    Public Shared Function PolarToBinomic(ByVal Z1 As ComplexPolar) As ComplexBinomical
        PolarToBinomic.Real = Z1.Modulo * System.Math.Cos(Z1.Angulo)
        PolarToBinomic.Imaginario = Z1.Modulo * System.Math.Sin(Z1.Angulo)
    End Function

    Public Shared Function PolarToBinomic(ByVal Modulo As Double, ByVal Angulo As Double) As ComplexBinomical
        PolarToBinomic.Real = Modulo * System.Math.Cos(Angulo)
        PolarToBinomic.Imaginario = Modulo * System.Math.Sin(Angulo)
    End Function

    Public Shared Function [Module](ByVal Real As Double, ByVal Imag As Double) As Double
        ' Pasa una componengte binomica a polar.
        ' devuelve el módule del complejo
        Return System.Math.Sqrt(System.Math.Pow(Real, 2) + System.Math.Pow(Imag, 2))
    End Function

    ' Función " Módulo " de un Complejo
    Public Shared Function [Module](ByVal Z1 As ComplexUndefinied) As Double
        ' Pasa una componengte binomica a polar.
        ' devuelve el módule del complejo

        If Z1.Real = 0 Then
            [Module] = System.Math.Abs(Z1.Imaginary)
        ElseIf Z1.Imaginary = 0 Then
            [Module] = System.Math.Abs(Z1.Real)
        Else
            If Z1.Real > Z1.Imaginary Then
                [Module] = System.Math.Abs(Z1.Real) * System.Math.Sqrt(1 + _
                    ((Z1.Imaginary / Z1.Real) ^ 2))
            Else
                [Module] = System.Math.Abs(Z1.Imaginary) * System.Math.Sqrt(1 + _
                    ((Z1.Real / Z1.Imaginary) ^ 2))
            End If
        End If

    End Function

    ' Función " Modulo " de un Complejo binomico
    Public Shared Function [Module](ByVal Z1 As ComplexBinomical) As Double
        ' Pasa una componengte binomica a polar.
        ' devuelve el módule del complejo

        If Z1.Real = 0 Then
            [Module] = System.Math.Abs(Z1.Imaginario)
        ElseIf Z1.Imaginario = 0 Then
            [Module] = System.Math.Abs(Z1.Real)
        Else
            If Z1.Real > Z1.Imaginario Then
                [Module] = System.Math.Abs(Z1.Real) * System.Math.Sqrt(1 + _
                    ((Z1.Imaginario / Z1.Real) ^ 2))
            Else
                [Module] = System.Math.Abs(Z1.Imaginario) * System.Math.Sqrt(1 + _
                    ((Z1.Real / Z1.Imaginario) ^ 2))
            End If
        End If

    End Function
    ' Función " Fase " de un Complejo
    Public Shared Function Angle(ByVal Real As Double, ByVal Imag As Double, _
            ByVal Bln360 As Boolean) As Double
        ' Define el ángulo polar entre -Pi a Pi radianes
        Dim rateA As Double

        ' The origin returns 0, sets BlnError to EUnknownError and sets PointResult to
        ' pAngleRZeroIZero.
        If Real <> 0 Then
            rateA = System.Math.Atan(System.Math.Abs(Imag / Real))
        Else
            If Imag <> 0 Then
                rateA = BVMathFunctions.PiSobre2
            Else
                rateA = 0
                BlnError = TypeOfError.EUnknownError
                PointResult = PointDescriptor.pAngleRZeroIZero
                Exit Function
            End If
        End If
        ' True gives [0, 2*Pi) and False gives (-Pi, Pi]. For (-1, -1): 5*Pi/4 with True, -3*Pi/4
        ' with False.
        If Bln360 Then
            'mando  el signo correcto
            If Real >= 0 And Imag >= 0 Then

                Angle = rateA
            ElseIf Real < 0 And Imag >= 0 Then
                Angle = PI - rateA
            ElseIf Real >= 0 And Imag < 0 Then
                Angle = BVMathFunctions.Pi2 - rateA
            ElseIf Real < 0 And Imag < 0 Then

                Angle = rateA + PI
            End If
        Else
            'mando  el signo correcto
            If Real >= 0 And Imag >= 0 Then

                Angle = rateA
            ElseIf Real < 0 And Imag >= 0 Then
                Angle = PI - rateA
            ElseIf Real >= 0 And Imag < 0 Then
                Angle = -rateA
            ElseIf Real < 0 And Imag < 0 Then
                Angle = rateA - PI
            End If
        End If

    End Function

    ' Función " Fase " de un Complejo
    Public Shared Function Angle(ByVal SValue As ComplexUndefinied, _
                ByVal Bln360 As Boolean) As Double
        Return Angle(SValue.Binomical, Bln360)
    End Function

    ' Función " Fase " de un Complejo
    Public Shared Function Angle(ByVal SValue As ComplexBinomical, _
            ByVal Bln360 As Boolean) As Double
        ' Define el ángulo polar entre -Pi a Pi radianes
        Dim rateA As Double

        ' Unlike the (Real, Imag) overload, the origin is not flagged here and gives Pi/2.
        If SValue.Real Then
            rateA = System.Math.Atan(System.Math.Abs(SValue.Imaginario / SValue.Real))
        Else
            rateA = BVMathFunctions.PiSobre2 '1.5708 ' +- Pi/2 radianes
        End If
        Dim local As Double
        If Bln360 Then
            If SValue.Real >= 0 And SValue.Imaginario >= 0 Then

                local = rateA

            ElseIf SValue.Real < 0 And SValue.Imaginario >= 0 Then

                local = PI - rateA

            ElseIf SValue.Real >= 0 And _
                    SValue.Imaginario < 0 Then

                local = BVMathFunctions.Pi2 - rateA

            ElseIf SValue.Real < 0 And SValue.Imaginario < 0 Then

                local = rateA + PI
            End If
        Else
            If SValue.Real >= 0 And SValue.Imaginario >= 0 Then

                local = rateA

            ElseIf SValue.Real < 0 And SValue.Imaginario >= 0 Then

                local = PI - rateA

            ElseIf SValue.Real >= 0 And _
                    SValue.Imaginario < 0 Then

                local = -rateA

            ElseIf SValue.Real < 0 And SValue.Imaginario < 0 Then

                local = rateA - PI
            End If
        End If
        Return local
    End Function
#End Region

#Region " Otras Funciones Matemáticas "
    Public Shared Function Degree2Rad(ByVal DegreeAngle As Double, ByVal BlnBetween360 As Boolean) As Double
        If BlnBetween360 Then

            ' With BlnBetween360, 370 degrees is first reduced to 10, giving about 0.1745 rad
            ' (Pi10).
            DegreeAngle = ShrinkAngleDegree(DegreeAngle, BlnBetween360)
        End If
        Degree2Rad = DegreeAngle * PI / 180.0
    End Function

    Public Shared Function Rad2Degree(ByVal RadAngle As Double, ByVal BlnBetween360 As Boolean) As Double
        If BlnBetween360 Then
            RadAngle = ShrinkAngle(RadAngle, BlnBetween360)
        End If
        Rad2Degree = RadAngle * 180 / PI
    End Function

    ' Limita el ángulo de la función entre cero y 360 grados, siendo
    ' el valor en grados, y pasándolo a valor positivo.
    Public Shared Function ShrinkAngleDegree(ByVal DegreeAngle As Double, ByVal BlnBetween360 As Boolean) As Double

        Dim nTemp As Integer, LocalAngle As Double

        ' Strictly greater than 360, so 360 itself is kept. 720 becomes 0.
        If System.Math.Abs(DegreeAngle) > 360 Then
            ' Fix truncates toward zero, so the sign is kept: -370 becomes -10, not 350. nTemp is
            ' Integer, so a quotient beyond Integer range raises OverflowException here.
            nTemp = Microsoft.VisualBasic.Fix(DegreeAngle / 360)

            LocalAngle = DegreeAngle - (nTemp * 360)
        Else
            LocalAngle = DegreeAngle
        End If

        If Not BlnBetween360 Then
            If LocalAngle > 360 / 2 Then
                LocalAngle = LocalAngle - 360
            ElseIf LocalAngle < -360 / 2 Then
                LocalAngle = LocalAngle + 360
            End If
        End If
        Return LocalAngle
    End Function

    ' Limita el ángulo recibido para estar comprendido entre cero y
    ' 2*pi, siendo el valor en radianes, convirtiéndolo a
    ' positivo.
    Public Shared Function ShrinkAngle(ByVal RadAngle As Double, ByVal BlnBetween360 As Boolean) As Double

        Dim nTemp As Integer, LocalAngle As Double

        ' Same reduction in radians. 7 rad: Fix(7 / 6.283) = 1, so the result is about 0.7168.
        If System.Math.Abs(RadAngle) > CYSANEX.Math.BVMathFunctions.Pi2 Then
            ' nTemp is Integer, with the same overflow limit as ShrinkAngleDegree.
            nTemp = Microsoft.VisualBasic.Fix(RadAngle / CYSANEX.Math.BVMathFunctions.Pi2)
            LocalAngle = RadAngle - nTemp * CYSANEX.Math.BVMathFunctions.Pi2
        Else
            LocalAngle = RadAngle
        End If

        If Not BlnBetween360 Then
            If LocalAngle > CYSANEX.Math.BVMathFunctions.Pi2 / 2 Then
                LocalAngle = LocalAngle - CYSANEX.Math.BVMathFunctions.Pi2
            ElseIf LocalAngle < -(CYSANEX.Math.BVMathFunctions.Pi2 / 2) Then
                LocalAngle = LocalAngle + CYSANEX.Math.BVMathFunctions.Pi2
            End If
        End If
        Return LocalAngle
    End Function

    ' Devuelve un vector con el modulo de CB girado al angulo indicado.
    Public Shared Function RotateVector(ByVal CB As ComplexUndefinied, _
        ByVal angle As Double) As ComplexUndefinied
        Dim lRateB As Double
        ' Only the modulus of CB is kept. angle is absolute, not added to CB's own direction. For
        ' |CB| = 5 and angle Pi/2 the result is about (0, 5).
        lRateB = CB.Module
        Return New ComplexUndefinied(lRateB * System.Math.Cos(angle), lRateB * System.Math.Sin(angle))
    End Function

    ' Función " Exponenecial Decimal "
    Public Shared Function Exp10(ByVal s As Double) As Double
        ' From s = 34 upward, intOverflow is returned instead of the power, and no flag is set.
        If s < 34 Then
            Return System.Math.Pow(10, s)
        End If
        Return CYSANEX.Math.BVMathFunctions.intOverflow
    End Function

    ' Función " Exponenecial Neperiana "
    Public Shared Function Exp(ByVal s As Double) As Double
        ' Same cap rule with a threshold of 80.
        If s < 80 Then
            Return System.Math.Pow(CYSANEX.Math.BVMathFunctions.Neper, s)
        End If
        Return CYSANEX.Math.BVMathFunctions.intOverflow
    End Function

    ' Función " Exponenecial en base 2 "
    Public Shared Function Exp2(ByVal s As Double) As Double
        ' Same cap rule with a threshold of 110.
        If s < 110 Then
            Return System.Math.Pow(2, s)
        End If
        Return CYSANEX.Math.BVMathFunctions.intOverflow
    End Function

    ' Invierte la conversión
    Public Shared Function InvDeciBell(ByVal s As Double) As Double
        ' Pasa el valor de dB a su valor origen.
        Return Exp10(s / 20)
    End Function

    ' Función " Deciebel " Valor dsB
    Public Shared Function DeciBell(ByVal Value As Double) As Double
        ' Pasa el valor de Value a DeciBell.
        If Value > 0 Then
            ' Amplitude decibels, 20 * log10. 100 gives 40 dB, and InvDeciBell(40) gives 100 back.
            ' Zero and negative values give -intOverflow and set ECantBeNegative.
            DeciBell = 20 * System.Math.Log10(Value)
        Else
            DeciBell = -CYSANEX.Math.BVMathFunctions.intOverflow
            CYSANEX.Math.BVMathFunctions.BlnError = TypeOfError.ECantBeNegative
        End If
    End Function

    ' Función " RoundNumber " Redondea un valor con los decimales indicador
    Public Shared Function RoundNumber(ByVal Valor As Double, ByVal NroDec As Integer) As Double
        Dim Vabs As Double
        Dim przn As Double
        Dim Vabs10 As Double
        Dim lx As Double
        Dim zn As Double

        ' Works on the magnitude and then restores the sign, so the truncation goes toward zero.
        If Valor = 0 Then
            lx = 0
        Else
            Vabs = System.Math.Abs(Valor)
            zn = System.Math.Pow(10, NroDec)
            Vabs10 = System.Math.Log10(Vabs)
            If Vabs10 < 0 Then
                Vabs10 = -Fix(Vabs10)
                przn = System.Math.Pow(10, Vabs10)
                ' Below 1: 0.01234 with NroDec = 2 has Vabs10 = 1, giving Int(12.34) / 10 / 100 =
                ' 0.012.
                lx = Int(CDec(Vabs * przn * zn)) / przn / zn
            Else
                Vabs10 = Int(Vabs10)
                przn = System.Math.Pow(10, Vabs10)
                ' 1 and above: 1234.5 with NroDec = 2 has przn = 1000, giving Int(123.45) * 1000 /
                ' 100 = 1230.
                lx = Int(CDec(Vabs * zn / przn)) * przn / zn
            End If
            If Valor < 0 Then

                lx = -lx
            End If
        End If
        Return lx
    End Function

    ' Devuelve la parte fraccionaria del logaritmo en base 10 del valor v.
    Public Shared Function BetweenDecadePercent(ByVal v As Double) As Double
        ' Devuelve la logmantiza en base 10
        If Not v < 0 Then
            ' Zero has no decade: Log10 gives -Infinity and the result is NaN.
            BetweenDecadePercent = System.Math.Log10(v)
            ' Fractional part of log10. 250 gives 2.398, so the result is 0.398.
            BetweenDecadePercent = BetweenDecadePercent - System.Math.Floor(BetweenDecadePercent)
        Else
            ' Negative values use their magnitude.
            Return BetweenDecadePercent(-v)
        End If
    End Function

    ''' <summary>
    ''' Función que trunca un número al número de decimales indicado
    ''' </summary>
    ''' <param name="Valor">Valor que se truncará</param>
    ''' <param name="NroDec">Número de decimales que se conservarán</param>
    ''' <returns>Retorna el valor truncado.</returns>
    ''' <remarks></remarks>
    Public Shared Function Decimales(ByVal Valor As Double, ByVal NroDec As Integer) As Double
        Dim przn As Double
        ' Int is a floor. 1.239 with 2 decimals gives 1.23, and -1.234 gives Int(-123.4) / 100 =
        ' -1.24.
        przn = System.Math.Pow(10, NroDec)
        ' muevo el punto y trunco
        Decimales = Int(Valor * przn) / przn
    End Function

    ''' <summary>
    ''' Función que da el valor del orden que ocupa el número
    ''' </summary>
    ''' <param name="Valor">Valor del cual queremos obtener el orden</param>
    ''' <returns>Retorna un número que representa el orden de la parte
    ''' entera. </returns>
    ''' <remarks></remarks>
    Public Shared Function Order(ByVal Valor As Double) As Double
        Dim Vabs As Double

        ' Zero returns 1 without calling Log10.
        If Valor <> 0 Then
            Vabs = System.Math.Abs(Valor)
            Vabs = System.Math.Log10(Vabs)
            ' Floor of log10 of the magnitude. 250 gives 2 and 0.05 gives -2.
            Order = Int(Vabs)
        Else
            ' No utilizar el int(Math.Log10(Valor)) aqui ya que provoca
            ' en una versión una operación en 9 y provoca una indeterminación
            Order = 1

        End If
    End Function

    '' Cambia el módulo de un número y lo decrece
    '' o aumenta en 2
    Public Shared Function ChangeValueLog(ByVal Valor As Double, _
                                     ByVal ChangeModuleUp As Boolean) As Double
        ' v es el valor a multiplicar por 2 o por 0.5
        ' ChangeModuleUp define si el v es alzado es True sino es decrecer ChangeModuleUp=False
        Dim lx As Double, iy As Double

        '  Saca si cae dentro de la decada
        lx = RoundLog(Valor, ChangeModuleUp)
        ' If the value is not already on a 1-2-5 step, snapping it to the next step is the whole
        ' change. 3 upward becomes 5.
        If Valor <> lx Then ' Cambio el momdulo
            Return lx
        End If
        lx = System.Math.Abs(lx)
        ' The value already sits on a step, so it is doubled or halved and snapped again. 5 upward
        ' gives 10; 5 downward gives 2.5, which snaps to 2.
        If ChangeModuleUp Then
            lx = 2 * lx
        Else
            lx = 0.5 * lx
        End If
        iy = RoundLog(lx, ChangeModuleUp)
        If Valor < 0 Then

            Return -iy
        End If
        Return iy
    End Function

    Public Shared Function RoundMoreClose(ByVal Value As Double, ByVal NumberDigits As Integer) As Double
        Dim Xtmp As Double, localOrder As Double, DblAbs As Double
        DblAbs = System.Math.Abs(Value)
        localOrder = Order(DblAbs)
        ' NumberDigits multiplies the decade exponent. 4567 with NumberDigits = 1 divides by 10^3,
        ' truncates to 4 and returns 4000.
        Xtmp = DblAbs / System.Math.Pow(10, localOrder * NumberDigits)
        Xtmp = Int(Xtmp)
        RoundMoreClose = Xtmp * System.Math.Pow(10, (localOrder * NumberDigits))
        If Value < 0 Then

            RoundMoreClose = -RoundMoreClose
        End If
    End Function

    Public Shared Function RoundLog(ByVal Value As Double, ByVal RoundModuleUp As Boolean) As Double
        Dim Xtmp As Double, returnX As Double, localOrder As Double
        Xtmp = Value
        localOrder = Order(Xtmp)
        Xtmp = System.Math.Abs(Xtmp)
        ' Scales the magnitude into [1, 10) for nonzero input. Zero has Order 1 and scales to 0.
        Xtmp = Xtmp / System.Math.Pow(10, localOrder)

        ' Upward: the smallest of 0.5, 1, 2, 5 or 10 times the decade that is not below the value.
        ' 3 gives 5 and 5 stays 5.
        If RoundModuleUp Then

            If Xtmp <= 0.5 Then returnX = 0.5 * System.Math.Pow(10, localOrder) : GoTo localEnd
            If Xtmp <= 1 Then returnX = 1 * System.Math.Pow(10, localOrder) : GoTo localEnd
            If Xtmp <= 2 Then returnX = 2 * System.Math.Pow(10, localOrder) : GoTo localEnd
            If Xtmp <= 5 Then returnX = 5 * System.Math.Pow(10, localOrder) : GoTo localEnd
            If Xtmp <= 10 Then returnX = 10 * System.Math.Pow(10, localOrder) : GoTo localEnd
        Else

            ' Downward: the largest step strictly below the value. 3 gives 2, and 2 gives 1.
            If Xtmp < 0.5 Then returnX = 0.2 * System.Math.Pow(10, localOrder) : GoTo localEnd
            If Xtmp < 1 Then returnX = 0.5 * System.Math.Pow(10, localOrder) : GoTo localEnd
            If Xtmp < 2 Then returnX = 1 * System.Math.Pow(10, localOrder) : GoTo localEnd
            If Xtmp < 5 Then returnX = 2 * System.Math.Pow(10, localOrder) : GoTo localEnd
            If Xtmp < 10 Then returnX = 5 * System.Math.Pow(10, localOrder) : GoTo localEnd
        End If
        ' Reached only when the scaled value fits no step, for example NaN input. It returns 1000
        ' with the input's sign.
        System.Diagnostics.Debugger.Break()
        returnX = 10 * 100
localEnd:
        If Value < 0 Then

            Return -returnX
        End If
        Return returnX
    End Function
    '------------------------------------------------------------------------------------------------
    '
    ' Diagonaliza una matriz por medio de transformaciones Gauss-Jordan,
    ' es para resolver matrices lineales y no linéales, y matrices reales,
    ' pero que sea matrices cuadradas, y n columnas y m filas.
    ' b es la matris de iteración, n y es la matriz del numero de iteraciones
    ' Necesito declarar esta dimesión para llamar al sub, ya que
    ' se van a regrabar cada uno de los puntos empleados.

    ' Las transformaciones se efecturan mediante operaciones paralelas,
    ' para explotar el máximo rendimiento. Las verticales y horizontales
    ' se insertan en el interior de las paralelas

    ' Aunque tiene la virtud de explotar al máximo las paralelas, esta requiere
    ' realizar siempre, mas operaciones que utilizando un criterio solo vertical
    ' o exploración horizontal, requieren de un elevado número de operaciones.
    '------------------------------------------------------------------------------------------------
    Public Sub gaussj(ByVal a(,) As Double, ByVal n As Integer, ByVal b()() As Double, ByVal m As Integer)
        ' Gauss-Jordan elimination with full pivoting on the n x n matrix a and the m right-hand
        ' sides in b, indexed b(row)(column). On return a holds the inverse of the input matrix
        ' and b holds the solutions. Both arrays are changed for the caller, because passing an
        ' array ByVal still shares its elements.
        Dim Piv As Double, pivinv As Double, aux1 As Double
        Dim icol As Integer = 0, irow As Integer = 0, i As Integer
        Dim j As Integer, k As Integer, l As Integer, ll As Integer
        ' Crea tres arrays del dimensión a n
        Dim ipiv(n) As Integer
        Dim indxr(n) As Integer
        Dim indxc(n) As Integer
        ' Bucle que completa n veces la matriz
        For i = 0 To n - 1
            indxr(i) = 0 ' Los pongo la posición a cero, sin trabajar
        Next
        ' Realiza n operaciones Gauss procedimiento visual.
        For i = 0 To n - 1
            ' After this search, indxr(icol) is incremented so that column is skipped in every
            ' later search. Each column becomes the pivot exactly once.
            Piv = 0.0 ' Inicializo la maxima magnitud del pivote
            For j = 0 To n - 1 ' Las filas
                ' indxr(x) = 0 means column x has not been used as a pivot yet. Rows whose index
                ' is already marked are not searched again.
                If indxr(j) <> 1 Then
                    For k = 0 To n - 1 ' Las columnas
                        ' Mira el pivote mas grande, que será el punto
                        If indxr(k) = 0 Then
                            ' The >= keeps the last of several equal magnitudes and also accepts
                            ' 0. irow and icol are therefore always set, even when every candidate
                            ' is zero.
                            If System.Math.Abs(a(j, k)) >= Piv Then
                                Piv = System.Math.Abs(a(j, k)) ' si hay un valor mas grande lo supera
                                irow = j
                                icol = k
                            End If
                        End If
                    Next
                End If
            Next
            '    We now have the pivot element, so we interchange rows, if needed, to put the
            '    pivot element on the diagonal. The columns are not physically interchanged, only
            '    relabeled:
            indxr(icol) = indxr(icol) + 1
            ' Incrementa el numero de valores de la matriz.
            ' Para que no de problemas el array de indices

            If irow <> icol Then
                ' Verticales
                For l = 0 To n - 1
                    ' Cambia un par de valores pivotándolos
                    SwapValues(a(irow, l), a(icol, l))
                Next
                ' Horizontales
                For l = 0 To m - 1
                    ' Rows of b are swapped together with the rows of a so that each right-hand
                    ' side stays with its equation.
                    SwapValues(b(irow)(l), b(icol)(l))
                Next

            End If
            ' indxc and ipiv record the row and the column of the i-th pivot. The final loop needs
            ' both to undo the interchanges.
            indxc(i) = irow
            ipiv(i) = icol
            ' Sending the message does not stop the routine; the elimination continues with this
            ' pivot.
            If a(icol, icol) = 0.0 Then
                CYSANEX.Core.MessageManager.Send(Me, New CYSANEX.Core.MessageEventArgs("Singular Matrix", CYSANEX.Core.MessageEventArgs.EMessageType.[Error]))
            End If
            pivinv = 1.0 / a(icol, icol)
            ' Setting the diagonal to 1 before scaling the row leaves pivinv in that cell. That is
            ' how a turns into its own inverse in place, with no second matrix.
            a(icol, icol) = 1.0
            '       We are now ready to divide the pivot row by the pivot element, located at irow and icol
            For l = 0 To n - 1
                a(icol, l) = a(icol, l) * pivinv
            Next
            For l = 0 To m - 1
                b(icol)(l) = b(icol)(l) * pivinv
            Next
            'Next, we reduce the rest of the rows by the following Gauss-Jordan iteration cycle:
            For ll = 0 To n - 1
                If ll <> icol Then
                    ' solo sino ha pivotado
                    aux1 = a(ll, icol)
                    ' Zeroing this cell before the row subtraction leaves -aux1 * pivinv in it,
                    ' which is the inverse entry for this column. Swapping these two steps would
                    ' lose that value.
                    a(ll, icol) = 0.0
                    For l = 0 To n - 1
                        a(ll, l) = a(ll, l) - a(icol, l) * aux1
                    Next
                    For l = 0 To m - 1
                        b(ll)(l) = b(ll)(l) - b(icol)(l) * aux1
                    Next
                End If
            Next
            '   Reorganiza las columas en el orden que tenia el problema inicial
            '   bucle en reversa lo primero y las verticales pendientes.
        Next
        ' Row interchanges on a act as column interchanges on the inverse. They are undone by
        ' swapping columns, walking the pivots in reverse order.
        For l = n - 1 To 0 Step -1
            If indxc(l) <> ipiv(l) Then
                For k = 0 To n - 1
                    ' Pivota los valores
                    SwapValues(a(k, indxc(l)), a(k, ipiv(l)))
                Next
            End If
        Next
    End Sub

    ' Intercambia dos valores reales
    Private Shared Sub SwapValues(ByRef a As Double, ByRef b As Double)
        Dim Temp As Double

        ' Callers pass array elements, which VB hands over by reference, so the exchange happens
        ' inside the array itself.
        Temp = a
        a = b
        b = Temp
    End Sub

    ' Método swap A y B
    Public Shared Sub SWAP(ByRef a As Object, ByRef b As Object)
        Dim Temp As Object

        Temp = a
        a = b
        b = Temp
    End Sub

    ' Esta función devuelve la potencia de 2 superior al número v.
    Public Shared Function NextPowerOfTwo(ByVal Value As Double) As Long
        Try
            ' Returns a power strictly above Value: 5 gives 8 and 8 gives 16.
            If Value > 0 Then
                Dim lBits As Long = CLng(System.Math.Floor(System.Math.Log(Value, 2))) ' Calcula la potencia de dos del código binario
                ' el número de bits, desplaza mas uno. para dar la próxima potencio
                If lBits < 63 Then
                    ' Exponents up to 62 fit in Long. 2^63 does not, so the next branch returns
                    ' Long.MaxValue.
                    NextPowerOfTwo = CLng(System.Math.Pow(2, lBits + 1)) ' Aqui desplaza el número de bits
                    ' y pone a uno el próximo digito.
                Else
                    NextPowerOfTwo = Long.MaxValue
                    BlnError = TypeOfError.EOverFlow
                End If
            Else
                ' Zero and negative input return 2 and set ECantBeNegative.
                BlnError = TypeOfError.ECantBeNegative
                Return 2
            End If
        Catch ex As Exception
            ' Conversion failures, such as an infinite Value, end here with -1.
            Return -1
        End Try

    End Function

    ' Devuelve la potencia de dos inferior al valor v
    Public Shared Function PreviousPowerOfTwo(ByVal Value As Double) As Long

        ' Ej: 0010 010 representa un 4+2 = 6
        ' math.log2(4) = 2 ==> decimal 0100
        ' 2 ** 2 = 4

        Try


            If Value > 0 Then
                ' Returns a power strictly below Value: 6 gives ceiling(2.58) = 3 and then 4; 8
                ' gives 4.
                If Value > 1 Then
                    ' Calcula la potencia de dos del código binario
                    Dim lBits As Long = CLng(System.Math.Ceiling(System.Math.Log(Value, 2)))
                    ' el número de bits, disminuye uno. para dar la potencia anterior
                    If lBits > 1 Then
                        If lBits < 64 Then
                            PreviousPowerOfTwo = CLng(System.Math.Pow(2, lBits - 1)) ' Aqui disminuye el número de bits
                        Else
                            PreviousPowerOfTwo = Long.MaxValue
                            BlnError = TypeOfError.EOverFlow
                        End If
                    Else
                        ' Values in (1, 2] return 2.
                        Return 2
                    End If
                Else
                    ' Values in (0, 1] return 2 and set ECantBeNegative.
                    PreviousPowerOfTwo = 2
                    BlnError = TypeOfError.ECantBeNegative
                End If
            Else
                ' Zero and negative input set the flag and return 0.
                BlnError = TypeOfError.ECantBeNegative
            End If
        Catch ex As Exception
            Return -1
        End Try
    End Function


#End Region
#End Region

End Class
