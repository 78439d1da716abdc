' Extends Singularity with a displayable icon chosen from four images: pole or zero, each either
' alone or linked to a conjugate. Initialize loads the icons from resources embedded beside the
' type. The deserializing constructor calls Initialize again, so a restored object has its images.
' Clone and GetConjugate are redefined so that copies stay GraphicsSingularity instances rather
' than plain singularities.
Imports CYSANEX.Core
Imports CYSANEX.Utilitys
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Math

<Serializable()> Public Class GraphicsSingularity : Inherits Singularity : Implements IIconnable

    Protected intZeroIco As Icon
    Protected intPoleIco As Icon
    Protected intPoleConjIco As Icon
    Protected intZeroConjIco As Icon

#Region " Propiedades "

    <Browsable(False)> _
    Property Icon() As Icon Implements IIconnable.Icon
        Get
            ' Any type other than Polo gets a zero image. The choice is recomputed on each read,
            ' so linking or unlinking a conjugate changes the icon returned.
            If SingularitieType = SingType.Polo Then
                If Conjugate Is Nothing Then
                    Return intPoleIco
                Else
                    Return intPoleConjIco
                End If
            Else
                If Conjugate Is Nothing Then
                    Return intZeroIco
                Else
                    Return intZeroConjIco
                End If

            End If
        End Get
        Set(ByVal Value As Icon)
            ' A Nothing value is ignored. Otherwise the image goes only to the slot that matches
            ' the current type and conjugate link, and the other three slots keep their images.
            If Not Value Is Nothing Then
                If SingularitieType = SingType.Polo Then
                    If Conjugate IsNot Nothing Then
                        intPoleConjIco = Value
                    Else
                        intPoleIco = Value
                    End If
                Else
                    If Conjugate IsNot Nothing Then
                        intZeroConjIco = Value
                    Else
                        intZeroIco = Value
                    End If
                End If
            End If
        End Set
    End Property

#End Region
#Region " Public Overloads"

    Public Overrides Function Clone() As Object
        ' Only the value, order and pole flag are passed on, so the copy has no conjugate link and
        ' gets a fresh name from the base constructor.
        If SingularitieType = SingType.Polo Then
            Return New GraphicsSingularity(intValue, intOrder, True)
        Else
            Return New GraphicsSingularity(intValue, intOrder, False)
        End If
    End Function

    Public Overrides Function GetConjugate() As Singularity
        Dim tmpObject As Singularity

        tmpObject = CType(Clone(), Singularity)
        ' The clone has no partner, so negating its imaginary part leaves this instance and any
        ' linked conjugate unchanged.
        tmpObject.Imaginary = -tmpObject.Imaginary

        Return tmpObject
    End Function

#End Region
#Region " Overrides "

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        ' Icon(Type, String) looks each named file up among the assembly's embedded resources,
        ' scoped by this type's namespace.
        intZeroIco = New Icon(Me.GetType, "Cero3D.ico")
        intPoleIco = New Icon(Me.GetType, "Pole3D.ico")
        intZeroConjIco = New Icon(Me.GetType, "CerosConj.ico")
        intPoleConjIco = New Icon(Me.GetType, "PolosConj.ico")

    End Sub

#End Region
#Region " Constructores "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Real As Single, ByVal Imaginary As Single)
        MyBase.New(Real, Imaginary)
    End Sub

    Public Sub New(ByVal Value As ComplexUndefinied)
        MyBase.New(Value)
    End Sub

    Public Sub New(ByVal Value As ComplexUndefinied, ByVal order As Integer, ByVal IsPole As Boolean)
        MyBase.New(Value, order, IsPole)

    End Sub

    Public Sub New(ByVal Real As Single, ByVal Imaginary As Single, ByVal order As Integer, ByVal IsPole As Boolean)
        MyBase.New(Real, Imaginary, order, IsPole)

    End Sub

    Public Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        Initialize()
    End Sub

#End Region


End Class
