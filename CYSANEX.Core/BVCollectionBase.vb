#Region "CYSANEX.Apps.UI.Reporting.ListItemContainer"
''' <summary>
''' Interface used by classes that will provide access to a collection of items (BVObject, BVEnityObject
''' </summary>
Public Interface ListItemContainer(Of t)
    Inherits ICollection(Of t)
    ReadOnly Property Items() As t()
End Interface
#End Region

''' <summary>
''' A base collection class implementing its objects in an ArrayList
''' </summary>
''' <remarks>
''' This base collection class is a simpler alternative to IcollectionBase implementing its collection in a
''' System.Collections.ArrayList. Only the absolutely neccesary methods are implemented by this class. If you need more
''' methods or special treatment of your objects, implement them in your own class.
''' This class does two things: Implement ICollection and Implement basic methods.
''' Accordingly, this is the class to base on if you need the full power of an ArrayList as
''' implementation, but also if you need a very easy way to implement an ICollection. 
''' This class should only be used as a base class. Your implementation probably forces you to overload more methods 
''' (to achieve type safety) But implementing on class can have many collections.
''' @version 1.1
''' </remarks>
<CLSCompliant(True)> _
Public MustInherit Class BVCollectionBase
    Implements ICollection, IList
#Region "Implement ICollection"
    ' ICollection Interface implementation
    ''' <summary>
    ''' read only property Count
    ''' </summary>
    ''' <value>The size of the collection</value>
    ''' <remarks>Count read only property accestd through the ICollection interface of the underlying Arraylist</remarks>
    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            ' This reads Alist directly, so items that subclasses add to Alist themselves are
            ' counted too.
            Return Alist.Count
        End Get
    End Property

    ''' <summary>
    ''' Has Read only property IsSynchronized
    ''' </summary>
    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property


    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Nothing
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Gets a value indicating whether the ILIst is of fixed size.
    ''' </summary>
    Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether the IList is read only.
    ''' </summary>
    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Raised only after the list has been updated, so handlers see the new contents. Clear and
    ''' CopyTo do not raise it.
    ''' </summary>
    Public Event Change(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Gets or sets the object at the specivied index
    ''' </summary>
    ''' <param name="index">position of the object in the collection.</param>
    ''' <value>in BVCollectionBase it is an object that is stored.</value>
    ''' <remarks>You will get an conversion from object to your class type by default. That can be avoided by absolute typesafying your class.</remarks>
    Protected Overridable Property Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
        Get
            ' It is up to you to typecast or let your user do so.
            Return Alist(index)
        End Get
        Set(ByVal Value As Object)
            ' An index outside 0 to Count - 1 throws here, before the event, so a failed set
            ' raises no Change.
            Alist(index) = Value
            RaiseEvent Change(Me, New EventArgs)
        End Set
    End Property

#Region "Implement IList"

    ''' <summary>
    ''' Gets the enumerator for this collection. 
    ''' </summary>
    ''' <returns>An object that implements System.Collections.IEnumerator.</returns>
    Public Overridable Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Every call returns a new enumerator, so nested loops over the collection each keep
        ' their own position.
        Return New ArrayListEnumerator(Alist)
    End Function

    ''' <summary>
    ''' Access to the underlying ArrayList's AddRange method is allowed
    ''' </summary>
    ''' <param name="Values">Values to Add ot the IList</param>
    Public Overridable Sub AddRange(ByVal Values As Object())
        ' A null array throws before the event. An empty array adds nothing but still raises
        ' Change.
        Alist.AddRange(Values)
        RaiseEvent Change(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Access to the underlying ArrayLists Clear method is allowed
    ''' </summary>
    Public Overridable Sub Clear() Implements System.Collections.IList.Clear
        Alist.Clear()
    End Sub

    ''' <summary>
    ''' Implementation of CopyTo is done by calling the underlying ArrayLists CopyTo Method
    ''' </summary>
    ''' <param name="array">An array to copy to</param>
    ''' <param name="index">An index in the array to start at.</param>
    Public Overridable Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
        ' Items are copied in list order starting at index, so the destination needs at least
        ' Count free slots from that point.
        Alist.CopyTo(array, index)
    End Sub

    ''' <summary>
    ''' Gets a value indicating whether the IList contains a specific value.
    ''' </summary>
    ''' <param name="value">The object to locate in the IList.</param>
    ''' <returns>true if the Object is found in the IList; otherwise, false.</returns>
    Public Overridable Function Contains(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
        Return Alist.Contains(value)
    End Function

    ''' <summary>
    ''' Gets the index of a specific object.
    ''' </summary>
    ''' <param name="value">The object to locate.</param>
    ''' <returns>Index of the specified object. If the object is not in the collection, this function will return -1</returns>
    Public Overridable Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
        ' The search uses Equals and returns the first match, or -1 when nothing matches.
        Return Alist.IndexOf(value)
    End Function


    ''' <summary>
    ''' Inserts an object into the Collection following a specified object.
    ''' </summary>
    ''' <param name="index">Index of the value following the object you wish to insert value</param>
    ''' <param name="value">Object to insert into the list</param>
    Public Overridable Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
        ' Index may be 0 to Count, and Count appends. The item already at index and those
        ' after it move down one place, so A,B,C with Insert(1, X) gives A,X,B,C.
        Alist.Insert(index, value)
        RaiseEvent Change(Me, New EventArgs)
    End Sub


    ''' <summary>
    ''' Adds an object to the IList.
    ''' </summary>
    ''' <param name="value">The object to add to the IList.</param>
    ''' <returns>An integer value which represents the index of the value in the collection.</returns>
    Protected Overridable Function Add(ByVal value As Object) As Integer
        ' ArrayList.Add returns the new item's position, which is the old Count. Adding to a
        ' list of 3 items returns 3.
        Dim i As Integer = Alist.Add(value)
        ' Raised before returning, so handlers already see the new Count.
        RaiseEvent Change(Me, New EventArgs)
        Return i
    End Function

    ''' <summary>
    ''' This is the private IList.Add implementation. It forwards to the overridable Add so that
    ''' a subclass override also applies to calls made through the IList interface.
    ''' </summary>
    Private Function IList_Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
        Return Add(value)
    End Function

    ''' <summary>
    ''' Removes the value from the BVCollectionBase
    ''' </summary>
    ''' <param name="value">Object to be removed from the collection.</param>
    Public Overridable Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove
        ' The Contains check means Change is raised only when an item is actually removed.
        ' When the value occurs more than once, only the first occurrence is removed.
        If Alist.Contains(value) Then
            Alist.Remove(value)
            RaiseEvent Change(Me, New EventArgs)
        End If
    End Sub


    ''' <summary>
    ''' Removes the value at the specified index 
    ''' </summary>
    ''' <param name="index">index of the object to be removed.</param>
    Public Overridable Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
        ' An out-of-range index throws before the event, so a failed removal raises no Change.
        Alist.RemoveAt(index)
        RaiseEvent Change(Me, New EventArgs)
    End Sub


    ''' <summary>
    ''' VB events can be raised only by the class that declares them. This lets subclasses raise
    ''' Change with their own sender, for example after editing Alist directly.
    ''' </summary>
    Protected Sub OnChange(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Change(sender, e)
    End Sub


#End Region

    ' Standard Variables used by most implementations.
    Protected Alist As New ArrayList

#Region "BVCollectionBase basic extended implementation."
    ' This of cause follow standard practice in .Net with For - Index pairs as the object of the collection.
    ' Those objects can be indexed by given the integer number in the collection bounds. In C# this class is
    ' implemented as a generic class. In VB.Net it will be a normal class so we have to stick with accepting
    ' and returning type objects. It is up to the implementing class to cover for this by overwriting
    ' following methods: 
    '       Item - exposes a different type than object
    '       Add, Insert, Remove - Accepts a differt type than objects.
#End Region

End Class
