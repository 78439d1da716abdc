Imports System.Drawing
''' <summary>
''' Interfase que describe un miembro que puede poseer un icono
''' para utilizar en la interface
''' </summary>
''' <remarks></remarks>
Public Interface IIconnable

#Region "Properties"
    ''' <summary>
    ''' Representación Gráfica
    ''' </summary>
    ''' <remarks></remarks>
    Property Icon() As Icon
#End Region
End Interface
