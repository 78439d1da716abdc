Option Explicit On 

Public Class MessageEventArgs
    Inherits EventArgs

    Enum EMessageType
        Info
        Warning
        [Error]
        Excepcion
        ' Other names of the same four kinds.
        Exception = Excepcion
        Err = [Error]
        Information = Info
        Alarm = Warning
        Advice = Warning
    End Enum
    ''' <summary>
    ''' Describe el tipo de mensaje recibido
    ''' </summary>
    ''' <remarks></remarks>
    Public MessageType As EMessageType = EMessageType.Info

    ''' <summary>
    ''' Contiene el Mensaje que se quiere enviar
    ''' </summary>
    ''' <remarks></remarks>
    Public Message As String
    ''' <summary>
    ''' Constructor Basico, ya que por defecto los 
    ''' mensajes son informativos
    ''' </summary>
    ''' <param name="NewMessage">Mensaje a Enviar</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal NewMessage As String)
        [Message] = NewMessage
    End Sub
    ''' <summary>
    ''' Constructor Completo
    ''' </summary>
    ''' <param name="NewMessage">Mensaje a Enviar</param>
    ''' <param name="TypeOfMessage">Tipo de Mensaje</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal NewMessage As String, _
                    ByVal TypeOfMessage As EMessageType)
        MessageType = TypeOfMessage
        Message = NewMessage
    End Sub
End Class
''' <summary>
''' Clase del Componente Manager de mensajes del Sistema
''' </summary>
''' <remarks></remarks>
Public Class MessageManager

    Enum DebugMode
        None
        All
        Warnings
        Errors
        Exception
    End Enum
    ''' <summary>
    ''' Contiene el método de envío de mensajes
    ''' </summary>
    ''' <param name="sender">Objeto que envía el Mensaje</param>
    ''' <param name="S">Argumentos del Mensaje</param>
    ''' <remarks></remarks>
    Public Delegate Sub SendMessageEventHandler(ByVal sender As Object, ByVal S As MessageEventArgs)
    Public Shared Event SendMessage As SendMessageEventHandler

    Public Delegate Sub SendExcepcionMessageEventHandler(ByVal sender As Object, ByVal S As MessageEventArgs)
    Public Shared Event SendExcepcionMessage As SendExcepcionMessageEventHandler

    Protected Shared htbl As BVHashTable
    Protected Shared intDebug As DebugMode
    Shared Sub New()
        If htbl Is Nothing Then
            htbl = New BVHashTable()
            intDebug = DebugMode.All
        End If
    End Sub
    Public Shared Property Debug() As DebugMode
        Get
            Return intDebug
        End Get
        Set(ByVal Value As DebugMode)
            intDebug = Value
        End Set
    End Property
    ''' <summary>
    ''' Devuelve una Hastable con todos los mensajes 
    ''' enviados por los distintos componentes de Pictor
    ''' </summary>
    ''' <remarks>La clave de la hastable un String con el
    ''' nombre del objeto que envio el mensaje</remarks>
    Public Shared ReadOnly Property LastMessages() As ICollection
        Get
            Return htbl.Values
        End Get
    End Property
    ''' <summary>
    ''' Devuelve la coleccion de objetos que enviaron los 
    ''' mensajes
    ''' </summary>
    ''' <value></value>
    ''' <returns>Coleccion de objetos que enviaron Mensajes</returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property LastSenders() As ICollection
        Get
            Return htbl.Keys
        End Get
    End Property
    Public Shared ReadOnly Property Message(ByVal Sender As Object) _
    As MessageEventArgs
        Get
            If htbl.Contains(Sender) Then
                Return CType(htbl.Item(Sender), _
                    MessageEventArgs)
            Else
                Return New MessageEventArgs("No message")
            End If

        End Get
    End Property
    ''' <summary>
    ''' Envia un Mensaje
    ''' </summary>
    ''' <param name="sender">Objeto que envia el mensaje</param>
    ''' <param name="S">Argumentos del Mensaje</param>
    ''' <returns>Devuelve True el Modo de debug lo permite 
    ''' y se envio el evento. En caso de que el modo de debug
    ''' no lo permita o no se envio el evento.</returns>
    ''' <remarks></remarks>
    Public Shared Function Send(ByVal sender As Object, _
                                ByVal S As MessageEventArgs) As Boolean
        If htbl.Contains(sender) Then
            htbl.Remove(sender)
        End If
        htbl.Add(sender, S)
        If S.MessageType = MessageEventArgs.EMessageType.Excepcion Then
            RaiseEvent SendExcepcionMessage(sender, S)
        Else
            RaiseEvent SendMessage(sender, S)
        End If

        If CheckDebug(S) Then
            Return True
        Else
            Return Nothing
        End If
    End Function
    Protected Shared Function CheckDebug(ByVal S As MessageEventArgs) As Boolean
        If intDebug = DebugMode.All Then Return True
        ' Each mode lets its own kind and the graver kinds through.
        If S.MessageType = MessageEventArgs.EMessageType.Warning AndAlso intDebug = DebugMode.Warnings Then Return True
        If S.MessageType = MessageEventArgs.EMessageType.Error AndAlso intDebug >= DebugMode.Warnings AndAlso intDebug <= DebugMode.Errors Then Return True
        If S.MessageType = MessageEventArgs.EMessageType.Excepcion AndAlso intDebug >= DebugMode.Warnings Then Return True
    End Function
    Public Shared Function Send(ByVal senderName As String, _
                                ByVal S As MessageEventArgs) As Boolean
        If htbl.Contains(senderName) Then
            htbl.Remove(senderName)
        End If
        htbl.Add(senderName, S)
        If S.MessageType = MessageEventArgs.EMessageType.Excepcion Then
            RaiseEvent SendExcepcionMessage(senderName, S)
        Else
            RaiseEvent SendMessage(senderName, S)
        End If



        If CheckDebug(S) Then
            Return True
        Else
            Return Nothing
        End If
    End Function

End Class

''' <summary>
''' Componente que permite utilizar NameSpace en las clases
''' del sistema
''' </summary>
''' <remarks>
''' <para>
''' Una Namespace puede ser pensado como una categoria que 
''' facilita la agrupación de objetos del Sistema
''' </para>
'''    <para>Mediante la Propiedad de Namespace todos los objetos
''' que implementen ISpaseable podran tener un namespace
''' asignado</para>
'''   
''' </remarks>
Public Class NameSpaceManager

    Protected Friend Shared Htbl As Dictionary(Of String, NSMemberContainer)

    Shared Sub New()
        If Htbl Is Nothing Then Htbl = New Dictionary(Of String, NSMemberContainer)
    End Sub
    ''' <summary>
    ''' Devuelve la coleccion de los contendores de namespace del sistema
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NameSpacesContainers() As ICollection
        Get
            Return Htbl.Values
        End Get
    End Property
    ''' <summary>
    ''' Devuelve la coleccion de Namespaces del sistema
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NameSpaces() As ICollection
        Get
            Return Htbl.Keys
        End Get
    End Property
    Public Shared Property Item(ByVal [NameSpace] As String) As NSMemberContainer
        Get
            If Not Htbl.ContainsKey([NameSpace]) Then Return Nothing
            Return Htbl([NameSpace])
        End Get
        Set(ByVal Value As NSMemberContainer)
            If Htbl.ContainsKey([NameSpace]) Then _
                        Htbl([NameSpace]) = Value
        End Set
    End Property
    ''' <summary>
    ''' Remueve un Nameespace. Si el Namespace tiene miembros 
    ''' asociado a él no es posible removerlo
    ''' </summary>
    ''' <param name="NameSpace"></param>
    ''' <returns></returns>
    ''' <remarks>Utilizar la propiedad miembros de NSMemberContainer
    '''  para transferir los miembros de un namespace a otro
    ''' antes de ser removido</remarks>
    Public Shared Function Remove(ByVal [NameSpace] As String) As Boolean
        If Htbl.ContainsKey([NameSpace]) Then
            If Htbl([NameSpace]).Count = 0 Then
                Htbl([NameSpace]).Dispose()
                Htbl.Remove([NameSpace])
                Return True
            Else
                MessageManager.Send(GetType(NameSpaceManager), _
                    New MessageEventArgs("NameSpace " & [NameSpace] & " not empty can't be removed", _
                    MessageEventArgs.EMessageType.Error))
            End If
        Else
            MessageManager.Send(GetType(NameSpaceManager), _
                    New MessageEventArgs("NameSpace " & [NameSpace] & " dosn't exist", _
                    MessageEventArgs.EMessageType.Error))
        End If
        Return False
    End Function
    ''' <summary>
    ''' Agrega el objeto al Namespace correspondiente, si no 
    ''' existe el Namespace lo crea
    ''' </summary>
    ''' <param name="NewNameSpace"></param>
    ''' <returns>Namespaces al que se agrego el Objeto</returns>
    ''' <remarks></remarks>
    Public Shared Function Add(ByVal NewNameSpace As String) As NSMemberContainer
        If NewNameSpace Is Nothing OrElse NewNameSpace = "" _
        Then Throw New InvalidExpressionException("NameSpace can't be null or empty")
        If Htbl.ContainsKey(NewNameSpace) Then Return Htbl(NewNameSpace)

        Dim c As New NSMemberContainer(NewNameSpace)

        Htbl.Add(NewNameSpace, c)

        Return c


    End Function
    Public Shared Function Contains(ByVal [NameSpace] As String) As Boolean
        Return Htbl.ContainsKey([NameSpace])
    End Function
    Public Shared Function GetNameSpace(ByVal Name As String) As NSMemberContainer
        If Htbl.ContainsKey(Name) Then
            Return Htbl(Name)
        End If
    End Function
End Class

''' <summary>
''' Clases que contiene los miembros de un 
''' Namespace
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class NSMemberContainer
    Implements IDisposable
    Implements IIconnable
    Implements INameable
    Protected intNameSpace As String
    Protected ArrMembers As List(Of INameable)

    Public Event Disposing(ByVal sender As Object, ByVal e As System.EventArgs)
    Sub New()
        Initialize()
    End Sub
    Sub New(ByVal [NameSpace] As String)
        Initialize()
        Name = [NameSpace]
    End Sub
    Protected Sub Initialize()

        ArrMembers = New List(Of INameable)()
        ico = New System.Drawing.Icon(Me.GetType, "NameSpace.ico")
        intVisible = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        RaiseEvent Disposing(Me, New EventArgs)
        ArrMembers.Clear()
        ArrMembers = Nothing

        intNameSpace = Nothing
    End Sub
    ''' <summary>
    ''' Devuelve o cambia el nombre del namespaces
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Name() As String Implements INameable.Name
        Get
            Return intNameSpace
        End Get
        Set(ByVal Value As String)
            If Value <> "" AndAlso Not Value Is Nothing Then
                If intNameSpace <> Value Then

                    If Not NameSpaceManager.Contains(Value) Then
                        ' The manager then finds the container by its new name.
                        If intNameSpace IsNot Nothing AndAlso NameSpaceManager.Item(intNameSpace) Is Me Then
                            NameSpaceManager.Htbl.Remove(intNameSpace)
                            NameSpaceManager.Htbl.Add(Value, Me)
                        End If
                        intNameSpace = Value
                    Else
                        MessageManager.Send(Me, _
                            New MessageEventArgs("NameSpace " & Value & "Already exist", _
                            MessageEventArgs.EMessageType.Error))

                    End If
                End If
            Else
                Throw New Exception("No empty string is allowed")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Devuelve la cantidad de objetos pertenecientes a 
    ''' un namespaces en particular
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Count() As Integer
        Get
            Return ArrMembers.Count
        End Get
    End Property
    ''' <summary>
    ''' Determina si el NS es visible al usuario en el diseñador 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected intVisible As Boolean
    <System.ComponentModel.Browsable(False)> _
    Public Property Visible() As Boolean
        Get
            Return intVisible
        End Get
        Set(ByVal Value As Boolean)
            intVisible = Value
        End Set
    End Property
    ''' <summary>
    ''' Determina si es un Namespace del Sistema
    ''' </summary>
    ''' <remarks></remarks>
    Protected intSystem As Boolean
    <System.ComponentModel.Browsable(False)> _
    Public Property IsSystemNameSpace() As Boolean
        Get
            Return intSystem
        End Get
        Set(ByVal Value As Boolean)
            intSystem = Value
        End Set
    End Property
    ''' <summary>
    ''' Icono Gráfico representativo
    ''' </summary>
    ''' <remarks></remarks>
    Protected ico As System.Drawing.Icon
    <System.ComponentModel.Browsable(False)> _
    Public Property Icon() As System.Drawing.Icon Implements IIconnable.Icon
        Get
            Return ico
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            ico = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Members() As Object()
        Get
            Return ArrMembers.ToArray
        End Get
    End Property
    Public Function Add(ByVal o As INameable) As Boolean
        If ArrMembers.Contains(o) Then Return Nothing


        ArrMembers.Add(o)
        Return True
    End Function
    Public Function Remove(ByVal o As INameable) As Boolean
        If ArrMembers.Contains(o) Then
            ArrMembers.Remove(o)
            Return True
        End If
        Return Nothing
    End Function
    Public Function Contains(ByVal o As INameable) As Boolean
        Return ArrMembers.Contains(o)
    End Function

    ''' <summary>
    ''' Revisa si existe un elemento en la colección por su Nombre
    ''' </summary>
    ''' <param name="Name">Nombre del Miembro</param>
    ''' <returns> True si el miembro ya fue ingresado,
    ''' False si el Miembro no pertenece al NameSpace
    ''' </returns>
    ''' <remarks></remarks>
    Public Function Contains(ByVal Name As String) As Boolean
        Dim o As Object
        For Each o In ArrMembers.ToArray
            If o.Name = Name Then Return True
        Next
        Return Nothing
    End Function
End Class
''' <summary>
''' Clase que Encapsula la conexión con el NameSpaces
''' de Pictor y los mensajes a enviar
''' </summary>
''' <remarks>Necesita Tener el Atributo Public </remarks>
<Serializable()> _
Public Class Spaceable
    Implements ISpaceable
    Protected intName As String
    Protected Shared NSManager As NameSpaceManager
    Protected Shared MsManager As MessageManager
    Protected intNSMembers As NSMemberContainer

    Protected intParent As Object
    Sub New(ByVal parent As Object, ByVal [NameSpace] As String, _
                ByVal Name As String)
        Initialize()
        intNSMembers = NameSpaceManager.Add([NameSpace])
        Me.Name = Name
        intParent = parent
        intNSMembers.Add(CType(parent, INameable))
    End Sub
    Protected Sub Initialize()
        If NSManager Is Nothing Then
            NSManager = New NameSpaceManager
            MsManager = New MessageManager
        End If
    End Sub
    ''' <summary>
    ''' Getors de las propiedades mas importantes
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>

    ReadOnly Property MembersContainer() As NSMemberContainer
        Get
            Return intNSMembers
        End Get
    End Property

    ReadOnly Property Parent() As Object
        Get
            Return intParent
        End Get
    End Property
    <System.ComponentModel.Description("Nombre del Objeto")> _
    <System.ComponentModel.Category("Description")> _
    Property Name() As String Implements INameable.Name
        Get
            Return intName
        End Get
        Set(ByVal Value As String)
            If Value <> Nothing And Value <> "" Then
                If Not intNSMembers.Contains(Value) Then
                    intName = Value
                Else
                    MessageManager.Send(Me, _
                            New MessageEventArgs("object with same name " & Value & _
                            "exist in the nameSpace " & intNSMembers.Name, _
                            MessageEventArgs.EMessageType.Warning))
                End If
            Else
                Throw New NullReferenceException("Name can't be null")
            End If
        End Set
    End Property
    ReadOnly Property FullName() As String Implements ISpaceable.FullName
        Get
            Return intNSMembers.Name & "." & intName
        End Get
    End Property
    Property [NameSpace]() As String Implements ISpaceable.NameSpace
        Get
            Return intNSMembers.Name
        End Get
        Set(ByVal Value As String)
            If intNSMembers.Name <> Value Then
                If NameSpaceManager.Contains(Value) Then
                    Dim ns As NSMemberContainer = _
                        NameSpaceManager.Item(Value)
                    If Not ns.Contains(Name) Then
                        intNSMembers.Remove(CType(intParent, INameable))
                        intNSMembers = ns
                        intNSMembers.Add(CType(intParent, INameable))
                    Else
                        MessageManager.Send(Me, _
                                            New MessageEventArgs("object with same name exist in the nameSpace " & Value, _
                                                                MessageEventArgs.EMessageType.Warning))

                    End If
                Else
                    MessageManager.Send(Me, _
                                        New MessageEventArgs("NameSpace " & Value & _
                                                            "doesn't exist", _
                                                            MessageEventArgs.EMessageType.Warning))
                End If
            End If
        End Set
    End Property
    Function Contains(ByVal Name As String) As Boolean

        Return intNSMembers.Contains(Name)
    End Function
End Class
<Serializable()> _
Public Class SpaceableDescribible
    Inherits Spaceable
    Implements IDescribible
    Protected intBriefDesc As String
    Protected intDescription As String
    Sub New(ByVal parent As Object, ByVal [NameSpace] As String, _
                   ByVal Name As String)
        MyBase.New(parent, [NameSpace], Name)
    End Sub
    <System.ComponentModel.Category("Description")> _
    <System.ComponentModel.Description("Descripcion Breve")> _
    Public Property BriefDescription() As String Implements IDescribible.BriefDescription
        Get
            If intBriefDesc = "" Then
                Return Name
            End If
            Return intBriefDesc
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                intBriefDesc = ""
            Else
                intBriefDesc = Value
            End If

        End Set
    End Property
    <System.ComponentModel.Description("Descripcion Detallada")> _
    <System.ComponentModel.Category("Description")> _
    Public Property Description() As String Implements IDescribible.Description
        Get
            If intDescription = "" Then
                Return BriefDescription
            End If
            Return intDescription
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                intDescription = ""
            Else
                intDescription = Value
            End If
        End Set
    End Property
End Class
