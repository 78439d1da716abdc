' Models a singularity, a pole or another SingType kind, as a named complex-valued parameter with
' an order. It can be linked to a partner conjugate, and the link is two-way. Assigning Conjugate
' copies the partner's mirrored value, order and type and points the partner back. After that, the
' setters for real, imaginary, modulus, angle, value, order and type write the matching field on
' the partner directly. They write fields rather than properties, so updates do not bounce back
' and forth. Changes raise DataChanged on this instance only. The link, order and type also travel
' through serialization.
Imports CYSANEX.Core
Imports CYSANEX.Utilitys
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Math

<Serializable(), TypeConverter(GetType(SingularityConverter))> _
Public Class Singularity : Inherits Parameter : Implements ICloneable


    ''' <summary>
    ''' Order of the singularity. The Order setter refuses values below 1, and DecrementOrder stops
    ''' at 1.
    ''' </summary>
    Protected intOrder As Integer
    Protected intSingularitieType As SingType
    ''' <summary>
    ''' Partner conjugate, or Nothing when unlinked. IsConjugated, the icon choice in subclasses and
    ''' the comparison helpers all depend on it.
    ''' </summary>
    Protected intConjugate As Singularity


#Region "Propiedades "

    <Browsable(False)> _
    Public Property Conjugate() As Singularity
        Get
            Return intConjugate
        End Get
        Set(ByVal Value As Singularity)
            ' Assigning Nothing clears only this side of the link. A former partner keeps its own
            ' reference.
            intConjugate = Value
            If Not intConjugate Is Nothing Then
                ' This instance takes the partner's mirrored value, order and type, so the
                ' partner's state wins. For example, a partner at 2+3j makes this one 2-3j.
                intValue = intConjugate.ConjugateValue
                intOrder = intConjugate.intOrder
                intSingularitieType = intConjugate.SingularitieType
                ' The partner's field is set directly, not through its Conjugate property. The
                ' property would copy back to this instance and recurse without end.
                intConjugate.intConjugate = Me
            End If

            ' The event is raised even when the same partner is assigned again.
            RaiseDataChanged(New EventArgs)
        End Set
    End Property


    <Description("Orden de la singularidad"), Browsable(True), _
    Category("Value")> _
    Public Property Order() As Integer
        Get
            Return intOrder
        End Get

        Set(ByVal Value As Integer)
            ' A zero or negative order is rejected with an error message, and the order stays as
            ' it was.
            If Value > 0 Then
                If Value <> intOrder Then
                    intOrder = Value
                    If Not intConjugate Is Nothing Then
                        ' la condicion conjuagado la ponemos para que un reset no genere un loop infinito 
                        intConjugate.intOrder = Value
                    End If
                    RaiseDataChanged(New EventArgs)
                End If
            Else
                MessageManager.Send(Me, New MessageEventArgs("Order must be greater than zero", _
                MessageEventArgs.EMessageType.Err))
            End If
        End Set
    End Property

    <Description("Tipo de Singurlaridad"), Category("Value")> _
    Public Property SingularitieType() As SingType
        Get
            Return intSingularitieType
        End Get
        Set(ByVal Value As SingType)
            ' A value whose underlying number is 5 or more is ignored without any message.
            If CInt(Value) < 5 Then
                If Not intSingularitieType = Value Then
                    intSingularitieType = Value
                    If Not intConjugate Is Nothing Then
                        intConjugate.intSingularitieType = Value
                    End If
                    RaiseDataChanged(New EventArgs)
                End If

            End If
        End Set

    End Property

    <Browsable(False)> _
    Overridable ReadOnly Property ConjugateValue() As ComplexUndefinied
        Get
            Dim NewValue As ComplexUndefinied

            ' Returns this value with the imaginary part negated, which is the point mirrored
            ' across the real axis. Conjugate assignment reads it from the partner.
            NewValue = intValue
            NewValue.Imaginary = -NewValue.Imaginary
            Return NewValue
        End Get
    End Property


    <Browsable(False)> _
    Public ReadOnly Property IsConjugated() As Boolean
        Get
            ' Reports the link, not the geometry. A point off the real axis that has no partner
            ' still gives False.
            If intConjugate Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property IsComplex() As Boolean
        Get
            ' Only the imaginary part decides, so any point on the real axis, the origin included,
            ' is not complex.
            If intValue.Imaginary = 0 Then
                Return False
            Else
                Return True
            End If

        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property IsReal() As Boolean
        Get
            If intValue.Imaginary = 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property IsAtOrigin() As Boolean
        Get
            ' True only when both parts are exactly zero. No tolerance is applied.
            Return intValue.Real = 0 And intValue.Imaginary = 0
        End Get
    End Property


    <Browsable(False)> _
    Public ReadOnly Property IsImaginary() As Boolean
        Get
            ' Purely imaginary means a nonzero imaginary part with a real part of exactly zero, so
            ' the origin gives False.
            If Not intValue.Imaginary = 0 AndAlso intValue.Real = 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property


    <Description("Parte Real del valor complejo donde se halla de singularidad"), _
    Category("Value")> _
    Public Overrides Property Real() As Double

        Get
            Return intValue.Real
        End Get

        Set(ByVal Value As Double)
            ' The partner gets the real part unchanged, because conjugates differ only in the sign
            ' of the imaginary part.
            If Not intValue.Real = Value Then
                intValue.Real = Value
                If Not intConjugate Is Nothing Then
                    intConjugate.intValue.Real = intValue.Real
                End If
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property


    <Description("Parte Imaginaria del valor complejo donde se halla de singularidad"), _
    Category("Value")> _
    Public Overrides Property Imaginary() As Double

        Get
            Return intValue.Imaginary
        End Get
        Set(ByVal Value As Double)
            ' The partner gets the negated value so the pair stays mirrored. Setting 4 here gives
            ' -4 there.
            If Not intValue.Imaginary = Value Then
                intValue.Imaginary = Value
                If Not intConjugate Is Nothing Then
                    intConjugate.intValue.Imaginary = -Value
                End If
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property

    <Description("Modulo del valor complejo donde se halla de singularidad"), _
    Category("Value")> _
    Public Overrides Property [Module]() As Double

        Get

            Return intValue.Module
        End Get
        Set(ByVal Value As Double)
            ' Conjugates share the same modulus, so the partner gets the value unchanged.
            If Not intValue.Module = Value Then
                intValue.Module = Value
                If Not intConjugate Is Nothing Then
                    intConjugate.intValue.Module = Value
                End If
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property

    <Description("Argumento o Angulo del valor complejo donde se halla de singularidad"), _
   Category("Value")> _
    Public Overrides Property Angle() As Double
        Get
            Return intValue.Angle
        End Get
        Set(ByVal Value As Double)
            ' Mirroring negates the angle, so an angle of 0.5 here becomes -0.5 on the partner.
            If Not intValue.Angle = Value Then
                intValue.Angle = Value
                If Not intConjugate Is Nothing Then
                    intConjugate.intValue.Angle = -Value
                End If
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property

    <Description("Valor complejo donde se halla de singularidad"), _
        Category("Value")> _
        Public Overrides Property Value() As ComplexUndefinied
        Get
            Return intValue
        End Get
        Set(ByVal Value As ComplexUndefinied)
            ' An identical assignment neither touches the partner nor raises DataChanged.
            ' Otherwise the partner gets the result of GetConjugatedValue.
            If intValue <> Value Then
                intValue = Value
                If Not intConjugate Is Nothing Then
                    intConjugate.intValue = GetConjugatedValue()
                End If
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property BinomicToString() As String
        Get
            Return intValue.ToString
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property PolarToString() As String
        Get
            Return intValue.ToString(ETypeOfComplex.Polar)
        End Get
    End Property


    <Browsable(False), Category("Description Breve")> _
     Public Overrides Property BriefDescription() As String
        Get
            ' A description set explicitly on the base wins. Only an empty one falls back to a
            ' generated label, such as Pole: followed by the rectangular form.
            If MyBase.BriefDescription <> "" Then
                Return MyBase.BriefDescription
            Else

                ' Any type other than Polo is labelled as a zero.
                If intSingularitieType = SingType.Polo Then

                    Return "Pole: " & BinomicToString

                Else
                    Return "Zero: " & BinomicToString
                End If

            End If
        End Get
        Set(ByVal Value As String)
            MyBase.BriefDescription = Value
        End Set
    End Property

#End Region
#Region " Public Overloads"

    Public Sub IncrementOrder()
        ' There is no upper bound, and the event is raised on every call.
        intOrder += 1
        If Not intConjugate Is Nothing Then intConjugate.intOrder = intOrder ' as the Order setter does

        RaiseDataChanged(New EventArgs)
    End Sub

    Public Sub DecrementOrder()
        ' The order never drops below 1. A call made at order 1 only sends an advice message.
        If intOrder > 1 Then
            intOrder -= 1
            If Not intConjugate Is Nothing Then intConjugate.intOrder = intOrder
            RaiseDataChanged(New EventArgs)
        Else
            MessageManager.Send(Me, New MessageEventArgs("Order must be greater than Zero", MessageEventArgs.EMessageType.Advice))
        End If
    End Sub

    Public Overridable Function Clone() As Object Implements ICloneable.Clone
        ' The copy carries only the value, order and pole flag. It has no conjugate link and gets
        ' a fresh counter-based name, and any type other than Polo becomes Zero.
        If SingularitieType = SingType.Polo Then
            Return New Singularity(intValue, intOrder, True)
        Else
            Return New Singularity(intValue, intOrder, False)
        End If
    End Function


    Public Overridable Function GetConjugate() As Singularity
        Dim tmpObject As Singularity

        tmpObject = CType(Clone, Singularity)
        ' Negating through the property changes only the clone, because the clone has no partner
        ' to update.
        tmpObject.Imaginary = -tmpObject.Imaginary

        Return tmpObject

    End Function

#End Region
#Region "Papeletas"

    Public Function IsEqual(ByVal A As Singularity) As Boolean
        ' Needs an exact value match through ComplexUndefinied.IsEqual plus the same type.
        ' Conjugate links are not compared.
        If intValue.IsEqual(A.Value) Then
            If A.SingularitieType = SingularitieType Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Public Function IsConjugate(ByVal A As Singularity) As Boolean
        ' Tests A against this value's mirror image through ComplexUndefinied.IsConjugate, and
        ' also requires the same type.
        If intValue.IsConjugate(A.Value) Then
            If A.SingularitieType = intSingularitieType Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

#End Region
#Region " Constructores "

    Public Sub New()
        ' Each new instance is named S followed by the next value of the shared
        ' ParameterBase.intCounter.
        MyBase.New("Singularities", "S" & CStr( _
            ParameterBase.intCounter.Increment()))

        intValue = Nothing
        intOrder = 1
        ' With no arguments, the result is a pole of order 1 with an unset value.
        SingularitieType = SingType.Polo
    End Sub

    Public Sub New(ByVal Value As ComplexUndefinied)
        MyBase.New("Singularities", "S" & CStr( _
            ParameterBase.intCounter.Increment()))

        intValue = Value
        intOrder = 1
        SingularitieType = SingType.Polo
    End Sub

    Public Sub New(ByVal Value As ComplexUndefinied, ByVal order As Integer, ByVal IsPole As Boolean)
        MyBase.New("Singularities", "S" & CStr( _
            ParameterBase.intCounter.Increment()))

        intValue = Value
        ' The order goes through the Order setter, so an order below 1 sends an error message and
        ' intOrder keeps its initial 0.
        Me.Order = order

        ' The pole flag maps only to Polo or Zero. Other SingType values need the SingularitieType
        ' setter afterwards.
        If IsPole Then
            Me.SingularitieType = SingType.Polo
        Else
            Me.SingularitieType = SingType.Zero
        End If

    End Sub

    ''' <summary>
    ''' The Single parts are widened into a ComplexUndefinied and passed on, so this form shares the
    ''' chained constructor's naming and defaults.
    ''' </summary>
    Public Sub New(ByVal Real As Single, ByVal Imaginary As Single)
        Me.New(New ComplexUndefinied(Real, Imaginary))
    End Sub

    Public Sub New(ByVal Real As Single, ByVal Imaginary As Single, ByVal order As Integer, ByVal IsPole As Boolean)
        Me.New(New ComplexUndefinied(Real, Imaginary), order, IsPole)
    End Sub

#End Region

#Region "Serializable"
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

        ' Fields are read by the same names GetObjectData writes. Type and order come back as
        ' unsigned 32-bit integers and are converted.
        intSingularitieType = CType(CInt(info.GetUInt32("intSingularitieType")), SingType)
        intOrder = CInt(info.GetUInt32("intOrder"))
        ' The partner is restored through the formatter's object graph. When both sides are
        ' serialized together, each comes back pointing at the other.
        intConjugate = CType( _
            info.GetValue("intConjugate", GetType(Singularity)), _
        Singularity)


    End Sub

    ''' <summary>
    ''' The three names written here must match those read by the deserializing constructor. The
    ''' base then adds its own fields.
    ''' </summary>
    Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, _
                   ByVal context As Runtime.Serialization.StreamingContext)
        'hacer siempre 
        info.AddValue("intSingularitieType", intSingularitieType)
        info.AddValue("intOrder", intOrder)
        info.AddValue("intConjugate", intConjugate)

        MyBase.GetObjectData(info, context)

    End Sub
#End Region


End Class
