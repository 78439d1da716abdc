''' <summary>
''' Compares singularities by position and type, either exactly or within a tolerance. It also
''' classifies how two of them relate once their conjugate links are taken into account. The
''' tolerance is a non-negative margin. ErrorMarginIsPorcentual decides whether the margin is a
''' percentage of the reference singularity's modulus or an absolute distance.
''' </summary>
Public Class LaplaceTools
    Private intErrorMargin As Single = 0 'Porcentual o Absoluto 
    Private intErrorMarginIsPorcentual As Boolean = True

#Region " Propiedades"

    Property ErrorMargin() As Single
        Get
            Return intErrorMargin
        End Get
        Set(ByVal Value As Single)
            ' A negative margin is dropped silently and the previous value is kept.
            If Value >= 0 Then
                intErrorMargin = Value
            End If
        End Set
    End Property

    Property ErrorMarginIsPorcentual() As Boolean
        Get
            Return intErrorMarginIsPorcentual
        End Get
        Set(ByVal Value As Boolean)
            intErrorMarginIsPorcentual = Value
        End Set
    End Property

#End Region 'porcentaje o resultado' 
#Region " comparaciones de Grupos "

    'Compara en Rango 
    Public Function CompareRange(ByVal S1 As Singularity, _
        ByVal S As Singularity) As Boolean
        ' A percentage margin is scaled by the modulus of the second argument. For example, a
        ' margin of 5 with a modulus of 20 gives an absolute tolerance of 1.
        If ErrorMarginIsPorcentual Then
            Return BVMathFunctions.CompareRange(S1.Value, S.Value, intErrorMargin * S.Module * 0.01)
        Else
            Return BVMathFunctions.CompareRange(S1.Value, S.Value, intErrorMargin)
        End If
    End Function

    Public Function IsEqual(ByVal A As Singularity, ByVal B As Singularity) As Boolean
        ' Equality needs both the same complex value and the same kind, pole or zero. Conjugate
        ' links play no part here.
        If A.Value.IsEqual(B.Value) Then
            If A.SingularitieType = B.SingularitieType Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Public Function IsConjugate(ByVal A As Singularity, ByVal B As Singularity) As Boolean
        ' The values must mirror each other across the real axis, and the two singularities must
        ' also be the same kind.
        If A.Value.IsConjugate(B.Value) Then
            If A.SingularitieType = B.SingularitieType Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Outcomes of CompareSings. They say whether two singularities coincide or mirror each other,
    ''' whether both are linked to conjugates, and whether their kinds differ.
    ''' </summary>
    Public Enum ESingCompareResult
        None
        Equal
        Conjugated
        ConjugatedAndApareated
        ConjugatedAndApareatedAndCancelated
        ConjugatedButDisApareated
        Cancelated
    End Enum

    Public Function CompareSings(ByVal A As Singularity, _
                        ByVal B As Singularity) As ESingCompareResult
        ' Equal values where exactly one side is linked do not return here. They fall through to
        ' the conjugate test below.
        If A.Value.IsEqual(B.Value) Then
            If A.IsConjugated = False AndAlso B.IsConjugated = False Then
                Return ESingCompareResult.None
            ElseIf A.IsConjugated AndAlso B.IsConjugated Then
                If A.SingularitieType = B.SingularitieType Then
                    Return ESingCompareResult.Equal
                Else
                    Return ESingCompareResult.Cancelated
                End If
            End If
        End If


        ' Mirrored values are split by link state: both linked, neither linked, or just one
        ' linked. Only the both-linked case also compares pole against zero.
        If A.Value.IsConjugate(B.Value) Then
            If A.IsConjugated AndAlso B.IsConjugated Then
                If A.SingularitieType = B.SingularitieType Then
                    Return ESingCompareResult.ConjugatedAndApareated
                Else
                    Return ESingCompareResult.ConjugatedAndApareatedAndCancelated
                End If
            ElseIf Not A.IsConjugated AndAlso Not B.IsConjugated Then
                Return ESingCompareResult.Conjugated
            Else
                Return ESingCompareResult.ConjugatedButDisApareated
            End If
        End If

        ' Reached when the values are neither equal nor conjugate, or when equal values have
        ' exactly one linked side that does not also pass the conjugate test.
        Return ESingCompareResult.None
    End Function

#End Region

End Class
