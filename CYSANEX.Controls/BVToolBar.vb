' A toolbar control that holds a collection of bands, sizes itself to one edge of its parent from
' its button size, lays the bands end to end, and paints its border before each band paints
' itself. Construction runs InitializeComponent and then Initialize, which sets up the collection,
' the image list and Top docking. The Load handler does the first sizing and layout. Later changes
' to dock, button size or the collection go back through OnResize and UpdateBands. Button events
' from the collection are raised again as this control's own events.
Imports System.ComponentModel

''' <summary>
''' The BVToolBar component is a Windows ToolBar control.
''' </summary>
<Designer(GetType(BVToolBarDesigner)), CLSCompliantAttribute(True), DefaultProperty("Bands"), DefaultEvent("ButtonClick")> _
Partial Public Class BVToolBar
    ''' <summary>
    ''' Upper limit for each side of ButtonSize; the setter ignores any size whose width or height
    ''' is above this value.
    ''' </summary>
    Protected intMaxButtonLenght As Integer = 60
    Protected intBrush As SolidBrush
    Protected imgLst As ImageList
    ''' <summary>
    ''' Backs AutoSize; OnResize is the only shown code that reads it.
    ''' </summary>
    Private intAutoSize As Boolean
    Private intAppearance As ToolBarAppearance
    Private intButtonSize As Size
    Private intDivider As Boolean
    Private intBorderStyle As System.Windows.Forms.BorderStyle
    Protected intThumbSize As Size

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Initialize is Overridable, so a derived class's version runs here, during construction.
        Initialize()
        ' Sizing waits for Load because Parent is Nothing during construction, and OnResize skips
        ' the parent-based sizing while there is no parent.
        AddHandler Load, AddressOf BVToolBar_Load
    End Sub

#Region "Properties"
    Protected WithEvents AList As BVToolBarBandCollection

    Public Event ButtonClick(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)

    Public Event ButtonDropDown(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)

    Protected Overridable Sub Initialize()
        ' The collection gets a reference to this bar, and its Change, ButtonClick and
        ' ButtonDropDown events are handled below through the WithEvents field AList.
        AList = New BVToolBarBandCollection(Me)
        imgLst = New ImageList
        ' With UserPaint and AllPaintingInWmPaint set, all drawing goes through Redraw on the
        ' Paint event, and it is double-buffered.
        SetStyle(ControlStyles.DoubleBuffer Or _
                 ControlStyles.AllPaintingInWmPaint Or _
                 ControlStyles.UserPaint, True)
        BackColor = Color.White
        intBrush = New SolidBrush(BackColor)
        Anchor = System.Windows.Forms.AnchorStyles.Top Or _
                       System.Windows.Forms.AnchorStyles.Left Or _
                       System.Windows.Forms.AnchorStyles.Right
        ' Sets the base Dock directly, so the overridden setter's anchor and layout code does not
        ' run; the Anchor set just above already matches Top.
        MyBase.Dock = DockStyle.Top
    End Sub

    Public ReadOnly Property Bands() As BVToolBarBandCollection
        Get
            Return AList
        End Get
    End Property

    Public Property ImageList() As ImageList
        Get
            Return imgLst
        End Get
        Set(ByVal Value As ImageList)
            imgLst = Value
            Refresh()
        End Set
    End Property

    Public Property Appearance() As ToolBarAppearance
        Get
            Return intAppearance
        End Get
        Set(ByVal Value As ToolBarAppearance)
            intAppearance = Value
            MyBase.Refresh()
        End Set
    End Property

    Public Overrides Property AutoSize() As Boolean
        Get
            Return intAutoSize
        End Get
        Set(ByVal NewValue As Boolean)
            ' Only stores the flag; the size changes at the next OnResize.
            intAutoSize = NewValue
        End Set
    End Property

    Public Property ButtonSize() As Size
        Get
            Return intButtonSize
        End Get
        Set(ByVal Value As Size)
            ' For example, Size(24, 70) is dropped without notice because 70 is above 60. An
            ' accepted size resizes the bar, lays the bands out again and repaints.
            If Value.Width <= intMaxButtonLenght And Value.Height <= intMaxButtonLenght Then
                intButtonSize = Value
                OnResize(New EventArgs)
                UpdateBands()
                MyBase.Refresh()
            End If
        End Set
    End Property

    Public Property Divider() As Boolean
        Get
            Return intDivider
        End Get
        Set(ByVal Value As Boolean)
            intDivider = Value
            MyBase.Refresh()
        End Set
    End Property

    Public Property BorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return intBorderStyle
        End Get
        Set(ByVal Value As System.Windows.Forms.BorderStyle)
            intBorderStyle = Value
            MyBase.Refresh()
        End Set
    End Property

    Public Overrides Property Dock() As System.Windows.Forms.DockStyle
        Get
            Return MyBase.Dock
        End Get
        Set(ByVal Value As System.Windows.Forms.DockStyle)
            ' The ReEnter flag makes any Dock assignment that arrives while one is still in
            ' progress return at once.
            If ReEnter Then Exit Property
            ReEnter = True
            If MyBase.Dock <> Value Then
                ' Fill and None leave the current dock as it is. Each edge gets anchors that keep
                ' the bar stretched along that edge.
                If Value <> DockStyle.Fill And Value <> DockStyle.None Then
                    If Value = DockStyle.Top Then
                        Anchor = System.Windows.Forms.AnchorStyles.Top Or _
                                       System.Windows.Forms.AnchorStyles.Left Or _
                                       System.Windows.Forms.AnchorStyles.Right
                    ElseIf Value = DockStyle.Left Then
                        Anchor = System.Windows.Forms.AnchorStyles.Top Or _
                                       System.Windows.Forms.AnchorStyles.Bottom Or _
                                       System.Windows.Forms.AnchorStyles.Left
                    ElseIf Value = DockStyle.Right Then
                        Anchor = System.Windows.Forms.AnchorStyles.Top Or _
                                       System.Windows.Forms.AnchorStyles.Bottom Or _
                                       System.Windows.Forms.AnchorStyles.Right
                    ElseIf Value = DockStyle.Bottom Then
                        Anchor = System.Windows.Forms.AnchorStyles.Bottom Or _
                                       System.Windows.Forms.AnchorStyles.Left Or _
                                       System.Windows.Forms.AnchorStyles.Right
                    End If
                    MyBase.Dock = Value
                    OnResize(New EventArgs)
                    UpdateBands()
                End If
            End If
            ReEnter = False
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Once the bar is on its parent it takes its size and lays out its bands.
    ''' </summary>
    Private Sub BVToolBar_Load(ByVal sender As Object, ByVal e As EventArgs)
        OnResize(e)
        UpdateBands()
    End Sub
    Private ReEnter, ReEnter2 As Boolean
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' Setting Height, Width and Location below can raise OnResize again; the ReEnter2 flag
        ' makes those nested calls return at once.
        If ReEnter2 Then Exit Sub
        ReEnter2 = True
        If Not Parent Is Nothing Then
            If MyBase.Dock = DockStyle.Top Or MyBase.Dock = DockStyle.Bottom Then
                ' The bar's thickness is the button height plus 4, for example 24 gives 28, and it
                ' spans the parent's full width.
                Height = intButtonSize.Height + 4
                Width = Parent.Width
                If MyBase.Dock = DockStyle.Top Then
                    Location = New Point(0, 0)
                ElseIf TypeOf Parent Is Form Then
                    ' For a Form the client height is used. For example, with a client height of
                    ' 300 and a bar height of 28, the bar is placed at Y 271.
                    Location = New Point(0, CType(Parent, Form).ClientSize.Height - Height - 1)
                Else
                    Location = New Point(0, Parent.Height - Height - 1)
                End If
            ElseIf MyBase.Dock = DockStyle.Left Or MyBase.Dock = DockStyle.Right Then
                Width = intButtonSize.Width + 4
                If TypeOf Parent Is Form Then
                    Height = CType(Parent, Form).ClientSize.Height
                Else
                    Height = Parent.Height
                End If
                If MyBase.Dock = DockStyle.Left Then
                    Location = New Point(0, 0)
                Else
                    ' Example: with a parent width of 400 and a bar width of 28, X becomes 365.
                    Location = New Point(Parent.Width - Width - 7, 0)
                End If
            End If
        End If
        ' This reapplies the thickness even when there is no parent.
        If intAutoSize Then
            If MyBase.Dock = DockStyle.Top Or MyBase.Dock = DockStyle.Bottom Then
                Height = intButtonSize.Height + 4
            ElseIf MyBase.Dock = DockStyle.Left Or MyBase.Dock = DockStyle.Right Then
                Width = intButtonSize.Width + 4
            End If
        End If
        ' The base call still raises the Resize event after the bar has been sized.
        MyBase.OnResize(e)
        ReEnter2 = False
    End Sub

    ''' <summary>
    ''' Any change to the collection lays out the bands again and repaints the bar.
    ''' </summary>
    Protected Sub OnCollectionChange(ByVal sender As Object, ByVal e As EventArgs) Handles AList.Change
        UpdateBands()
        Invalidate()
    End Sub

    Protected Sub OnButtonClick(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs) Handles AList.ButtonClick
        ' The sender is passed on unchanged, so handlers receive whatever the collection supplied,
        ' not this bar.
        RaiseEvent ButtonClick(sender, e)
    End Sub

    Protected Sub OnButtonDropDown(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs) Handles AList.ButtonDropDown
        RaiseEvent ButtonDropDown(sender, e)
    End Sub

    Protected Sub UpdateBands()
        Dim I As Integer
        Dim IntX, IntY As Integer
        ' The first band goes at (1,1), and each later band starts where the previous one ends
        ' along the docked axis. For example, with Top dock, a visible band 0 at X 1 and width 100
        ' puts band 1 at X 101. If the previous band is hidden, the coordinates from the last pass
        ' stay as they were, so the next band takes the hidden band's position.
        For I = 0 To AList.Count - 1
            If I = 0 Then
                IntX = 1
                IntY = 1
            ElseIf AList.Item(I - 1).Visible Then
                If MyBase.Dock = DockStyle.Top Or MyBase.Dock = DockStyle.Bottom Then
                    IntX = AList.Item(I - 1).Location.X + AList.Item(I - 1).Width
                ElseIf MyBase.Dock = DockStyle.Left Or MyBase.Dock = DockStyle.Right Then
                    IntY = AList.Item(I - 1).Location.Y + AList.Item(I - 1).Height
                End If
            End If
            AList.Item(I).Location = New Point(IntX, IntY)
        Next
    End Sub

    Protected Overridable Sub Redraw(ByVal sender As Object, ByVal P As PaintEventArgs) Handles Me.Paint
        ' BorderStyle.None draws no border. The border is drawn first, so the bands, painted
        ' afterward with the same PaintEventArgs, appear on top in collection order.
        If intBorderStyle = BorderStyle.FixedSingle Then
            ControlPaint.DrawBorder3D(P.Graphics, 1, 1, Width - 2, Height - 1, Border3DStyle.RaisedOuter)
        ElseIf intBorderStyle = BorderStyle.Fixed3D Then
            ControlPaint.DrawBorder(P.Graphics, New Rectangle(1, 1, Width - 2, Height - 1), ControlPaint.Dark(BackColor), ButtonBorderStyle.Outset)
        End If
        Dim I As Integer
        For I = 0 To AList.Count - 1
            AList.Item(I).Redraw(sender, P)
        Next
    End Sub
#End Region
End Class
