Public Enum ETypeOfComplex
  Binomical = 0
  Polar = 1
End Enum

    Public Enum ComplexTarget
        Real = 0
        Imaginary = 1
        [Module]
        Phase
    End Enum
Public Enum EAngleType
  Radians = 0
  Degree = 1
End Enum


    Public Enum EngineState
        ENotInitilized = 0
        EInitializing = 1
        ERunning = 2
        EIdle = 3
        EError = 4
    End Enum

    Public NotInheritable Class BVStrMath
   ''' <summary>
   ''' Shared by every caller. DecodeMultiplos sets it and Multiplos clears it, so read Error
   ''' straight after the call it belongs to.
   ''' </summary>
   Private Shared BlnError As Boolean

   ''' <summary>
   ''' Creating an instance clears the shared error flag for all callers.
   ''' </summary>
   Sub New()
      BlnError = False
   End Sub

   ''' <summary>
   ''' Read only. Tells if an error had ocurred after the last DecodeMultiplos invokation.
   ''' </summary>
   Public Shared ReadOnly Property [Error]() As Boolean
      Get
         Return BlnError
      End Get
   End Property

   Enum TypeOfDecimales
      TDecimales
      TCifrasSignificativas
   End Enum

   ''' <summary>
   ''' Converts a string to float number. Works with metric multiples (K=kilo, u=micro,...) or with scientific notation E+xx or E-xx (9x10^-xx or 9x10^+xx).
   ''' If number is expresed in metric simbol, the decimal separator is the "." or the "," symbol.
   ''' </summary>
   ''' <param name="Valor">String to be converted. Valor</param>
   ''' <returns>If there is no error, the value expresed in float type. Otherwise returns a -1. For error identification read the Error property, and reset it by call this function first.</returns>
   ''' <remarks>
   ''' <para>If the string does not contain any valid numeric expresion Error will be set in True and the return value will be -1.</para>
   ''' <para>Some examples</para>
   ''' <para>.001 = .001 = 1E-3</para>
   ''' <para>1.5e-3 = 0.0015</para>
   ''' <para>1e3   = 1000</para>
   ''' </remarks>
   Public Shared Function DecodeMultiplos(ByVal Valor As String) As Double
      Dim MiNumero As String
      Dim MiSimbolo As String
      Dim Pos1 As Integer
      Dim Parte1 As String
      Dim Parte2 As String

      Try
         ' Cleared first so Error reflects only this call, including the recursive call made for a
         ' comma decimal.
         BlnError = False

         If IsNumeric(Valor) Then
            Return CDbl(Valor)
         End If

         ' Val reads the leading number with "." as decimal point and stops at the first character
         ' it cannot read. If the text of that number is as long as the input, nothing follows it.
         ' Example: "1.5k" gives 1.5, three characters against four.
         MiNumero = Val(Valor.Trim)  'Verifico si puede expresarse como un valor numerico
         If Valor.Trim Like ".*" Or Valor.Trim Like "-.*" Then MiNumero = Replace(MiNumero, "0", "", 1, 1) ' Val writes ".5" as "0.5"
         If Len(MiNumero) = Len(Valor.Trim) Then
            Return CDbl(MiNumero)
         End If
         If Valor Like "-*" Then
            MiNumero = Right(Valor, Len(Valor) - 1)    'Es negativo . Quito el signo 
         End If
         ' Exactly one character after the number is taken as the prefix symbol, e.g. the "k" of
         ' "5k" or of "1.0k", whose trailing zero Val drops. A comma decimal is read further down.
         If (Len(MiNumero) + 1 = Len(Valor.Trim) Or IsNumeric(Left(Valor.Trim, Len(Valor.Trim) - 1))) And Not (Valor Like "*,*") Then
            MiNumero = Right(Valor, 1)
         ElseIf Len(MiNumero) + 3 = Len(Valor) And Not (Valor Like "*,*") Then 'Tiene simbolos E+xx  sin signo entre E y xx
            MiNumero = Right(Valor, 3)
         Else
            MiNumero = Valor
         End If

         ' Only lower-case "m" is milli, because "M" is mega. "T" is accepted only in upper case.
         If MiNumero = "m" Then   'mili
            Return Val(Valor) * 0.001
         ElseIf MiNumero = "u" Or MiNumero = "U" Then 'micro
            Return Val(Valor) * 1.0E-6
         ElseIf MiNumero = "n" Or MiNumero = "N" Then 'nano
            Return Val(Valor) * 1.0E-9
         ElseIf MiNumero = "p" Or MiNumero = "P" Then
            Return Val(Valor) * 1.0E-12
         ElseIf MiNumero = "f" Or MiNumero = "F" Then
            Return Val(Valor) * 1.0E-15
         ElseIf MiNumero = "a" Or MiNumero = "A" Then
            Return Val(Valor) * 1.0E-18
         ElseIf MiNumero = "K" Or MiNumero = "k" Then 'kilo
            Return Val(Valor) * 1000
         ElseIf MiNumero = "M" Then   'mega
            Return Val(Valor) * 1000000
         ElseIf MiNumero = "G" Or MiNumero = "g" Then   'giga
            Return Val(Valor) * 1.0E+9
         ElseIf MiNumero = "T" Then
            Return Val(Valor) * 1.0E+12
         ElseIf Valor Like "*,*" Then
            Pos1 = InStr(1, Valor, ",", CompareMethod.Text)
            Parte1 = Left(Valor, Pos1 - 1)   'parte entera
            Parte2 = Right(Valor, Len(Valor) - Pos1)  'parte decimal
            MiNumero = DecodeMultiplos(Parte1 + "." + Parte2)
            Return CDbl(MiNumero)
         ElseIf Valor Like "*.*" Then
            ' The text is converted to Double on return. If that fails, the Catch below reports
            ' the error.
            Return Valor
         Else
            'no lo entiendo
            BlnError = True
            ' -1 is also a valid result, so callers must test Error rather than the value.
            Return -1
         End If


      Catch
         BlnError = True
         Return -1
      End Try
   End Function

   ''' <summary>
   ''' Works on the absolute value and chooses the prefix band from BVMathFunctions.Order. Below
   ''' -18, and from 15 upward, it falls back to an exponent form.
   ''' </summary>
   Public Shared Function Multiplos(ByVal Valor As Double, ByVal CifrasSign As Integer, ByVal TypeOfCifres As TypeOfDecimales) As String
      Dim Scale, num2, SigNum As Double
      Dim OrdenMag As Single
      Dim IntTmp As String

      BlnError = False
      SigNum = System.Math.Abs(Valor)
      OrdenMag = BVMathFunctions.Order(SigNum)

      ' Only the significant-figures mode rounds first. In both modes the scaling below truncates
      ' with Int.
      If TypeOfCifres = BVStrMath.TypeOfDecimales.TCifrasSignificativas Then
         SigNum = BVMathFunctions.RoundNumber(System.Math.Abs(Valor), CifrasSign)
      End If

      ' Scale is 10^CifrasSign, so Int(x*Scale)/Scale keeps CifrasSign decimals of the prefixed value,
      ' and whole units when CifrasSign is 0 or less. Example in the kilo band: 12345 with
      ' CifrasSign 2 gives Int(1234.5)/100 = 12.34, written "12.34K".
      If CifrasSign > 0 Then
         Scale = (10 ^ CifrasSign)
         num2 = Scale / 10
      Else
         num2 = 1000
         Scale = 1
      End If

      If SigNum < 1 Then
         If OrdenMag < -18 Then
            IntTmp = Int(CDec(System.Math.Abs(SigNum) * Scale * 10 ^ (-OrdenMag))) / Scale
            Multiplos = IntTmp & "E" & OrdenMag

         ElseIf OrdenMag < -15 Then 'Atto
            IntTmp = Int(CDec(System.Math.Abs(SigNum) * Scale * 1.0E+18)) / Scale
            Multiplos = IntTmp & "a"

         ElseIf OrdenMag < -12 Then 'Femto
            IntTmp = Int(CDec(System.Math.Abs(SigNum) * Scale * 1.0E+15)) / Scale
            Multiplos = IntTmp & "f"

         ElseIf OrdenMag < -9 Then 'Pico
            IntTmp = Int(CDec(System.Math.Abs(SigNum) * Scale * 1.0E+12)) / Scale
            Multiplos = IntTmp & "p"

         ElseIf OrdenMag < -6 Then 'Nano 
            IntTmp = Int(CDec(System.Math.Abs(SigNum) * Scale * 1.0E+9!)) / Scale
            Multiplos = IntTmp & "n"

         ElseIf OrdenMag < -3 Then   'Micro 
            IntTmp = Int(CDec(System.Math.Abs(SigNum) * Scale * 1000000!)) / Scale
            Multiplos = IntTmp & "u"

         ElseIf OrdenMag < 0 Then   'mili
            IntTmp = Int(CDec(System.Math.Abs(SigNum) * Scale * 1000!)) / Scale
            Multiplos = IntTmp & "m"

         Else
            Multiplos = CStr(SigNum)

         End If

      ElseIf OrdenMag < 3 Then
         If CifrasSign > 0 Then 
            IntTmp = Int(CDec(SigNum * Scale)) / Scale
         Else
            IntTmp = SigNum * 10 / 10
         End If
            Multiplos = IntTmp
      ElseIf OrdenMag < 6 Then 'kilo
         IntTmp = Int(CDec(SigNum * Scale / 1000!)) / Scale
         Multiplos = IntTmp & "K"

      ElseIf OrdenMag < 9 Then ' Mega
         IntTmp = Int(CDec(SigNum * Scale / 1000000!)) / Scale
         Multiplos = IntTmp & "M"

      ElseIf OrdenMag < 12 Then 'giga
         IntTmp = Int(CDec(SigNum * Scale / 1.0E+9!)) / Scale
         Multiplos = IntTmp & "G"

      ElseIf OrdenMag < 15 Then 'Tera
         IntTmp = Int(CDec(SigNum * Scale / 1.0E+12)) / Scale
         Multiplos = IntTmp & "T"

      Else

         ' The mantissa is an integer times Scale, so the exponent is lowered by CifrasSign to
         ' keep the value. "-" binds before "&", so the exponent is computed, not concatenated.
         IntTmp = Int(CDec(System.Math.Abs(SigNum) * Scale * 10 ^ (-OrdenMag)))
         Multiplos = IntTmp & "E+" & OrdenMag - CifrasSign

      End If

      ' Every branch works on the absolute value, so the sign is added here once.
      If Valor < 0 Then Multiplos = "-" + Multiplos

   End Function

   ''' <summary>
   ''' Matching ignores case. With blnLOrR True it keeps the text up to and including the first
   ''' match, otherwise the text after it. With no match the input is returned unchanged. Example
   ''' with ";": "12;34" gives "12;" or "34".
   ''' </summary>
   Public Shared Function TrimString(ByVal StrTmp As String, ByVal CharTmp As String, ByVal blnLOrR As Boolean) As String
      Dim IntTmp As Integer

      IntTmp = InStr(1, StrTmp, CharTmp, CompareMethod.Text)
      If IntTmp > 0 Then
         If blnLOrR Then
            TrimString = Left(StrTmp, IntTmp)
         Else
            TrimString = Right(StrTmp, Len(StrTmp) - IntTmp)
         End If
      Else
         TrimString = StrTmp
      End If
   End Function

   ''' <summary>
   ''' The result is never below NDefault. A range wholly above or below zero uses the order of
   ''' max/(max-min), so a narrow range far from zero asks for more figures; 100 to 101 gives a
   ''' ratio of 101. A range spanning zero falls back to NDefault.
   ''' </summary>
   Public Shared Function CifrasSign(ByVal max As Single, ByVal min As Single, ByVal NDefault As Integer) As Integer
      If min <> max Then
         If min > 0 Then
            CifrasSign = BVMathFunctions.Order(max / (max - min))
         ElseIf max < 0 Then
            CifrasSign = BVMathFunctions.Order(min / (max - min))
         End If
         If CifrasSign < NDefault Then
            CifrasSign = NDefault
         End If

      Else
         CifrasSign = NDefault
      End If


   End Function

    ''' <summary>
    ''' Writes |D| degrees as a multiple of pi, with "p" standing for pi, and prefixes "-" for
    ''' negative input. Cases match exact Single values only.
    ''' </summary>
    Public Shared Function DegreeToRadianString(ByVal D As Single) As String
        Dim Angle As Single

        Angle = System.Math.Abs(D)
        Select Case Angle
            Case 5
                DegreeToRadianString = "p/36"
            Case 0
                DegreeToRadianString = "0"
            Case 10
                DegreeToRadianString = "p/18"
            Case 15
                DegreeToRadianString = "p/12"
            Case 30
                DegreeToRadianString = "p/6"
            Case 45
                DegreeToRadianString = "p/4"
            Case 60
                DegreeToRadianString = "p/3"
            Case 90
                DegreeToRadianString = "p/2"
            Case 135
                DegreeToRadianString = "3*p/4"
            Case 180
                DegreeToRadianString = "p"
            Case 270
                DegreeToRadianString = "3*p/2"
            Case 360
                DegreeToRadianString = "2*p"
            Case Else
                ' Tests run from 360 down to 45 so each angle gets the coarsest fraction: 720
                ' gives "4*p", 540 "3*p", 450 "5*p/2" and 225 "5*p/4". An angle like 120 comes out
                ' as decimal radians.
                If Angle Mod 360 = 0 Then
                    DegreeToRadianString = Angle / 360 * 2 & "*p"
                ElseIf Angle Mod 180 = 0 Then
                    DegreeToRadianString = Angle / 180 & "*p"
                ElseIf Angle Mod 90 = 0 Then
                    DegreeToRadianString = Angle / 90 & "*p/2"
                ElseIf Angle Mod 45 = 0 Then
                    DegreeToRadianString = Angle / 45 & "*p/4"
                Else
                    DegreeToRadianString = Angle * System.Math.PI / 180
                End If
        End Select
        If D < 0 Then DegreeToRadianString = "-" & DegreeToRadianString
    End Function
End Class
