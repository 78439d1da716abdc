''' <summary>
''' Declares status codes, point and singularity kinds and increment modes, plus delegate signatures
''' that let operations on Single or ComplexUndefinied values be passed as values, some also taking
''' an ICalcS or ICalcU object, a Parameter or an accuracy.
''' </summary>
Public Enum TypeOfSystem
    ENone
    NoError
    Warning
    EUnknownError
    EOverFlow
    ENoImplemented
    EDividedForZero
    ECantBeNegative
    EThisIsLowerValue
    EThisIsBiggerValue
    EUndeterminate
End Enum
Public Enum VariableMain
    Real
    Imaginary
    UnKnown
End Enum
Public Delegate Function OperDelegateU(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As ComplexUndefinied
Public Delegate Function OperBinDelegate(ByVal s1 As Single, ByVal s2 As Single) As Single
Public Delegate Function OperSingleDelegate(ByVal s As Single) As Single
Public Delegate Function OperDelegateUU(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
Public Delegate Function OperDelegateFunctDep(ByVal s As Single, ByVal calcObj As ICalcS) As Single
Public Delegate Function OperDelegateDependentUU(ByVal calcObj As ICalcU) As ComplexUndefinied
Public Delegate Function OperDelegateDependentU(ByVal Z1 As ComplexUndefinied, ByVal calcObj As ICalcU) As ComplexUndefinied
Public Delegate Function OperDelegateDependentUFnAcc(ByVal Z1 As ComplexUndefinied, ByVal calcObj As ICalcU, ByVal Accuracy As Double) As ComplexUndefinied
''' <summary>
''' Takes the function to evaluate as an OperDelegateUU rather than an ICalcU object, plus a Double
''' accuracy.
''' </summary>
Public Delegate Function OperDelegateDependentUAcc(ByVal Z1 As ComplexUndefinied, ByVal Calcdelegate As OperDelegateUU, ByVal Accuracy As Double) As ComplexUndefinied
Public Delegate Function OperDelegateDependentP(ByVal P As Parameter, ByVal calcObj As ICalcU) As ComplexUndefinied
Public Enum PointDescriptor
    pNormal
    pPolo
    pCero
    pIndeterminated
    pUnknow
    pAngleRZeroIZero
    pZeroExpZero
    pOverflow
    pBranch
End Enum
Public Enum SingType
    Polo
    Zero
    ''' <summary>
    ''' Polo is 0 and Zero is 1. Setting this member to 10 makes BranchPoint 11 and leaves 2 to 9
    ''' unused.
    ''' </summary>
    AnaliticalPoint = 10
    BranchPoint
End Enum
''' <summary>
''' Uses TypeOfSystem's names in another order. NoError is 0 here but 1 there, so converting by
''' number does not keep the name.
''' </summary>
Public Enum TypeOfError
    NoError
    Warning
    ENone
    EUnknownError
    EOverFlow
    ENoImplemented
    EDividedForZero
    ECantBeNegative
End Enum
''' <summary>
''' Se emplea para incrementar una variable independiente: Time por ejemplo.
''' </summary>
Public Enum TypeOfIncrement
    ''' <summary>
    ''' Linear is 0, so an unassigned TypeOfIncrement reads as Linear.
    ''' </summary>
    Linear
    Exponential
    SameOrder
    LowExponential
    Degrees45
    PowerOf2
End Enum
