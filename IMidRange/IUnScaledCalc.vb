''' <summary>
''' Declares forward and inverse Double conversions: a single pair here, and separate X and Y pairs
''' in IUnScaledXYCalc.
''' </summary>
Public Interface IUnScaledCalc
    Function UCalcS(ByVal s As Double) As Double
    Function UInvCalcS(ByVal s As Double) As Double
End Interface

Public Interface IUnScaledXYCalc
    Function UCalcXS(ByVal s As Double) As Double
    Function UCalcYS(ByVal s As Double) As Double
    Function UInvCalcXS(ByVal s As Double) As Double
    Function UInvCalcYS(ByVal s As Double) As Double
End Interface
