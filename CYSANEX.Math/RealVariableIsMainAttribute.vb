' Marks a class with the main real variable it works on and reads that mark back at runtime.
' IsRealMain returns the attribute's value for objects implementing ICalcU. It returns UnKnown for
' any other object, or when the class carries no such attribute.
Imports System.Reflection

<AttributeUsage(AttributeTargets.Class)> _
Public Class RealVariableIsMainAttribute
    Inherits Attribute
    Public IsRealMainVariable As VariableMain

    Sub New(ByVal RealIsMainVar As VariableMain)
        IsRealMainVariable = RealIsMainVar
    End Sub

    Shared Function IsRealMain(ByVal o As Object) As VariableMain
        If TypeOf (o) Is ICalcU Then
            Dim Tp As Type = o.GetType
            ' Passing False skips attributes declared on base classes, so only the object's own
            ' class counts.
            Dim Tabs() = Tp.GetCustomAttributes(False)
            For Ind As Integer = 0 To Tabs.Length - 1
                If TypeOf (Tabs(Ind)) Is RealVariableIsMainAttribute Then
                    Return CType(Tabs(Ind), RealVariableIsMainAttribute).IsRealMainVariable
                End If
            Next
            Return VariableMain.UnKnown  'El objeto no tiene asignada la variable real principal.
        Else
            Return VariableMain.UnKnown
        End If
    End Function
End Class
