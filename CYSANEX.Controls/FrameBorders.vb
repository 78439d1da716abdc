Namespace GraphicsObjects
    ''' <summary>
    ''' A frame with borders inside it: TopBorder at the top, XLabelsWidth at the left (room for
    ''' labels), RightBorder at the right and YLabelsHeight at the bottom. DataRectangle is the part
    ''' inside the borders, ScreenRectangle the whole frame.
    ''' </summary>
    <CLSCompliant(True)> Public Class FrameBorders
        Implements IMidRange.IScreen

        ''' <summary>
        ''' The whole frame; X, Y, Width, Height, Location and ScreenRectangle all read and write
        ''' this one field, so DataRectangle follows any of them.
        ''' </summary>
        Protected intRect As Rectangle
        ''' <summary>
        ''' The four border widths start at 0, so until Reset or the setters run DataRectangle
        ''' equals ScreenRectangle.
        ''' </summary>
        Protected intTopBorder As Integer
        Protected intXLabelsWidth As Integer
        Protected intRightBorder As Integer
        Protected intYLabelsHeight As Integer

        Public Property TopBorder() As Integer
            Get
                Return intTopBorder
            End Get
            Set(ByVal Value As Integer)
                intTopBorder = Value
            End Set
        End Property
        Public Property XLabelsWidth() As Integer
            Get
                Return intXLabelsWidth
            End Get
            Set(ByVal Value As Integer)
                intXLabelsWidth = Value
            End Set
        End Property
        Public Property RightBorder() As Integer
            Get
                Return intRightBorder
            End Get
            Set(ByVal Value As Integer)
                intRightBorder = Value
            End Set
        End Property
        Public Property YLabelsHeight() As Integer
            Get
                Return intYLabelsHeight
            End Get
            Set(ByVal Value As Integer)
                intYLabelsHeight = Value
            End Set
        End Property

        ''' <summary>
        ''' Only the outer rectangle is set here; the borders keep 0 until Reset or the border
        ''' setters are called.
        ''' </summary>
        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal Width As Integer, ByVal Height As Integer)
            intRect = New Rectangle(x, y, Width, Height)
        End Sub

        ''' <summary>
        ''' The arguments come as left, bottom, top, right, unlike the order of the properties, and
        ''' they share the property names, hence the Me prefix.
        ''' </summary>
        Public Sub Reset(ByVal XLabelsWidth As Integer, ByVal YLabelsHeight As Integer, ByVal TopBorder As Integer, ByVal RightBorder As Integer)
            Me.XLabelsWidth = XLabelsWidth
            Me.YLabelsHeight = YLabelsHeight
            Me.TopBorder = TopBorder
            Me.RightBorder = RightBorder
        End Sub

        Public Property X() As Integer
            Get
                Return intRect.X
            End Get
            Set(ByVal Value As Integer)
                ' intRect is a field, so this changes the stored Rectangle in place; Width and
                ' Height are kept.
                intRect.X = Value
            End Set
        End Property
        Public Property Y() As Integer
            Get
                Return intRect.Y
            End Get
            Set(ByVal Value As Integer)
                intRect.Y = Value
            End Set
        End Property
        Public Property Width() As Integer
            Get
                Return intRect.Width
            End Get
            Set(ByVal Value As Integer)
                intRect.Width = Value
            End Set
        End Property
        Public Property Height() As Integer
            Get
                Return intRect.Height
            End Get
            Set(ByVal Value As Integer)
                intRect.Height = Value
            End Set
        End Property
        Public Property Location() As Point
            Get
                Return intRect.Location
            End Get
            Set(ByVal Value As Point)
                ' Moving the frame keeps its size and borders, so DataRectangle shifts by the same
                ' amount.
                intRect.Location = Value
            End Set
        End Property

        Public Property ScreenRectangle() As Rectangle Implements IMidRange.IScreen.ScreenRectangle
            Get
                Return intRect
            End Get
            Set(ByVal Value As Rectangle)
                ' Replacing the rectangle keeps the border widths, which are then applied to the
                ' new size.
                intRect = Value
            End Set
        End Property

        ''' <summary>
        ''' Example: a frame at (0, 0) sized 200 x 100 with XLabelsWidth 30, RightBorder 10,
        ''' TopBorder 5 and YLabelsHeight 20 gives (30, 5) sized 160 x 75.
        ''' </summary>
        Public ReadOnly Property DataRectangle() As Rectangle Implements IMidRange.IDataRectangle.DataRectangle
            Get
                ' A new Rectangle is built on each read, so changing the returned value does not
                ' change the frame; borders are not clamped, so if XLabelsWidth plus RightBorder
                ' exceed Width the width comes out negative.
                Return New Rectangle(intRect.X + XLabelsWidth, intRect.Y + TopBorder, intRect.Width - XLabelsWidth - RightBorder, intRect.Height - TopBorder - YLabelsHeight)
            End Get
        End Property
    End Class
End Namespace
