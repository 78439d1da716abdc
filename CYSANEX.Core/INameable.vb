''' <summary>
''' Interfase que describe un objeto que tiene nombre
''' </summary>
''' <remarks></remarks>
Public Interface INameable
    ''' <summary>
    ''' Clave para poder definir y ubicar el objeto
    ''' serializado
    ''' </summary>
    ''' <remarks></remarks>
    Property Name() As String

End Interface
