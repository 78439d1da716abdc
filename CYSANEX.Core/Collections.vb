''' <summary>
''' A hashtable that keeps its entries in insertion order: Item(key) finds an entry by key and
''' Item(index) gives the entry at that position.
''' </summary>
Public Class BVHashTable
    Inherits System.Collections.Specialized.OrderedDictionary
End Class

''' <summary>
''' The ArrayList that the lists of the controls keep their items in.
''' </summary>
Public Class BVArrayList
    Inherits ArrayList
End Class

''' <summary>
''' Keeps a BasicDelegate or a DefaultDelegate for each key, and runs it on Execute.
''' </summary>
Public Class DelegateHashTable
    Inherits Hashtable

    Public Overloads Sub Add(ByVal Key As Object, ByVal Del As BasicDelegate)
        MyBase.Add(Key, Del)
    End Sub

    Public Overloads Sub Add(ByVal Key As Object, ByVal Del As DefaultDelegate)
        MyBase.Add(Key, Del)
    End Sub

    ''' <summary>
    ''' Runs the delegate kept for Key, if any; a DefaultDelegate gets Key as its sender.
    ''' </summary>
    Public Sub Execute(ByVal Key As Object)
        Execute(Key, Key, EventArgs.Empty)
    End Sub

    Public Sub Execute(ByVal Key As Object, ByVal sender As Object, ByVal e As EventArgs)
        Dim Del As Object = Me.Item(Key)
        If TypeOf Del Is BasicDelegate Then
            CType(Del, BasicDelegate).Invoke()
        ElseIf TypeOf Del Is DefaultDelegate Then
            CType(Del, DefaultDelegate).Invoke(sender, e)
        End If
    End Sub
End Class
