''' <summary>
''' Interfase que sirve para definir objetos
''' que tengan que ser controlados por una 
''' Factory Class 
''' </summary>
''' <remarks></remarks>
Public Interface IIdentificable
    ''' <summary>
    ''' Identificación única de un 
    ''' Objeto
    ''' </summary>
    ''' <exception cref="System.NullReferenceException">
    ''' El Objeto no posee un Id por asingar
    ''' </exception>
    ''' 
    ReadOnly Property Id() As Integer
    ''' <summary>
    ''' Devuelve la cantidad de objetos creados 
    ''' mediante la Factory Class
    ''' </summary>
    ''' <remarks></remarks>
    ReadOnly Property Count() As Integer

End Interface
