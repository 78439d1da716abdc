Public Class SmokeTests
    <Fact>
    Public Sub CounterIncrements()
        Dim c As New Counter
        Assert.Equal(1L, c.Increment())
    End Sub
End Class
