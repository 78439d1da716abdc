''' <summary>
''' Example program: each complex number given as text on the command line ("3+j4", "-2 -j*1.5")
''' is parsed, kept in a Parameter and printed with its module, angle, square root and module in
''' engineering notation; then the sum and the product of all of them. MessageManager's messages
''' are printed as they come.
''' </summary>
Module Program

    Public Sub Main(ByVal args() As String)
        AddHandler MessageManager.SendMessage, AddressOf OnMessage
        Dim Sum As New ComplexUndefinied(0, 0), Product As New ComplexUndefinied(1, 0)
        For Each Text As String In args
            Dim Z As New ComplexUndefinied
            If Not Z.Parse(Text) Then
                Console.WriteLine("""" & Text & """ is not a complex number; skipped.")
                Continue For
            End If
            Dim P As New Parameter
            P.Value = Z
            Console.WriteLine(P.FullName & " = " & P.Value.ToString())
            Console.WriteLine("  module " & P.Value.Module & ", angle " & P.Value.Angle & " rad")
            Console.WriteLine("  square root " & BVMathFunctions.Sqr(P.Value).ToString())
            Console.WriteLine("  module " & BVStrMath.Multiplos(P.Value.Module, 2, BVStrMath.TypeOfDecimales.TCifrasSignificativas))
            Sum = Sum + P.Value
            Product = Product * P.Value
        Next
        Console.WriteLine("Sum = " & Sum.ToString())
        Console.WriteLine("Product = " & Product.ToString())
    End Sub

    Private Sub OnMessage(ByVal sender As Object, ByVal S As MessageEventArgs)
        Console.WriteLine("Message (" & S.MessageType.ToString() & ") from " & sender.ToString() & ": " & S.Message)
    End Sub

End Module
