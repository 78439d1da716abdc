' Defines two closed-interval value types, Range over Integer and RangeF over Single. Every write
' goes through Assign, which orders its two arguments, so Min never exceeds Max. Both read and
' write text of the form "(min;max)". Parse strips optional parentheses, splits at the first
' semicolon and decodes each side with BVStrMath.DecodeMultiplos, so metric prefixes such as "2k"
' are accepted. RangeConverter, attached to both types, turns such strings into either type and
' back, choosing the result type from the type it was built for.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Globalization
Imports CYSANEX.Core


#Region "Range"


<System.ComponentModel.TypeConverter(GetType(RangeConverter))> _
Public Structure Range
  ''' <summary>
  ''' Kept ordered by Assign; fields of a new instance start at zero, giving (0;0).
  ''' </summary>
  Private intMin, intMax As Integer

  Shared Sub New()
    Dim Tmp As New Range
    Tmp.intMax = 1  'Crea una rng por defecto 0-1.
  End Sub

  Public Sub New(ByVal A As Integer, ByVal B As Integer)
    Assign(A, B)
  End Sub

  ''' <summary>
  ''' When Parse rejects the text, a message of type Exception is sent through MessageManager
  ''' instead of throwing, and the range stays (0;0).
  ''' </summary>
  Public Sub New(ByVal Expresion As String)
    If Not Me.Parse(Expresion) Then MessageManager.Send(GetType(Range).ToString, New MessageEventArgs("Invalid range expresion", MessageEventArgs.EMessageType.Exception))
  End Sub

  Public Property Max() As Integer
    Get
      Return intMax
    End Get
    Set(ByVal value As Integer)
      ' Passes the current Min and the new value to Assign, so a value below Min swaps roles: for
      ' (2;5), Max = 1 gives (1;2).
      Assign(intMin, value)
    End Set
  End Property

  Public Property Min() As Integer
    Get
      Return intMin
    End Get
    Set(ByVal value As Integer)
      ' Keeps the current Max and lets Assign order the pair: for (2;5), Min = 7 gives (5;7).
      Assign(intMax, value)
    End Set
  End Property

  Public Property Expresion() As String
    Get
      ' Bounds are written with metric prefixes and up to 9 decimals, enough for every figure of
      ' an Integer, and Parse reads them back through DecodeMultiplos.
      Return "(" & BVStrMath.Multiplos(intMin, 9, BVStrMath.TypeOfDecimales.TCifrasSignificativas) & ";" & BVStrMath.Multiplos(intMax, 9, BVStrMath.TypeOfDecimales.TCifrasSignificativas) & ")"
    End Get
    Set(ByVal value As String)
      ' The Boolean from Parse is dropped, so text it rejects leaves the bounds unchanged.
      Me.Parse(value)
    End Set
  End Property

  Public ReadOnly Property dx() As Integer
    Get
      Return intMax - intMin
    End Get
  End Property
  Public ReadOnly Property Center() As Integer
    Get
      ' The Double midpoint becomes an Integer by VB rounding, which sends halves to the even
      ' neighbour: (0;3) gives 1.5, stored as 2, and (0;5) gives 2.5, also 2.
      Return 0.5 * (intMax + intMin)
    End Get
  End Property

  ''' <summary>
  ''' True for a zero-width range, where dx is 0, including the starting (0;0).
  ''' </summary>
  Public ReadOnly Property IsNull() As Boolean
    Get
      Return intMax = intMin
    End Get
  End Property

  Private Shared Sub Swap(ByRef A As Integer, ByRef B As Single)
    Dim tmp As Integer
    tmp = A : A = B : B = tmp
  End Sub

  Private Sub Assign(ByVal A As Integer, ByVal B As Integer)
    ' The larger argument becomes Max and equal arguments give a null range; Assign(9, 4) stores
    ' Min 4 and Max 9.
    If A > B Then intMax = A : intMin = B Else intMax = B : intMin = A
  End Sub

  Public Function Contains(ByVal s As Integer) As Boolean
    ' Both ends are included, so (1;3) contains 1 and 3, unlike RealRegion.IsInTo, which excludes
    ' its bounds.
    If s >= intMin AndAlso s <= intMax Then Return True
    Return False
  End Function

  Public Overrides Function ToString() As String
    Return "(" & intMin.ToString & ";" & intMax.ToString & ")"
  End Function

  ''' <summary>
  ''' Accepts "(a;b)" or "a;b" after trimming. Only the first semicolon splits, so "(1;2;3)" leaves
  ''' "2;3" as the upper text, which DecodeMultiplos rejects. Each decoded Double is turned back
  ''' into text for IsNumeric, then CInt rounds it, so "(1.5;2k)" yields (2;2000). Bounds change
  ''' only on success, and any exception returns False.
  ''' </summary>
  Public Function Parse(ByVal str As String) As Boolean
    Dim strMin, strMax, strTmp As String
    Try
      str = str.Trim
      If Left(str, 1) = "(" And Right(str, 1) = ")" Then
        strTmp = Mid(str, 2, str.Length - 2)
      Else
        strTmp = str
      End If
      If strTmp.Contains(";") Then
        strMin = strTmp.Remove(strTmp.IndexOf(";"))
        strMin = BVStrMath.DecodeMultiplos(strMin)
        ' DecodeMultiplos reports failure through its shared Error flag, not only through its -1
        ' result. The flag is therefore read straight after each call, before the next call resets
        ' it.
        If BVStrMath.Error Then Return False
        If IsNumeric(strMin) Then
          strMax = strTmp.Substring(strTmp.IndexOf(";") + 1)
          strMax = BVStrMath.DecodeMultiplos(strMax)
          If BVStrMath.Error Then Return False
          If IsNumeric(strMax) Then
            Assign(CInt(strMin), CInt(strMax))
            Return True
          Else
            Return False
          End If
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      Return False
    End Try
  End Function


  ''' <summary>
  ''' Follows the same steps as the instance Parse, but the text is not trimmed first and the bounds
  ''' go into rng, which keeps its value on failure.
  ''' </summary>
  Shared Function Parse(ByVal str As String, ByRef rng As Range) As Boolean
    Dim strMin, strMax, strTmp As String
    Try
      If Left(str, 1) = "(" And Right(str, 1) = ")" Then
        strTmp = Mid(str, 2, str.Length - 2)
      Else
        strTmp = str
      End If
      If strTmp.Contains(";") Then
        strMin = strTmp.Remove(strTmp.IndexOf(";"))
        strMin = BVStrMath.DecodeMultiplos(strMin)
        If BVStrMath.Error Then Return False
        If IsNumeric(strMin) Then
          strMax = strTmp.Substring(strTmp.IndexOf(";") + 1)
          strMax = BVStrMath.DecodeMultiplos(strMax)
          If BVStrMath.Error Then Return False
          If IsNumeric(strMax) Then
            rng.Assign(CInt(strMin), CInt(strMax))
            Return True
          Else
            Return False
          End If
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Ranges are equal only when both Min and Max match; &lt;&gt; is the exact negation of =.
  ''' </summary>
  Public Shared Operator <>(ByVal R1 As Range, ByVal R2 As Range) As Boolean
    If R1.Max = R2.Max AndAlso R1.Min = R2.Min Then Return False Else Return True
  End Operator

  Public Shared Operator =(ByVal R1 As Range, ByVal R2 As Range) As Boolean
    If R1.Max <> R2.Max OrElse R1.Min <> R2.Min Then Return False Else Return True
  End Operator
End Structure

''' <summary>
''' Both Range and RangeF name this converter in their TypeConverter attributes. It converts only
''' from strings and leaves every other source to StringConverter.
''' </summary>
Public Class RangeConverter
  Inherits StringConverter

  Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
    If sourceType Is GetType(String) Then Return True
    Return MyBase.CanConvertFrom(context, sourceType)
  End Function

  ' The type the converter was made for: TypeDescriptor hands it over, a Range or a RangeF.
  Private intType As Type = GetType(RangeF)

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Without a type argument, the converter keeps RangeF as its target.
  ''' </summary>
  Public Sub New(ByVal type As Type)
    intType = type
  End Sub

  ''' <summary>
  ''' The result is a Range for a Range, else a RangeF. Text that Parse rejects is passed to
  ''' StringConverter.
  ''' </summary>
  Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
    Dim Rng As RangeF, RngI As Range
    If TypeOf (value) Is String Then
      Try
        ' RngI and Rng start as (0;0) and are filled by their instance Parse. The Range branch
        ' returns in both outcomes, so RangeF parsing runs only for other target types.
        If intType Is GetType(Range) Then
          If RngI.Parse(value) Then Return RngI Else Return MyBase.ConvertFrom(context, culture, value)
        End If
        If Rng.Parse(value) Then Return Rng Else Return MyBase.ConvertFrom(context, culture, value)
      Catch ex As Exception
        Return MyBase.ConvertFrom(context, culture, value)
      End Try
    Else
      Return MyBase.ConvertFrom(context, culture, value)
    End If
  End Function

  Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
    If destinationType Is GetType(String) Then
      ' Range text uses its prefixed Expresion and RangeF text its plain one; Parse reads both
      ' forms back.
      If TypeOf value Is Range Then Return CType(value, Range).Expresion
      Return CType(value, RangeF).Expresion
    Else
      Return MyBase.ConvertTo(context, culture, value, destinationType)
    End If
  End Function
End Class



<System.ComponentModel.TypeConverter(GetType(RangeConverter))> _
Public Structure RangeF
  ''' <summary>
  ''' Single bounds, kept ordered by Assign exactly as in Range.
  ''' </summary>
  Private intMin, intMax As Single

  Shared Sub New()
    Dim Tmp As New RangeF
    Tmp.intMax = 1.0!  'Crea una rng por defecto 0-1.
  End Sub

  Public Sub New(ByVal A As Single, ByVal B As Single)
    Assign(A, B)
  End Sub

  Public Sub New(ByVal Expresion As String)
    If Not Me.Parse(Expresion) Then MessageManager.Send(GetType(Range).ToString, New MessageEventArgs("Invalid range expresion", MessageEventArgs.EMessageType.Exception))
  End Sub

  Public Property Max() As Single
    Get
      Return intMax
    End Get
    Set(ByVal value As Single)
      ' Same ordering rule as Range.Max: a value below Min becomes the new Min and the old Min
      ' becomes Max.
      Assign(intMin, value)
    End Set
  End Property

  Public Property Min() As Single
    Get
      Return intMin
    End Get
    Set(ByVal value As Single)
      Assign(intMax, value)
    End Set
  End Property

  Public Property Expresion() As String
    Get
      ' Bounds are concatenated as plain Single text in the current culture, with no prefixes,
      ' such as "(0.5;2)".
      Return "(" & intMin & ";" & intMax & ")"
    End Get
    Set(ByVal value As String)
      Me.Parse(value)
    End Set
  End Property

  Public ReadOnly Property dx() As Single
    Get
      Return intMax - intMin
    End Get
  End Property
  Public ReadOnly Property Center() As Single
    Get
      ' The midpoint stays a Single, so (0;3) gives 1.5 with no rounding.
      Return 0.5 * (intMax + intMin)
    End Get
  End Property
  Public ReadOnly Property IsNull() As Boolean
    Get
      Return intMax = intMin
    End Get
  End Property

  Private Shared Sub Swap(ByRef A As Single, ByRef B As Single)
    Dim tmp As Single
    tmp = A : A = B : B = tmp
  End Sub

  Private Sub Assign(ByVal A As Single, ByVal B As Single)
    If A > B Then intMax = A : intMin = B Else intMax = B : intMin = A
  End Sub

  ''' <summary>
  ''' The Single bounds are widened to Double for the inclusive comparison with s.
  ''' </summary>
  Public Function Contains(ByVal s As Double) As Boolean
    If s >= intMin AndAlso s <= intMax Then Return True
    Return False
  End Function

  ''' <summary>
  ''' With EncodeMultiplos, each bound is written by Multiplos with 6 digits and a metric prefix;
  ''' otherwise it is plain Single text. Either form uses "; " as separator, and returnParentesis
  ''' adds the outer parentheses.
  ''' </summary>
  Public Overloads Function ToString(ByVal EncodeMultiplos As Boolean, ByVal returnParentesis As Boolean) As String
    Dim StrTmp As String
    If EncodeMultiplos Then
      ' Converting through the Single's text gives the Double its short decimal form. For example,
      ' 0.1 stays 0.1 instead of widening to 0.100000001490116.
      StrTmp = BVStrMath.Multiplos(CDbl(intMin.ToString), 6, BVStrMath.TypeOfDecimales.TCifrasSignificativas) + "; " + BVStrMath.Multiplos(CDbl(intMax.ToString), 6, BVStrMath.TypeOfDecimales.TCifrasSignificativas)
    Else
      StrTmp = intMin.ToString + "; " + intMax.ToString
    End If
    If returnParentesis Then StrTmp = "(" + StrTmp + ")"
    Return StrTmp
  End Function

  Public Overrides Function ToString() As String
    ' Default text is the plain form in parentheses, such as "(0; 1)".
    Return ToString(False, True)
  End Function


  'Acepta como válidos extractos del tipo "(1;100)"
  Public Function Parse(ByVal str As String) As Boolean
    Dim strMin, strMax, strTmp As String
    Try
      str = str.Trim
      If Left(str, 1) = "(" And Right(str, 1) = ")" Then
        strTmp = Mid(str, 2, str.Length - 2)
      Else
        strTmp = str
      End If
      If strTmp.Contains(";") Then
        strMin = strTmp.Remove(strTmp.IndexOf(";"))
        strMin = BVStrMath.DecodeMultiplos(strMin)
        If BVStrMath.Error Then Return False
        If IsNumeric(strMin) Then
          strMax = strTmp.Substring(strTmp.IndexOf(";") + 1)
          strMax = BVStrMath.DecodeMultiplos(strMax)
          If BVStrMath.Error Then Return False
          If IsNumeric(strMax) Then
            ' CSng keeps fractional bounds, so "(0.5;2k)" becomes (0.5;2000), where Range.Parse
            ' would round the lower bound to 0.
            Assign(CSng(strMin), CSng(strMax))
            Return True
          Else
            Return False
          End If
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Follows the same steps as the instance Parse, without trimming, and writes into rng only on
  ''' success.
  ''' </summary>
  Shared Function Parse(ByVal str As String, ByRef rng As RangeF) As Boolean
    Dim strMin, strMax, strTmp As String
    Try
      If Left(str, 1) = "(" And Right(str, 1) = ")" Then
        strTmp = Mid(str, 2, str.Length - 2)
      Else
        strTmp = str
      End If
      If strTmp.Contains(";") Then
        strMin = strTmp.Remove(strTmp.IndexOf(";"))

        strMin = BVStrMath.DecodeMultiplos(strMin)
        If BVStrMath.Error Then Return False
        If IsNumeric(strMin) Then
          strMax = strTmp.Substring(strTmp.IndexOf(";") + 1)

          strMax = BVStrMath.DecodeMultiplos(strMax)
          If BVStrMath.Error Then Return False
          If IsNumeric(strMax) Then
            rng.Assign(CSng(strMin), CSng(strMax))
            Return True
          Else
            Return False
          End If
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      Return False
    End Try
  End Function


  ''' <summary>
  ''' RangeF values are equal only when both Single bounds match exactly.
  ''' </summary>
  Public Shared Operator <>(ByVal R1 As RangeF, ByVal R2 As RangeF) As Boolean
    If R1.Max = R2.Max AndAlso R1.Min = R2.Min Then Return False Else Return True
  End Operator

  Public Shared Operator =(ByVal R1 As RangeF, ByVal R2 As RangeF) As Boolean
    If R1.Max <> R2.Max OrElse R1.Min <> R2.Min Then Return False Else Return True
  End Operator

End Structure

#End Region
