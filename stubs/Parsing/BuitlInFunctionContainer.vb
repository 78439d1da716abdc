' Stand-in for BuitlInFunctionContainer of the expression parser (CYSANEX.TopLevel.Parsing), which
' is not among these files. It holds only what InteliSense and Editor read: the name a function is
' matched and written by, and whether it is a property collection (written without a ")").
' Compiled into the controls library (CYSANEX.Controls/CYSANEXControls.vbproj).
Namespace Global.CYSANEX.TopLevel.Parsing
    Public Class BuitlInFunctionContainer
        Public Enum EOperatorType
            [Function]
            PropertyCollection
        End Enum

        Public FunctionStringComparer As String
        Public OperatorType As EOperatorType
    End Class
End Namespace
