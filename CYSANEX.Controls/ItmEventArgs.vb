''' <summary>
''' Event data carrying the affected list item and the caller object it shows.
''' </summary>
<System.CLSCompliant(True)> Public Class ItmEventArgs
    Inherits EventArgs

    Public Item As ItemBase
    Public Obj As Object
    Public Sub New(ByVal Itm As ItemBase, ByVal o As Object)
        Item = Itm
        Obj = o
    End Sub
End Class
