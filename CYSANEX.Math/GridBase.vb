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
        ' A whole multiple of the spacing, toward zero; CDec takes both as the decimals they show,
        ' so a value on the grid stays despite Single noise. Example: dx 0.1 gives -7.7 for -7.77.
        Return CSng(Fix(CDec(x) / CDec(dx)) * CDec(dx))
    End Function

    Public Function ConvertY(ByVal y As Single) As Single
        Return CSng(Fix(CDec(y) / CDec(dy)) * CDec(dy))
    End Function

    Public Sub New(ByVal RangeX As Single, ByVal RangeY As Single, ByVal Factor As Single)
        ' Example: a range of 10 with Factor 100 gives a spacing of 0.1.
        dx = RangeX / Factor
        dy = RangeY / Factor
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
