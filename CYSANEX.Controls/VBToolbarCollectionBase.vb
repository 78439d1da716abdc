#Region "Imports block"


Imports System
Imports System.ComponentModel
Imports System.Collections

#End Region

#Region "Constants & Structs.."

#End Region

#Region "Namespace : CYSANEX.controls"
#Region "class definition : BVToolBarCollectionBase"
<CLSCompliant(True)> Public Class BVToolBarCollectionBase
    Implements System.Collections.ICollection, System.Collections.IList, System.Collections.IEnumerable

#Region "Class level Variable declarations"

    Protected tlbar As BVToolbar
    Protected Alist As ArrayList
#End Region

#Region "Events definition"
    Public Event Change(ByVal sender As Object, ByVal e As System.EventArgs) 'this event will propogete the changes
#End Region

#Region "Constructor.."
    ''This contructor will create olny collection class.
    Public Sub New(ByVal owner As BVToolbar)
        MyBase.New()
        tlbar = owner
        Alist = New ArrayList
    End Sub

#End Region

#Region "public properties..."
    Public Property Parent() As BVToolbar
        Get
            Return tlbar
        End Get
        Set(ByVal Value As BVToolbar)
            tlbar = Value
        End Set
    End Property
#End Region


#Region "ICollectionBase members"
    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return Alist.Count
        End Get
    End Property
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

#Region "IList"
    Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
        Get
            Return False
        End Get
    End Property
    'arraylist object is used to this class. alist is the class private variable.
    Protected Overridable Property Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
        Get
            Return Alist.Item(index)
        End Get
        Set(ByVal Value As Object)
            ' Change follows the store, so handlers see the new value. The old item leaves the
            ' toolbar.
            Dim OldValue As Object = Alist.Item(index)
            CType(Value, BVToolBarObjectBase).Parent = tlbar
            Alist.Item(index) = Value
            If OldValue IsNot Value Then CType(OldValue, BVToolBarObjectBase).Parent = Nothing
            RaiseEvent Change(Me, New System.EventArgs)
        End Set
    End Property
#End Region


#Region "other methods.."
    Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Every call hands back a new enumerator on Alist, so loops running at the same time,
        ' one inside the other, each keep their own position.
        Return New ArrayListEnumerator(Alist)
    End Function
    Public Overridable Sub AddRange(ByVal Values() As Object)
        Alist.AddRange(Values)
        ' One Change for the whole batch, not one per item.
        RaiseEvent Change(Me, New System.EventArgs)
    End Sub
    Public Overridable Sub Clear() Implements System.Collections.IList.Clear
        ' Each item leaves as Remove lets it go, a derived collection's Remove included.
        For Each value As Object In Alist.ToArray
            Remove(value)
        Next
    End Sub
    Public Overridable Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Alist.CopyTo(array, index)
    End Sub
    Public Overridable Function Contains(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
        Return Alist.Contains(value)
    End Function
    Public Overridable Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
        Return Alist.IndexOf(value)
    End Function
    Public Overridable Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
        ' The index may run from 0 to Count; Count appends at the end.
        CType(value, BVToolBarObjectBase).Parent = tlbar
        Alist.Insert(index, value)
        RaiseEvent Change(Me, New System.EventArgs)
    End Sub
#End Region

#Region "defining private methods.."

#End Region

#Region "defining protected methods.."
    Protected Overridable Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
        ' Returns the new item's index, which is the old count: adding to a list of 3 gives 3.
        ' The item joins as Insert joins it.
        Add = Alist.Count
        Insert(Alist.Count, value)
    End Function
    Public Overridable Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove
        ' Removing a value that is not in the list changes nothing and raises no Change. The
        ' value removed leaves the toolbar.
        If Alist.Contains(value) Then
            Alist.Remove(value)
            CType(value, BVToolBarObjectBase).Parent = Nothing
            RaiseEvent Change(Me, New System.EventArgs)
        End If
    End Sub
    Public Overridable Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
        ' An index outside 0 to Count - 1 throws here, before Change is raised.
        Remove(Alist.Item(index))
    End Sub

    ''' <summary>
    ''' A Visual Basic event can be raised only by its declaring class, so derived classes call
    ''' this to raise Change.
    ''' </summary>
    Protected Sub OnChange(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Change(sender, e)
    End Sub

#End Region

End Class
#End Region
#End Region
