    ''' <summary>
    ''' Interfase que describe un miembro que puede ser 
    ''' serializado para enviar 
    ''' </summary>
    ''' <remarks>Esta interfase permite definir las propiedades 
    ''' basicas de cualquier miembro que puede ser enviado de IServer
    ''' al EngineServer
    ''' </remarks>
Public Interface ISpaceable
    Inherits INameable
#Region "public properties"
    ''' <summary>
    ''' Namespace al que pertenece
    ''' </summary>
    ''' <remarks></remarks>
    Property [NameSpace]() As String
    ''' <summary>
    ''' La ruta completa que contiene el namespace y el nombre
    ''' </summary>
    ''' <remarks></remarks>
    ReadOnly Property FullName() As String

#End Region
End Interface
