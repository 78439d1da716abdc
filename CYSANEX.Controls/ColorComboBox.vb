' Lists every System.Drawing known color by name in an owner-drawn drop-down, painting a filled
' swatch before each name. Initialize sets the draw and list styles, then fills the items.
' OnMeasureItem sizes each row and records the widest name for OnDropDown, and OnDrawItem paints
' the rows. SelectedColor maps between the chosen name and a Color.
Imports System.Windows.Forms
Imports System.Drawing
Imports CYSANEX.Core

<System.ComponentModel.Designer("System.Windows.Forms.Design.ComboBoxDesigner, System.Design, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")> _
Public Class ColorComboBox
    Inherits ComboBox

    Private both As Boolean
    ''' <summary>
    ''' Widest item text measured so far, in pixels; it only grows.
    ''' </summary>
    Private maxwid As Integer
    Private afont As Font

    Protected Const Espace As Single = 1.2
    Public Sub New()
        MyBase.New()
        Initialize()
    End Sub

    Public Sub Initialize()
        afont = New Font("Arial", 10)
        MaxDropDownItems = 20
        IntegralHeight = False
        Sorted = False
        both = False
        DropDownStyle = ComboBoxStyle.DropDownList
        ' Variable owner draw makes the control ask OnMeasureItem for each row's height before
        ' OnDrawItem paints it.
        DrawMode = DrawMode.OwnerDrawVariable
        intPen = New Pen(Color.Black)
        Populate()
    End Sub
    Public Property SelectedColor() As Color
        Get
            ' Rebuilds the color from the shown name, so it round-trips only while Text holds a
            ' known color name.
            Return Color.FromName(Me.Text)
        End Get
        Set(ByVal Value As Color)
            Dim known As KnownColor = Value.ToKnownColor()
            ' ToKnownColor gives 0 for a color that is not a known color, such as one made from
            ' ARGB values; that case is reported as an error.
            If known = 0 Then
                Text = "UnkNown Color"
                MessageManager.Send(Me, New MessageEventArgs("This Color is UnKnown", MessageEventArgs.EMessageType.Error))
            Else
                Text = CStr(CInt(known))
                If Items.Contains(known.ToString()) Then
                    For i As Integer = 0 To Items.Count - 1
                        If Items(i) = known.ToString() Then
                            SelectedIndex = i
                            Exit For
                        End If
                    Next i
                End If
            End If
        End Set
    End Property

    Protected Sub Populate()
        Dim strnames As String()
        Dim st As Type = GetType(KnownColor) 'System.Drawing
        strnames = System.Enum.GetNames(st) 'get the list of names of KnownColor
        For i As Integer = 0 To strnames.GetUpperBound(0)
            Items.Add(strnames(i))
        Next
        If Items.Count > 0 Then
            SelectedIndex = 0
        End If

    End Sub

    Protected Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)
        If e.Index > -1 Then
            Dim aGraphics As Graphics = Me.CreateGraphics()
            Dim StringSize As SizeF = aGraphics.MeasureString(Items(e.Index).ToString(), Me.afont)

            ' Row height follows the measured text but is capped at 20 pixels: a 16 pixel measure
            ' stays 16, and a 23 pixel one becomes 20.
            e.ItemHeight = CInt(StringSize.Height)
            If StringSize.Width > maxwid Then
                maxwid = CInt(StringSize.Width)
            End If
            If e.ItemHeight > 20 Then

                e.ItemHeight = 20
            End If

            aGraphics.Dispose()
        End If
        MyBase.OnMeasureItem(e)
    End Sub

    'Code to paint the Color
    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        If e.Index > -1 Then
            If (e.State And DrawItemState.Focus) = 0 Then
                e.Graphics.FillRectangle(New SolidBrush(SystemColors.Window), e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                e.Graphics.DrawString(Items(e.Index).ToString(), afont, New SolidBrush(SystemColors.WindowText), e.Bounds.X + e.Bounds.Height, e.Bounds.Y)
            Else
                e.Graphics.FillRectangle(New SolidBrush(SystemColors.Highlight), e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)

                e.Graphics.DrawString(Items(e.Index).ToString(), afont, New SolidBrush(SystemColors.HighlightText), e.Bounds.X + e.Bounds.Height, e.Bounds.Y)
            End If
            intBrush = New SolidBrush(Color.FromName(Items(e.Index).ToString()))
            ' The swatch is inset 2 pixels inside the square left of the text: a 16 pixel row gets
            ' a 12 by 12 square at (X + 2, Y + 2).
            e.Graphics.FillRectangle(intBrush, New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, e.Bounds.Height - 4, e.Bounds.Height - 4))
            e.Graphics.DrawRectangle(intPen, New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, e.Bounds.Height - 4, e.Bounds.Height - 4))
        End If

        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
        ' The open list is 30 pixels wider than the widest measured name: 140 gives 170.
        DropDownWidth = maxwid + 30
        MyBase.OnDropDown(e)
    End Sub

    Protected intBrush As SolidBrush
    Protected intPen As Pen


End Class
