' Walks an ArrayList by index for For Each, reading the list live on each access so it reflects
' changes made during the walk. Before the first MoveNext, and after Reset, Current is Nothing;
' once the end is reached the index stays on the last item.
Imports System.Collections

<CLSCompliant(True)> _
Public Class ArrayListEnumerator
    Implements System.Collections.IEnumerator
    Private Alist As ArrayList
    Private intCurrent As Integer

    Public Sub New(ByVal AList As ArrayList)
        Me.Alist = AList
        intCurrent = -1
    End Sub

    Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            If intCurrent >= 0 Then
                Current = Alist.Item(intCurrent)
            Else
                Current = Nothing
            End If
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        ' On an empty list Count minus 1 is -1, so the first call returns False.
        If intCurrent < Alist.Count - 1 Then
            intCurrent += 1
            MoveNext = True
        Else
            MoveNext = False
        End If
    End Function

    Public Sub Reset() Implements System.Collections.IEnumerator.Reset
        intCurrent = -1
    End Sub
End Class
