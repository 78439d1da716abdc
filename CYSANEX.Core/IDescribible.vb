'''<summary>
''' Interfase que describe un miembro que puede ser 
''' serializado para enviar 
''' </summary>
''' <remarks>Esta interfase permite definir las propiedades 
''' de cualquier miembro que puede ser enviado de IServer
''' al EngineServer
''' </remarks>
Public Interface IDescribible
    Inherits INameable
#Region "Properties"
    ''' <summary>
    ''' Descripcion Breve del miembro
    ''' </summary>
    ''' <remarks></remarks>
    Property BriefDescription() As String
    ''' <summary>
    ''' Descripcion Detallada del miembro
    ''' </summary>
    ''' <remarks></remarks>
    Property Description() As String

#End Region
End Interface
