''' <summary>
''' A shared source of ids: Increment advances it and returns the new value, Count gives the
''' current one.
''' </summary>
Public Class Counter
    Protected intCount As Long

    Public Function Increment() As Long
        intCount += 1
        Return intCount
    End Function

    Public ReadOnly Property Count() As Long
        Get
            Return intCount
        End Get
    End Property
End Class
