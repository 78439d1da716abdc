Public Interface IScaleBase
    '// základní funkce pro množství zdrojů dat
    '// definovat v derivované třídě např. pomocí Property xMin
    Property Min() As Single
    '// definovat v derivované třídě např. pomocí Property xMax
    Property Max() As Single
End Interface

Public Interface IScaleReset '// Interface pro reset:
    ''' <summary>
    ''' Max comes before Min, the reverse of the Min and Max order in IScaleBase.
    ''' </summary>
    Sub Reset(ByVal Max As Single, ByVal Min As Single)
    '// nemá návratovou hodnotu Max-Min=Nula !!!
End Interface

Public Interface IScaleStorage
    '// Pragmentední uložení dat
    Function StorageMax(ByVal S As Single) As Boolean
    Function StorageMax(ByVal CU As CYSANEX.Math.ComplexUndefinied) As Boolean
End Interface

Public Interface IScaleScreen
    ReadOnly Property ScreenMax() As Single
    ReadOnly Property ScreenMin() As Single
    ''' <summary>
    ''' Example: Min 2 and Max 10 give ScreenDY 0.125 and ScreenOffset -0.25, so 2 maps to 0 and 10
    ''' to 1.
    ''' </summary>
    ReadOnly Property ScreenDY() As Single ' = 1 / (Max - Min)
    ReadOnly Property ScreenOffset() As Single ' = -Min * ScreenDY
    ''' <summary>
    ''' Takes Int32 bounds, while Reset in IScale takes Single ones.
    ''' </summary>
    Sub ResetScreen(ByVal ScrMax As Int32, ByVal ScrMin As Int32)
End Interface

Public Interface IScaleCalc
    Function Calc(ByVal Value As Single) As Single
    Function CalcInv(ByVal Value As Single) As Single     '// inversní kalkulace Calc(CalcInv(v))=v
End Interface

Public Interface IScaleInfo
    ReadOnly Property OriginOrdinate() As Single '// vypočítá Y:= f(0)
    ReadOnly Property GetDY() As Single
    ReadOnly Property Scale() As Single
    ReadOnly Property Offset() As Single
End Interface

Public Interface IScale
    Inherits IScaleBase, IScaleCalc, IScaleScreen, IScaleInfo
    ''' <summary>
    ''' Max again comes before Min, for both data and screen bounds.
    ''' </summary>
    Sub Reset(ByVal Max As Single, ByVal Min As Single, ByVal ScrMax As Single, ByVal ScrMin As Single)
End Interface

Public Interface IScaleEvent
    '// Interface pro vyvolání události Změny x
    Event OnInternalDataChanged(ByVal sender As Object, ByVal e As ScaleEventArgs)

End Interface
