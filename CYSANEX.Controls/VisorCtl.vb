''' <summary>
''' Sets up double-buffered, fully user-painted drawing that repaints whenever the control is
''' resized.
''' </summary>
Public Class VisorCtl

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Initialize()
    End Sub

    Public Sub Initialize()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)
        Me.ResizeRedraw = True

    End Sub


End Class
