''' <summary>
''' Orders ItemGroups by Name in descending order, the reverse of ItemGroup.CompareTo: x named Alpha
''' against y named Beta gives 1. Any pair that is not two groups gives -1.
''' </summary>
Public Class ItemGroupComparer
    Implements System.Collections.IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        If TypeOf x Is ItemGroup And TypeOf y Is ItemGroup Then
            If CType(x, ItemGroup).Name < CType(y, ItemGroup).Name Then
                Return 1
            ElseIf CType(x, ItemGroup).Name = CType(y, ItemGroup).Name Then
                Return 0
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function

End Class
