Imports CYSANEX.Core

''' <summary>
''' Stateless helpers that move a value one step up or down along a chosen scale. Callers pass the
''' current value and a direction flag, and get the next value back.
''' </summary>
Public Class BVStepUtil
    Private Const Step45Degrees As Integer = 45

    ''' <summary>
    ''' Returns the neighbouring power of two in the chosen direction, as worked out by
    ''' BVMathFunctions.
    ''' </summary>
    Public Shared Function GetPowerOf2(ByVal value As Single, ByVal Up As Boolean) As Long
        If Up Then
            GetPowerOf2 = BVMathFunctions.NextPowerOfTwo(value)
        Else
            GetPowerOf2 = BVMathFunctions.PreviousPowerOfTwo(value)
        End If
    End Function

    ''' <summary>
    ''' CLng rounds to the nearest whole number, and \ truncates toward zero. The value therefore
    ''' first lands on a multiple of 45 and then moves one step. Examples: 100 goes to 90, then up
    ''' to 135 or down to 45. -100 goes to -90, then up to -45 or down to -135.
    ''' </summary>
    Public Shared Function UpDown45Degrees(ByVal Valor As Single, ByVal blnUp As Boolean) As Single
        'Cada vez que se llama a la función la sobre o baja en 45 grados  
        'Si es distinto de 0 realiza redondeo 
        'Primer redondea para bajarlos a la cota más próxima 
        'después suma 45 para subirlo un paso
        UpDown45Degrees = (CLng(Valor) \ Step45Degrees) * Step45Degrees
        If blnUp Then
            UpDown45Degrees += +Step45Degrees
        Else
            UpDown45Degrees += -Step45Degrees
        End If
    End Function

    Public Shared Function IncExp(ByVal Valor As Single, ByVal blnInc As Boolean) As Single
        Dim intNewRoundLog As Single
        Dim intRoundLogActual As Single

        'Obtine al potencia de 10 menor o igual a Valor 
        intRoundLogActual = CSng(BVMathFunctions.RoundLog(Valor, blnInc))

        'Si tiende a crecer averigua un escalon exponencial  + de lo que existia 
        'Por ej. si era 0.015 pasa a 0.1 y no a 0.15 
        If blnInc = True Then
            ' A value already on a decade would round back to itself. Doubling it before the
            ' second RoundLog makes the step move on to the next decade.
            intRoundLogActual = 2 * intRoundLogActual
            intNewRoundLog = CSng(BVMathFunctions.RoundLog(intRoundLogActual, True))
            'si tiende a bajar averigua un escalon Exponencial - de los que existia 
            'Por ej. si era 0.15 pasa a 0.1 (en vez de 0.015) 
        Else ' Si tiende a bajar 
            ' Halving plays the same role going down, so the second rounding lands one decade
            ' lower instead of on the current one.
            intRoundLogActual = CSng(0.5 * intRoundLogActual)
            intNewRoundLog = CSng(BVMathFunctions.RoundLog(intRoundLogActual, False))
        End If
        IncExp = intNewRoundLog
    End Function

    ' Incrementa un valor Positivo o Negativo segun una escala exponencial  
    Public Shared Function IncPosOrNegExp(ByVal Valor As Single, ByVal blnInc As Boolean) As Single
        Dim Vaux As Single
        'Negativea 
        Vaux = System.Math.Abs(Valor)
        ' Zero and negative values take the Else branch. They are stepped by magnitude with the
        ' direction swapped, because increasing a negative value shrinks its magnitude. Example:
        ' incrementing -0.1 returns -IncExp(0.1, False).
        If Valor > 0 Then
            If blnInc Then
                IncPosOrNegExp = IncExp(Vaux, True)
            Else
                IncPosOrNegExp = IncExp(Vaux, False)
            End If
        Else
            If blnInc Then
                IncPosOrNegExp = -IncExp(Vaux, False)
            Else
                IncPosOrNegExp = -IncExp(Vaux, True)
            End If
        End If
    End Function

    'Incrementa/Decrementa segun escala Exponencial fravasando el 0 
    Public Shared Function IncPosToFromNegExp(ByVal Valor As Single, ByVal blnInc As Boolean, _
                                        ByVal LimitToChange As Single) As Single
        Dim NewValue As Single

        ' Zero has no exponential step. It jumps straight to +LimitToChange or -LimitToChange,
        ' which is how a value crosses from one sign to the other.
        If Valor = 0 Then
            If blnInc = True Then
                IncPosToFromNegExp = LimitToChange 'Incrementamos al siguiente TTL  
            Else
                IncPosToFromNegExp = -LimitToChange 'Decrementamos al siguiente TTL  
            End If
        Else
            NewValue = IncPosOrNegExp(Valor, blnInc)
            ' le damos valor minimo de 1 LimitToChange para el 
            'calculo de la resolucion 
            If System.Math.Abs(NewValue) < LimitToChange Then
                ' Results smaller than LimitToChange snap to 0. Stepping down from the smallest
                ' magnitude therefore reaches zero first, and only the next step changes sign.
                NewValue = 0
            End If
            IncPosToFromNegExp = NewValue
        End If
    End Function

    'Aumenta o disminuye en el mismo orden del actual  
    'pero un divisor mas o un multiplo 
    'Optimizado para escalas Preferentemente Le puedes pedir 0.d0000001 
    Public Shared Function IncSameOrder(ByVal Valor As Single, _
                                  ByVal Arriba As Boolean, ByVal blnSmall As Boolean) As Single
        Dim Orden As Single
        Dim divisor As Single


        If Valor <> 0 Then
            ' Orden is the decimal exponent of the magnitude. For |Valor| up to 1 it is not
            ' positive, so the step falls back to 1.
            Orden = CSng(System.Math.Log10(System.Math.Abs(Valor)))
            If Orden > 0 Then
                If Int(Orden) < Orden And Arriba <> True Then
                    divisor = CSng(10 ^ Int(Orden))
                ElseIf Int(Orden) < Orden And Arriba = True Then
                    divisor = CSng((10 ^ Int(Orden)))
                ElseIf Int(Orden) = Orden And Arriba = True Then
                    If Valor < 0 Then
                        divisor = CSng(10 ^ (Orden - 1))
                    Else
                        divisor = CSng(10 ^ (Orden))
                    End If
                ElseIf Int(Orden) = Orden And Arriba <> True Then
                    If Valor < 0 Then
                        divisor = CSng(10 ^ (Orden))
                    Else
                        divisor = CSng(10 ^ (Orden - 1))
                    End If
                End If

                '''miramos si nos vamos a los multiplos 
                'Si bajamos
                If blnSmall = True And divisor >= 10 Then
                    ' blnSmall moves one decade finer. Example: 350 has divisor 100, which becomes
                    ' 10, so stepping up gives 360 instead of 400.
                    divisor = divisor / 10
                End If
            Else
                Orden = 0
                divisor = 1
            End If

            'primero calcula el divisor 
            'el superior */10  el inferior /10 

            'Calculaos el nuevo limite limite 
            If Arriba = True Then

                ' Example: 350 has Orden about 2.54 and divisor 100. Stepping up gives 100 *
                ' Floor(3.5) + 100 = 400.
                IncSameOrder = divisor * System.Math.Floor(Valor / divisor) + divisor
            ElseIf Arriba = False And Valor = 1 Then
                IncSameOrder = divisor * (CLng(Valor) \ CLng(divisor)) - divisor
            ElseIf Arriba = False Then
                ' Within one divisor above the divisor itself, the result stops at the divisor.
                ' Example: 150 down gives 100, and 350 down gives 100 * Ceiling(3.5) - 100 = 300.
                If Valor > divisor AndAlso System.Math.Abs(Valor - divisor) < divisor Then
                    IncSameOrder = divisor
                Else
                    Return divisor * System.Math.Ceiling(Valor / divisor) - divisor
                End If
            ElseIf Valor = 0 And Arriba Then
                Return 1
            Else
                Return -1
            End If

        Else
            ' Zero has no order, so it always steps to +1 or -1.
            If Arriba = True Then
                Return 1
            Else
                Return -1
            End If
        End If
    End Function

    Public Shared Function IncPosToFromNegLowExp(ByVal Valor As Single, ByVal blnInc As Boolean, _
                                           ByVal LimitToChange As Single) As Single
        Dim NewValue As Single

        If Valor = 0 Then
            If blnInc = True Then
                IncPosToFromNegLowExp = LimitToChange 'Incrementamos al siguiente TTL  
            Else
                IncPosToFromNegLowExp = -LimitToChange 'Decrementamos al siguiente TTL  
            End If
        Else
            ' Same zero-crossing rule as IncPosToFromNegExp, but it uses the finer LowExp scale.
            NewValue = LowExpPosNeg(Valor, blnInc)
            ' le damos valor minimo de 1mV para el calculo de la 
            'resolucion 
            If System.Math.Abs(NewValue) < LimitToChange Then NewValue = 0
            IncPosToFromNegLowExp = NewValue
        End If
    End Function

    ' Incrementa un valor Positivo o Negativo 
    'segun una escala LowExp 
    Public Shared Function LowExpPosNeg(ByVal Valor As Single, ByVal blnInc As Boolean) As Single
        Dim Vaux As Single
        'Negativea 
        Vaux = System.Math.Abs(Valor)
        ' Zero and negative values are stepped by magnitude with the direction swapped, as in
        ' IncPosOrNegExp.
        If Valor > 0 Then
            If blnInc Then
                LowExpPosNeg = LowExp(Vaux, True)
            Else
                LowExpPosNeg = LowExp(Vaux, False)
            End If
        Else
            If blnInc Then
                LowExpPosNeg = -LowExp(Vaux, False)
            Else
                LowExpPosNeg = -LowExp(Vaux, True)
            End If
        End If
    End Function

    'Funcion que retorna el valor de la siguiente escala inferior 
    'a la introducida segun la escala LowExp 
    Public Shared Function LowExp(ByVal Valor As Single, ByVal blnInc As Boolean) As Single
        Dim intBaseStep, intBasedValue, intOrder As Single
        Dim Temp As Integer


        'La idea consiste en tomar la base fija del valor que queremos selecccionar  
        'y añadir una variable o step quecambiaran con el orden del numero 
        'Esta idea sirve para que sea un añadido y no un numero muy largo ej: mail  
        'Ej: < 2 un step =1 > 2 un step =2 
        'Se calcula primero la base (basedValue) y el exponente o 
        'potencia de la base (intOrder) 
        'Se calcula el incremento o decremento a realizar 

        intOrder = CSng(BVMathFunctions.Order(Valor))
        ' Valor is scaled by its order so that the step table below works on a value in the same
        ' range for every decade.
        intBasedValue = CSng(Valor / (10 ^ intOrder))

        'Calculamos el step fijo que pasará a ser nuestro step 
        If intBasedValue < 1.6 Then    '<   1.6 
            ' Scaled steps are 0.1 below 1.6, 0.2 below 3, 0.5 below 5, and 1 from there up.
            intBaseStep = 0.1
        ElseIf intBasedValue < 3 Then '< 3 
            intBaseStep = 0.2
        ElseIf intBasedValue < 5 Then '< 5 
            intBaseStep = 0.5
        Else
            intBaseStep = 1
        End If

        'calculo el sentido del incremento 
        If Not blnInc Then
            intBaseStep = -intBaseStep
        End If

        'Una vez calculado el step a usar , calculamos la base atraves 
        'de la que se hara la suma  
        If intBasedValue <= 5 Then   ' mayor que 5 pasamos a TTL +1. 
            'var 
            Temp = CInt(intBasedValue * 10)
            ' Scaled values up to 5 are rounded to one decimal, and larger ones are floored to a
            ' whole number, so the step is added to a clean base. CInt rounds halves to even.
            intBasedValue = CSng(Temp / 10)
        Else
            intBasedValue = CSng(System.Math.Floor(CDbl(intBasedValue)))
        End If

        'Suma 
        If blnInc Then
            ' Example with intOrder 0: 2.3 has step 0.2, so stepping up gives 2.5.
            LowExp = CSng(((intBasedValue + intBaseStep) * (10 ^ intOrder)))
        Else
            'Parche de impar util para pasar del 30 Al 20 resta 
            'hasta el 21 y redondea un poco turbio... 
            Temp = CInt(((intBasedValue + intBaseStep) * 10))
            ' Going down, the sum is multiplied by ten and rounded to an integer before the order
            ' is restored. This trims float noise such as 2.4999 to 2.5. Example with intOrder 0:
            ' 3.0 with step -0.5 gives 25 * 10^-1 = 2.5.
            LowExp = CSng((Temp * (10 ^ (intOrder - 1))))
        End If
    End Function

    'Funcion que retorna el valor de la siguiente resolucion 
    Private Shared Function LikeResistorStep(ByVal Valor As Single) As Single
        Dim intOrder, intStep, intBaseStep, intBasedValue As Single

        'resistor nomal y corriente 
        'La idea consiste en tomar la base fija del valor que queremos selecccionar  
        'y añadir una variable o step que cambiaran con el orden del numero 
        'Esta idea sirve para que sea un añadido y no un numero muy largo ej: mail  
        'Ej: < 2 un step =1 > 2 un step =2 
        'Se calcula primero la base (basedValue) y el exponente o 
        'potencia de la base (intOrder) 
        'Se calcula el incremento o decremento a realizar 

        intOrder = CSng(BVMathFunctions.Order(Valor))
        intBasedValue = CSng(Valor / (10 ^ intOrder))

        'Calculamos el step fijo que pasará a ser nuestro step 
        'para resistores. 
        If intBasedValue <= 1.6 Then    '<   1.6 
            intBaseStep = 0.1
        ElseIf intBasedValue <= 2.4 Then '8,10,12,15,18,22,27,33,39,47,56,64  + 
            intBaseStep = 0.2
        ElseIf intBasedValue <= 3.9 Then '39,47 +4 
            intBaseStep = 0.3
        ElseIf intBasedValue <= 5.6 Then '56,60 +4,5 
            intBaseStep = 0.4

        ElseIf intBasedValue <= 6.8 Then '64,68 +4 
            intBaseStep = 0.6

        ElseIf intBasedValue <= 6.2 Then '68,82 +14 
            intBaseStep = 0.6
        ElseIf intBasedValue < 10 Then
            intBaseStep = 0.1
        End If

        'Una vez calculado el step a usar , calculamos la base atraves 
        'de la que se hara la suma  
        If intBasedValue <= 1.5 Then   '1.5 Ceil 15. 
            intBasedValue = CSng(System.Math.Ceiling(CDbl(intBasedValue * 10)) / 10)
            intStep = CSng(intBasedValue * (10 ^ intOrder))

        ElseIf intBasedValue < 241 Then
            intStep = CSng(0.25 * (10 ^ intOrder))

        ElseIf intBasedValue < 3 Then
            '3,5 Ceil 30,35,40,45,50. 

            intBaseStep = 0.1
            intStep = CSng(0.5 * (10 ^ intOrder))

        ElseIf intBasedValue < 6 Then

            '6,8 Ceil 60,70,82. 
            intBaseStep = 0.1
            intStep = CSng(10 ^ intOrder)

        ElseIf intBasedValue < 10 Then   '10,15 Ceil 
            intBaseStep = 0.1

            intStep = CSng(2 * (10 ^ intOrder))
        Else
            Debugger.Break()

            intStep = CSng(10 * (10 ^ intOrder))
        End If
        LikeResistorStep = intStep
    End Function


    'Funcion que retorna el valor de la enésicma octava 
    Public Shared Function UpDwnOctavas(ByVal Valor As Single, ByVal Arriba As Boolean) As Single
        ' A negative value is stepped by its magnitude with the direction swapped, as in IncPosOrNegExp.
        If Valor < 0 Then Return -UpDwnOctavas(-Valor, Not Arriba)

        Dim intOrder, intDecimos, intOctavas As Single
        ' Zero has no logarithm, so order 0 is used instead.
        If Not Valor = 0 Then
            intOrder = CSng(System.Math.Log10(System.Math.Abs(Valor)))
        Else
            If Debugger.IsAttached Then Debugger.Break()
            intOrder = 0
        End If
        ' Steps follow the 1-2-5 sequence per decade. intOctavas is the value over its decade,
        ' truncated to one decimal.
        If Arriba Then  'si es Arriba 
            'Ej: 4200000 
            intDecimos = CSng(10 ^ (Int(intOrder)))  '     1000000 --
            'Para que valor obten algo con lo que pasemos  
            intOctavas = Int(Valor * 10 / intDecimos) / 10
            ' Example: 4200000 has decade 1000000 and intOctavas 4.2, which is at least 2, so the
            ' result is 5000000. From 5 upward the result is the next decade.
            If intOctavas >= 5 Then          '4,2  se pasa a 0,5 
                intDecimos = 10 * intDecimos '5000000 
            ElseIf intOctavas >= 2 Then      '1,8  se pasa a 0,2 
                intDecimos = 5 * intDecimos '2000000 
            ElseIf intOctavas >= 1 Then      '1,2  se pasa a 0,1 No son 
                'Octavas pero ..... 
                intDecimos = 2 * intDecimos '1000000 
            Else
                If Debugger.IsAttached Then Debugger.Break()
            End If
        Else
            'Si es abajo 
            intDecimos = CSng((10 ^ (Int(intOrder)))) '     1000000 --- 
            ' 3.000.000,para que valor obten algo con lo que pasemos 
            intOctavas = Int(Valor * 10 / intDecimos) / 10
            ' Example: 3000000 gives intOctavas 3, so the result is 2000000. 2000000 gives
            ' 1000000, and 1000000 gives 500000.
            If intOctavas <= 1 Then         '0,9 se pasa a 400000 
                intDecimos = intDecimos / 2
            ElseIf intOctavas <= 2 Then      '0,9 se pasa a 400000 
                intDecimos = intDecimos
            ElseIf intOctavas <= 5 Then      '1,8 se pasa a 0,5 son escalas 
                'Octavas pero ..... 
                intDecimos = 2 * intDecimos '2000000 
            ElseIf intOctavas <= 10 Then   '1000000 
                intDecimos = 5 * intDecimos
            Else
                Debugger.Break()
            End If
        End If
        UpDwnOctavas = intDecimos
    End Function


End Class
