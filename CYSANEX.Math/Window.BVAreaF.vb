' Represents a two-dimensional area with Single precision as a pair of RangeF values, one for X
' and one for Y, and converts it to and from text and a System.Drawing.RectangleF. The text form
' "x : y" comes from ToString, which joins the two ranges with " : ", and Parse reverses it by
' splitting on the colon and giving each half to RangeF.Parse. AreaConverterf, bound through the
' TypeConverter attribute, runs string conversions through these same two methods. A second
' ToString overload passes two formatting flags through to RangeF.
Imports System.Drawing

<System.ComponentModel.TypeConverter(GetType(AreaConverterf))> _
Public Structure Areaf
    Private Xr As RangeF
    Private Yr As RangeF
    Sub New(ByVal xRange As RangeF, ByVal yRange As RangeF)
        Me.Xr = xRange
        Me.Yr = yRange
    End Sub

    ''' <summary>
    ''' A failed parse does not throw: it sends an error message through MessageManager, and the
    ''' ranges stay at their default values.
    ''' </summary>
    Sub New(ByVal Expresion As String)
        If Parse(Expresion) = False Then
            CYSANEX.Core.MessageManager.Send(GetType(Range).ToString, New CYSANEX.Core.MessageEventArgs("Invalid range expresion", CYSANEX.Core.MessageEventArgs.EMessageType.Error))
        End If
    End Sub

    Public Property XRange() As RangeF
        Get
            Return Xr
        End Get
        Set(ByVal value As rangeF)
            Xr = value
        End Set
    End Property

    Public Property YRange() As RangeF
        Get
            Return Yr
        End Get
        Set(ByVal value As rangeF)
            Yr = value
        End Set
    End Property

    ''' <summary>
    ''' Each bound setter assigns into the Xr or Yr field in place, so the change is kept on this
    ''' Areaf.
    ''' </summary>
    Public Property XMax() As Single
        Get
            Return Me.Xr.Max
        End Get
        Set(ByVal value As Single)
            Me.Xr.Max = value
        End Set
    End Property
    Public Property XMin() As Single
        Get
            Return Me.Xr.Min
        End Get
        Set(ByVal value As Single)
            Me.Xr.Min = value
        End Set
    End Property

    Public Property YMax() As Single
        Get
            Return Me.Yr.Max
        End Get
        Set(ByVal value As Single)
            Me.Yr.Max = value
        End Set
    End Property
    Public Property YMin() As Single
        Get
            Return Me.Yr.Min
        End Get
        Set(ByVal value As Single)
            Me.Yr.Min = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False only when neither range reports IsNull.
    ''' </summary>
    Public ReadOnly Property IsNull() As Boolean
        Get
            If Me.Xr.IsNull = False AndAlso Me.Yr.IsNull = False Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property


    ''' <summary>
    ''' Both flags are passed unchanged to each RangeF.ToString, and the results are joined with the
    ''' same " : " separator that Parse expects.
    ''' </summary>
    Public Overloads Function ToString(ByVal EncodeMultiplos As Boolean, ByVal returnParentesis As Boolean) As String
        Return Me.Xr.ToString(EncodeMultiplos, returnParentesis) & " : " & Me.Yr.ToString(EncodeMultiplos, returnParentesis)
    End Function
    ''' <summary>
    ''' Override string converter
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Xr.ToString & " : " & Me.Yr.ToString
    End Function

    ''' <summary>
    ''' Splitting on ":" must yield exactly two parts. For example, "a : b" goes on to RangeF.Parse,
    ''' while text with no colon or with two colons returns False. The fields are assigned only
    ''' after both halves parse, so on failure the existing ranges remain.
    ''' </summary>
    Public Function Parse(ByVal str As String) As Boolean
        Dim s() As String = Split(str, ":")
        If s Is Nothing Then
            Return False
        ElseIf s.Length <> 2 Then
            Return False
        End If
        Dim xRng As RangeF
        Dim yRng As RangeF
        If xRng.Parse(s(0)) = False OrElse yRng.Parse(s(1)) = False Then Return False
        Xr = xRng
        Yr = yRng
        Return True
    End Function

    Public Function ToRectangleF() As System.Drawing.RectangleF
        ' The rectangle is placed at the two Min values, and its width and height are the dx of
        ' the X and Y ranges.
        Return New System.Drawing.RectangleF(Me.Xr.Min, Me.Yr.Min, Me.Xr.dx, Me.Yr.dx)
    End Function


    ''' <summary>
    ''' If the ranges are not both equal, control reaches End Operator with no Return, and the
    ''' result is False.
    ''' </summary>
    Public Shared Operator =(ByVal A As Areaf, ByVal B As Areaf) As Boolean
        If A.XRange = B.XRange AndAlso A.YRange = B.YRange Then
            Return True
        End If
    End Operator

    ''' <summary>
    ''' Returns True as soon as either range differs. Otherwise it falls through to the Boolean
    ''' default, False.
    ''' </summary>
    Public Shared Operator <>(ByVal A As Areaf, ByVal B As Areaf) As Boolean
        If A.XRange <> B.XRange OrElse A.YRange <> B.YRange Then
            Return True
        End If
    End Operator
End Structure

''' <summary>
''' TypeConverter de string a Areaf
''' </summary>
Public Class AreaConverterf
    Inherits System.ComponentModel.StringConverter

    ''' <summary>
    ''' Reports String as a supported source and leaves other types to StringConverter.
    ''' </summary>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then Return True
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    ''' <summary>
    ''' Only string input is parsed, into a default Areaf. A False result from Parse, an exception,
    ''' or input that is not a string all fall back to StringConverter.ConvertFrom with the original
    ''' value.
    ''' </summary>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        Dim rt As Areaf
        If TypeOf (value) Is String Then
            Try
                If rt.Parse(value) Then
                    Return rt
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
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object

        If destinationType Is GetType(String) Then
            ' The value is assumed to be an Areaf, and the parameterless ToString supplies the
            ' text that ConvertFrom can parse back.
            Dim u As Areaf = value
            Return u.ToString
        Else
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If

    End Function

End Class
