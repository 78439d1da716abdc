''' <summary>
''' Declares the evaluation contracts: real to real and its inverse, real to complex, and complex to
''' complex. IFunction adds a name and a text form to complex evaluation. ICurve adds a real
''' parameter range to complex evaluation.
''' </summary>
Public Interface ICalcS
  Function Calc(ByVal s As Double) As Double
End Interface

Public Interface IInvCalcS
  Function InvCalc(ByVal s As Double) As Double
End Interface

Public Interface ICalcSC
  Function Calc(ByVal s As Double) As ComplexUndefinied
End Interface

Public Interface ICalcU
  Function Calc(ByVal s As ComplexUndefinied) As ComplexUndefinied
End Interface

Public Interface IFunction
		Inherits CYSANEX.Core.INameable, ICalcU
  Overloads Function ToString() As String

End Interface


Public Interface ICurve
  ReadOnly Property Range() As RangeF
  Function Calc(ByVal s As Double) As ComplexUndefinied
End Interface
