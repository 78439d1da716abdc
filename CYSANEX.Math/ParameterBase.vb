' Base for named, described parameters that share one counter and one list of used names across
' every instance and subclass. Each constructor makes sure the shared objects exist, builds a
' SpaceableDescribible that holds namespace, name and descriptions, and registers the name. The
' Name setter keeps the shared list in step when a name changes. Subclasses report value changes
' through RaiseDataChanged, which raises the interface's DataChanged event, and only the
' SpaceableDescribible is serialized.
Imports CYSANEX.Core

<Serializable()> _
Public MustInherit Class ParameterBase : Inherits SerializableBlock

    Implements ISpaceable, CYSANEX.Core.IDataChangeEvent, CYSANEX.Core.IDescribible

    ''' <summary>
    ''' Holds name, namespace and descriptions; every name and description property delegates to it,
    ''' so it must be built before any of them are read.
    ''' </summary>
    Protected intSpaceDec As SpaceableDescribible
    ''' <summary>
    ''' Shared by all instances; only the parameterless constructor increments it, to build default
    ''' names.
    ''' </summary>
    Protected Shared intCounter As Counter

    ''' <summary>
    ''' Every name registered by a constructor or by the Name setter; CheckName searches it to
    ''' reject duplicates.
    ''' </summary>
    Protected Shared intVarsNames As List(Of String)

    Public Event NameChange(ByVal Sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Private, so derived classes can raise it only through RaiseDataChanged.
    ''' </summary>
    Private Event DataChange(ByVal Sender As Object, ByVal e As EventArgs) Implements CYSANEX.Core.IDataChangeEvent.DataChanged

    Shared Sub New()
        If intCounter Is Nothing Then
            intCounter = New Counter
            intVarsNames = New List(Of String)
        End If
    End Sub

#Region "Constructors"

    Public Sub New()
        Initialize()
        intCounter.Increment()
        ' The default name is "P" plus the counter's Count after incrementing, in the "Parameters"
        ' namespace, so a Count of 3 gives "P3".
        InitializeNameSpace("Parameters", "P" & intCounter.Count)
        Me.intSpaceDec.MembersContainer.IsSystemNameSpace = True
    End Sub
    Public Sub New(ByVal Name As String)
        Initialize()
        InitializeNameSpace("Parameters", Name)
        ' Both constructors that use the "Parameters" namespace mark its container as a system
        ' namespace; the constructor taking an explicit namespace does not.
        Me.intSpaceDec.MembersContainer.IsSystemNameSpace = True
    End Sub
    Public Sub New(ByVal [NameSpace] As String, ByVal Name As String)
        Initialize()
        InitializeNameSpace([NameSpace], Name)
    End Sub

#End Region
    Protected Overridable Sub Initialize()
        ' Repeats the shared constructor's guard, so the list and counter exist before
        ' InitializeNameSpace adds to them.
        If intCounter Is Nothing Then

            intVarsNames = New List(Of String)

            intCounter = New Counter
        End If
    End Sub

    Protected Overridable Sub InitializeNameSpace(ByVal Name As String)
        InitializeNameSpace("Parameters", Name)
    End Sub
    Protected Overridable Sub InitializeNameSpace(ByVal [NameSpace] As String, _
                               ByVal Name As String)

        intSpaceDec = New SpaceableDescribible(Me, [NameSpace], Name)
        ' Registered without CheckName, so a constructor accepts a name that is already in the
        ' list.
        intVarsNames.Add(Name)

    End Sub

#Region "Properties"
    Public Overridable Property Name() As String Implements ISpaceable.Name
        Get
            Return intSpaceDec.Name
        End Get
        Set(ByVal Value As String)
            ' CheckName returns True for a rejected name; by then an alarm has been sent, and
            ' nothing changes.
            If CheckName(Value) Then Exit Property
            ' The old name leaves the list before the new one joins, so a rename does not leave
            ' the old name counted as taken.
            intVarsNames.Remove(intSpaceDec.Name)
            intSpaceDec.Name = Value
            intVarsNames.Add(Value)
            RaiseEvent NameChange(Me, New System.EventArgs)
        End Set
    End Property

    Public Overridable Property BriefDescription() As String Implements Core.IDescribible.BriefDescription

        Get
            Return intSpaceDec.BriefDescription
        End Get
        Set(ByVal Value As String)
            intSpaceDec.BriefDescription = Value
        End Set
    End Property
    Public Overridable Property Description() As String Implements Core.IDescribible.Description
        Get
            Return intSpaceDec.Description
        End Get
        Set(ByVal Value As String)
            intSpaceDec.Description = Value
        End Set
    End Property

    Public ReadOnly Property FullName() As String Implements ISpaceable.FullName
        Get
            Return intSpaceDec.FullName
        End Get
    End Property
    Public Property [NameSpace]() As String Implements ISpaceable.NameSpace
        Get
            Return intSpaceDec.NameSpace
        End Get
        Set(ByVal Value As String)
            intSpaceDec.NameSpace = Value
        End Set
    End Property

    Protected Function CheckName(ByVal Value As String) As Boolean
        ' Returns True when the name is empty, Nothing or already used, and sends an Alarm message
        ' through MessageManager in each case.
        If Value = "" OrElse Value Is Nothing Then
            CYSANEX.Core.MessageManager.Send(Me, New CYSANEX.Core.MessageEventArgs("Name Can't be Nothing", CYSANEX.Core.MessageEventArgs.EMessageType.Alarm))
            Return True
        End If
        If intVarsNames.Contains(Value) Then
            CYSANEX.Core.MessageManager.Send(Me, New CYSANEX.Core.MessageEventArgs("Name already exist", CYSANEX.Core.MessageEventArgs.EMessageType.Alarm))
            Return True
        End If
        Return False
    End Function

    Public Shared ReadOnly Property Count() As Long
        Get
            Return intCounter.Count
        End Get
    End Property
#End Region

#Region "Methods"
    Protected Overridable Sub RaiseNameChanged(ByVal e As System.EventArgs)
        RaiseEvent NameChange(Me, e)
    End Sub
    Protected Overridable Sub RaiseDataChanged(ByVal e As System.EventArgs)
        RaiseEvent DataChange(Me, e)
    End Sub
#End Region


#Region "Serialization"
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        ' Does not call Initialize or register the name, so a deserialized parameter's name is not
        ' in intVarsNames for CheckName.
        Me.intSpaceDec = CType(info.GetValue("intSpaceDec", GetType(SpaceableDescribible)), SpaceableDescribible)

    End Sub

#End Region

#Region "ISerializable members"

    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext)
        info.AddValue("intSpaceDec", intSpaceDec)
        ' Records the runtime type, so deserialization recreates the derived class rather than
        ' this base.
        info.SetType(Me.GetType())
    End Sub


#End Region

End Class
