' Holds two building blocks used with complex values and parameters. RealRegion tests a complex
' number against an interval using only its real part. IsInTo is true strictly inside the bounds
' and IsAtLimit only on an exact bound, so no value is both. RealParameter is a serializable
' parameter that holds one Single value and raises the base class's data-changed event when that
' value changes. It stores the value next to the base data when serialized.
Imports System.ComponentModel
Imports CYSANEX.Core


#Region "Region's"

Public Interface IComplexRegion
  Function IsInTo(ByVal c As ComplexUndefinied) As Boolean
  Function IsAtLimit(ByVal c As ComplexUndefinied) As Boolean
End Interface

Public Class RealRegion
  Implements IComplexRegion
  Protected intRegion As RangeF

  Sub New(ByVal Region As RangeF)
    intRegion = Region
  End Sub

  Public Function IsInTo(ByVal c As ComplexUndefinied) As Boolean Implements IComplexRegion.IsInTo
    If c.Real < intRegion.Max AndAlso c.Real > intRegion.Min Then Return True
    Return False
  End Function
  Public Function IsInTo(ByVal r As Double) As Boolean
    If r < intRegion.Max AndAlso r > intRegion.Min Then Return True
    Return False
  End Function
  Public Function IsAtLimit(ByVal c As ComplexUndefinied) As Boolean Implements IComplexRegion.IsAtLimit
    If c.Real = intRegion.Max OrElse c.Real = intRegion.Min Then Return True
    Return False
  End Function
End Class

#End Region


    <Serializable()> Public Class RealParameter
        Inherits ParameterBase

        Protected intValue As Single

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Name As String)
            MyBase.New(Name)
        End Sub

        <Category("Value")> Public Overridable Property Value() As Single
            Get
                Return intValue
            End Get
            Set(ByVal value As Single)
                ' The event fires only on a real change, so assigning the current value again
                ' raises nothing.
                If intValue <> value Then
                    intValue = value
                    RaiseDataChanged(New EventArgs)
                End If
            End Set
        End Property

        Public Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' Reads back the key that GetObjectData writes, after the base constructor has
            ' restored the base data.
            intValue = info.GetSingle("intValue")
        End Sub

        ''' <summary>
        ''' Stores Value under the key "intValue"; the base adds the name data and SetType records
        ''' the concrete runtime type, so a subclass is rebuilt as itself.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            info.AddValue("intValue", intValue)
            MyBase.GetObjectData(info, context)
        End Sub
    End Class
