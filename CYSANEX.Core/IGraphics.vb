Option Strict On
Option Explicit On 
#Region "Cuestiones Conocidas"
' * <cuestiones conocidas> * En la especificación del lenguaje UML la herencia múltiple
' tambien es soportada (He visto ejemplos) Para implementar este tipo de relaciones múltiples
' es mejor que las lcase que implementen la funcionalidad soporten las interfases respectivas,
' y crear interfases específicas. * de la cual heredara la clase, de esta forma se puede hacer herencia múltiple
#End Region


#Region "Public INTERFACES"
Public Interface IGraphics
    Inherits IGraphicsBase
    Sub [Refresh]()
End Interface

<CLSCompliant(True)> _
Public Interface IGraphicsBase
    Sub Redraw(ByVal sender As Object, _
                ByVal p As PaintEventArgs)
End Interface
#End Region
