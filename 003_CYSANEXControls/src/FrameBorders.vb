Namespace GraphicsObjects
    ''' <summary>
    ''' A frame with borders inside it: TopBorder at the top, XLabelsWidth at the left (room for
    ''' labels), RightBorder at the right and YLabelsHeight at the bottom. DataRectangle is the part
    ''' inside the borders, ScreenRectangle the whole frame.
    ''' </summary>
    <CLSCompliant(True)> Public Class FrameBorders
        Implements IMidRange.IScreen

        Protected intRect As Rectangle

        Public Property TopBorder As Integer
        Public Property XLabelsWidth As Integer
        Public Property RightBorder As Integer
        Public Property YLabelsHeight As Integer

        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal Width As Integer, ByVal Height As Integer)
            intRect = New Rectangle(x, y, Width, Height)
        End Sub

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
                intRect.Location = Value
            End Set
        End Property

        Public Property ScreenRectangle() As Rectangle Implements IMidRange.IScreen.ScreenRectangle
            Get
                Return intRect
            End Get
            Set(ByVal Value As Rectangle)
                intRect = Value
            End Set
        End Property

        Public ReadOnly Property DataRectangle() As Rectangle Implements IMidRange.IDataRectangle.DataRectangle
            Get
                Return New Rectangle(intRect.X + XLabelsWidth, intRect.Y + TopBorder, intRect.Width - XLabelsWidth - RightBorder, intRect.Height - TopBorder - YLabelsHeight)
            End Get
        End Property
    End Class
End Namespace
