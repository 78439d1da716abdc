''' <summary>
''' Holds the x and y grid spacing and snaps coordinates to it. GridUp and GridDown change both
''' spacings by a factor of ten.
''' </summary>
Public Class GridBase

    Private dx As Single 'Interpretamos que el grid esta Relleno solo 
    Private dy As Single 'Incrementos del espacio metrico 

    Public Overloads Property XSpace() As Single
        Get
            Return dx
        End Get
        Set(ByVal Value As Single)
            ' Zero and negative spacings are rejected because ConvertX and ConvertY take Log10 of
            ' the spacing.
            If Value > 0 Then
                dx = Value
            Else
                Throw New Exception("must be greater than Zero ")
            End If
        End Set
    End Property

    Public Overloads Property YSpace() As Single
        Get
            Return dy
        End Get
        Set(ByVal Value As Single)
            If Value > 0 Then
                dy = Value
            Else
                Throw New Exception("must be greater than Zero ")
            End If
        End Set
    End Property

    Public Sub GridDown()
        dx = dx / 10
        dy = dy / 10
    End Sub

    Public Sub GridUp()
        dx = dx * 10
        dy = dy * 10
    End Sub

    Public Function ConvertX(ByVal x As Single) As Single
        ' The rounding position comes from the rounded Log10 of the spacing. Example: dx 0.01
        ' passes 2 to RoundNumber.
        Return CSng(BVMathFunctions.RoundNumber(x, CInt(-System.Math.Log10(dx))))
    End Function

    Public Function ConvertY(ByVal y As Single) As Single
        Return CSng(BVMathFunctions.RoundNumber(y, CInt(-System.Math.Log10(dy))))
    End Function

    Public Sub New(ByVal RangeX As Single, ByVal RangeY As Single, ByVal Factor As Single)
        ' Example: a range of 10 with Factor 100 gives a spacing of 0.1.
        dx = CSng(RangeX / Factor)
        dy = CSng(RangeY / Factor)
        Initialize()
    End Sub

    Public Sub New(ByVal InitialDx As Single, ByVal InitialDy As Single)
        dx = InitialDx
        dy = InitialDy
        Initialize()
    End Sub

    Protected Sub Initialize()
    End Sub

End Class
