' Holds named objects in a string-keyed dictionary, along with a name and descriptions kept in a
' DescribibleBase, plus an icon. Every Add overload and each successful Remove raise Changed
' through OnChange, which subclasses can override; writing through the indexer does not. Keys come
' from INameable.Name, from ToString for other objects, or from an explicitly given name.
Option Strict On
Option Explicit On

Imports CYSANEX.Core


Public Class WordItemBase
    Implements CYSANEX.Core.IDescribible

    Event Changed(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Names must be unique: Dictionary.Add throws on a duplicate name, and reading a missing name
    ''' through the indexer throws.
    ''' </summary>
    Protected intHTbl As New Collections.Generic.Dictionary(Of String, Object)
    Protected intName As New CYSANEX.Core.DescribibleBase()
    Protected intIco As System.Drawing.Icon

    Sub New(ByVal Name As String)
        intName.Name = Name
    End Sub

    Sub New(ByVal Name As String, ByVal Description As String)
        intName.Name = Name
        intName.BriefDescription = Description
    End Sub

    Property Icon() As System.Drawing.Icon
        Get
            Return intIco
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            intIco = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns a fresh copy of the keys; with no items the upper bound is -1, which gives an empty
    ''' array.
    ''' </summary>
    Public Overridable ReadOnly Property ItemNames() As String()
        Get
            Dim p(intHTbl.Count - 1) As String
            intHTbl.Keys.CopyTo(p, 0)
            Return p
        End Get
    End Property

    ''' <summary>
    ''' Fresh copy of the stored objects, in the same dictionary order as ItemNames.
    ''' </summary>
    Public Overridable ReadOnly Property ItemObjects() As Object()
        Get
            Dim p(intHTbl.Count - 1) As Object
            intHTbl.Values.CopyTo(p, 0)
            Return p
        End Get
    End Property


    ''' <summary>
    ''' Get throws KeyNotFoundException for an unknown name; Set adds or overwrites without raising
    ''' Changed.
    ''' </summary>
    Default Public Property Item(ByVal ItemName As String) As Object
        Get
            Return intHTbl.Item(ItemName)
        End Get
        Set(ByVal Value As Object)
            intHTbl.Item(ItemName) = Value
        End Set
    End Property

#Region " IDescribible "

    Public Property Name() As String Implements CYSANEX.Core.IDescribible.Name
        Get
            Return intName.Name
        End Get
        Set(ByVal Value As String)
            intName.Name = Value
        End Set
    End Property


    Public Property BriefDescription() As String Implements CYSANEX.Core.IDescribible.BriefDescription
        Get
            Return intName.BriefDescription
        End Get
        Set(ByVal Value As String)
            intName.BriefDescription = Value
        End Set
    End Property


    Public Property Description() As String Implements CYSANEX.Core.IDescribible.Description
        Get
            Return intName.Description
        End Get
        Set(ByVal Value As String)
            intName.Description = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' If a name repeats, Add throws partway through: the earlier items stay in the table and
    ''' Changed is not raised.
    ''' </summary>
    Public Overridable Sub Add(ByVal Items() As CYSANEX.Core.INameable)
        For Each i As CYSANEX.Core.INameable In Items
            intHTbl.Add(i.Name, i)
        Next
        OnChange(New EventArgs)
    End Sub

    ''' <summary>
    ''' Objects that are not INameable are keyed by ToString, so two such objects with the same text
    ''' collide and throw.
    ''' </summary>
    Public Overridable Sub Add(ByVal Items As ICollection)
        For Each i As Object In Items
            If TypeOf i Is CYSANEX.Core.INameable Then
                intHTbl.Add(CType(i, CYSANEX.Core.INameable).Name, i)
            Else
                intHTbl.Add(i.ToString, i)
            End If
        Next
        OnChange(New EventArgs)
    End Sub

    Public Overridable Sub Add(ByVal Item As CYSANEX.Core.INameable)
        intHTbl.Add(Item.Name, Item)
        OnChange(New EventArgs)
    End Sub

    Public Overridable Sub Add(ByVal ItemName As String, ByVal ItemObject As Object)
        intHTbl.Add(ItemName, ItemObject)
        OnChange(New EventArgs)
    End Sub

    ''' <summary>
    ''' Returns True when an item was removed. For an unknown name it raises no change, and the
    ''' Nothing return converts to False.
    ''' </summary>
    Public Overridable Function Remove(ByVal ItemName As String) As Boolean
        If intHTbl.ContainsKey(ItemName) Then
            intHTbl.Remove(ItemName)
            OnChange(New EventArgs)
            Return True
        End If
        Return Nothing
    End Function

    Public Overridable Function Contains(ByVal ItemName As String) As Boolean
        Return intHTbl.ContainsKey(ItemName)
    End Function

    ''' <summary>
    ''' Single point that raises Changed, so an override can react to every add and successful
    ''' remove.
    ''' </summary>
    Protected Overridable Sub OnChange(ByVal e As EventArgs)
        RaiseEvent Changed(Me, e)
    End Sub

End Class
