' Represents a two-dimensional integer area as a pair of Range values, one for X and one for Y,
' and converts it to and from "x : y" text and a System.Drawing.Rectangle. ToString joins the two
' ranges with " : ", and Parse splits on the colon and hands each half to Range.Parse.
' AreaConverter, attached through the TypeConverter attribute, sends string conversions through
' these two methods so the structure can be edited as text.
Imports System.Drawing

<System.ComponentModel.TypeConverter(GetType(AreaConverter))> _
Public Structure Area
    Private Xr As Range
    Private Yr As Range
    Sub New(ByVal xRange As Range, ByVal yRange As Range)
        Me.Xr = xRange
        Me.Yr = yRange
    End Sub

    ''' <summary>
    ''' On a parse failure the error is only reported through MessageManager and no exception is
    ''' thrown, so both ranges keep their default values.
    ''' </summary>
    Sub New(ByVal Expresion As String)
        If Parse(Expresion) = False Then
            CYSANEX.Core.MessageManager.Send(GetType(Range).ToString, New CYSANEX.Core.MessageEventArgs("Invalid range expresion", CYSANEX.Core.MessageEventArgs.EMessageType.Error))

        End If
    End Sub

    Public Property XRange() As Range
        Get
            Return Xr
        End Get
        Set(ByVal value As Range)
            Xr = value
        End Set
    End Property

    Public Property YRange() As Range
        Get
            Return Yr
        End Get
        Set(ByVal value As Range)
            Yr = value
        End Set
    End Property

    ''' <summary>
    ''' The setters write into the Xr and Yr fields directly, so the new bound is stored on this
    ''' Area itself.
    ''' </summary>
    Public Property XMax() As Integer
        Get
            Return Me.Xr.Max
        End Get
        Set(ByVal value As Integer)
            Me.Xr.Max = value
        End Set
    End Property
    Public Property XMin() As Integer
        Get
            Return Me.Xr.Min
        End Get
        Set(ByVal value As Integer)
            Me.Xr.Min = value
        End Set
    End Property

    Public Property YMax() As Integer
        Get
            Return Me.Yr.Max
        End Get
        Set(ByVal value As Integer)
            Me.Yr.Max = value
        End Set
    End Property
    Public Property YMin() As Integer
        Get
            Return Me.Yr.Min
        End Get
        Set(ByVal value As Integer)
            Me.Yr.Min = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when either range reports IsNull.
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
    ''' Override string converter
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Xr.ToString & " : " & Me.Yr.ToString
    End Function

    ''' <summary>
    ''' Only text with exactly one colon is tried, so "a : b" gives two parts while "a" or "a : b :
    ''' c" return False at once. Both halves are parsed into locals, and the fields are written only
    ''' after both succeed, so a failed call leaves the current ranges unchanged.
    ''' </summary>
    Public Function Parse(ByVal str As String) As Boolean
        Dim s() As String = Split(str, ":")
        If s Is Nothing Then
            Return False
        ElseIf s.Length <> 2 Then
            Return False
        End If
        Dim xRng As Range
        Dim yRng As Range
        If xRng.Parse(s(0)) = False OrElse yRng.Parse(s(1)) = False Then Return False
        Xr = xRng
        Yr = yRng
        Return True
    End Function

    Public Function ToRectangle() As System.Drawing.Rectangle
        ' Left and top come from the two Min values, and width and height come from each range's
        ' dx.
        Return New System.Drawing.Rectangle(Me.Xr.Min, Me.Yr.Min, Me.Xr.dx, Me.Yr.dx)
    End Function


    ''' <summary>
    ''' Returns True when both ranges compare equal. Otherwise the operator ends without a Return
    ''' and yields the Boolean default, False.
    ''' </summary>
    Public Shared Operator =(ByVal A As Area, ByVal B As Area) As Boolean
        If A.XRange = B.XRange AndAlso A.YRange = B.YRange Then
            Return True
        End If
    End Operator
    ''' <summary>
    ''' When both ranges match, the operator falls through to the default, False.
    ''' </summary>
    Public Shared Operator <>(ByVal A As Area, ByVal B As Area) As Boolean
        If A.XRange <> B.XRange OrElse A.YRange <> B.YRange Then
            Return True
        End If
    End Operator

End Structure

''' <summary>
''' TypeConverter de string a Area
''' </summary>
Public Class AreaConverter
    Inherits System.ComponentModel.StringConverter

    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then Return True
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    ''' <summary>
    ''' String input is parsed into a fresh Area. If Parse returns False or throws, or the value is
    ''' not a string, the value goes to StringConverter.ConvertFrom instead.
    ''' </summary>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        Dim rt As Area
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
            ' The value is cast to Area, and its " : " separated text is the form that Parse
            ' splits apart again.
            Dim u As Area = value
            Return u.ToString
        Else
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If

    End Function

End Class
