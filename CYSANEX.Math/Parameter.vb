''' <summary>
''' Named parameter whose value is a complex number, built on ParameterBase for naming and change
''' notification. Each setter writes only when the new value differs from the current one, and only
''' then raises DataChanged, so listeners see real changes only. Serialization stores the value
''' under the key "intValue" next to the base class data, and the serialization constructor reads it
''' back under the same key.
''' </summary>
<Serializable()> _
Public Class Parameter

    Inherits ParameterBase

    ''' <summary>
    ''' A field rather than a property, so the part setters below change this stored copy in place
    ''' instead of a returned copy of the structure.
    ''' </summary>
    Protected intValue As ComplexUndefinied
    'It's better to use a complex number as Value to avoid conversions from real
    'to complex t become complex and posteriorly a alarm of imaginary value different from zero
    'as true Value


#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal Name As String)
        MyBase.New(Name)
    End Sub
    Public Sub New(ByVal [NameSpace] As String, ByVal Name As String)
        MyBase.New([NameSpace], Name)
    End Sub
#End Region


    <System.ComponentModel.Category("Value"), _
    System.ComponentModel.Description("Valor del Parámetro")> _
    Public Overridable Property Value() As ComplexUndefinied
        Get
            Return intValue
        End Get
        Set(ByVal Value As ComplexUndefinied)
            ' Uses the complex <> operator, so a new value equal in Real and Imaginary raises
            ' nothing even when its stored form differs.
            If intValue <> Value Then
                intValue = Value
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Valor de la parte real del Parámetro"), _
  System.ComponentModel.Category("Value")> _
    Public Overridable Property Real() As Double
        Get
            Return intValue.Real
        End Get
        Set(ByVal Value As Double)
            If intValue.Real <> Value Then
                ' Writes through intValue's own setter, which keeps intValue's stored form and
                ' converts if needed.
                intValue.Real = Value
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Valor de la parte imaginario del Parámetro"), _
System.ComponentModel.Category("Value")> _
    Public Overridable Property Imaginary() As Double
        Get
            Return intValue.Imaginary
        End Get
        Set(ByVal Value As Double)
            If intValue.Imaginary <> Value Then
                intValue.Imaginary = Value
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Value"), _
    System.ComponentModel.Description("Modelo del valor del Parámetro")> _
    Public Overridable Property [Module]() As Double
        Get
            Return intValue.Module
        End Get
        Set(ByVal Value As Double)
            If intValue.Module <> Value Then
                ' In binomial form this keeps the current angle and scales the length.
                intValue.Module = Value
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Argumento del Valor del Parámetro"), _
System.ComponentModel.Category("Value")> _
    Public Overridable Property Angle() As Double
        Get
            Return intValue.Angle
        End Get
        Set(ByVal Value As Double)
            ' Compared and written in the units of intValue's AngleType.
            If intValue.Angle <> Value Then
                intValue.Angle = Value
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property

#Region "Methods"

    Public Overridable Function GetConjugatedValue() As ComplexUndefinied
        Return intValue.GetConjugated
    End Function
#End Region


#Region "Serialization"
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        ' The key must match the one written in GetObjectData; the base constructor restores the
        ' name data first.
        Me.intValue = CType(info.GetValue("intValue", GetType(ComplexUndefinied)), ComplexUndefinied)

    End Sub

#End Region

#Region "ISerializable members"

    '===============================================
    'This procedure serializes properties of class
    'it usere constructor for serialization of classes 
    'in .NET Framework
    '===============================================
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Added before the base data; the base call also records the runtime type for
        ' deserialization.
        info.AddValue("intValue", intValue)
        MyBase.GetObjectData(info, context)
    End Sub


#End Region


End Class
