''' <summary>
''' Lists the installed font family names in a non-editable, owner-drawn, variable-height drop-down,
''' with each name drawn in its own font behind a small icon. Populate fills Items and a
''' name-to-FontFamily hashtable, and both OnMeasureItem and OnDrawItem look up each row's family
''' there to build a 10-point font for it. An item whose name is missing from the table is removed
''' instead of being measured or drawn. OnMeasureItem records the widest row in maxwid, which
''' OnDropDown uses to size the list. Initialize must create the table before Populate runs.
''' </summary>
<System.ComponentModel.Designer("System.Windows.Forms.Design.ComboBoxDesigner, System.Design, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")>
Public Class FontComboBox

    Private nfont As System.Drawing.Font
    Private afont As System.Drawing.Font
    Private both As Boolean
    Private maxwid As Integer
    ''' <summary>
    ''' Drawn after the name in the row's own font only when both is True; the name itself is then
    ''' drawn in afont.
    ''' </summary>
    Private samplestr As String 'sample name and "Hello World"
    Private CurrImg As Image
    ''' <summary>
    ''' Loaded from embedded bitmaps in Populate; OnDrawItem copies ttimg into CurrImg for families
    ''' with a Regular style and Othertimg for the rest.
    ''' </summary>
    Private ttimg, Otimg, Othertimg As Image 'images displayed for tt, Open type and other fonts
    ''' <summary>
    ''' Keyed by family name; whether a key is present decides if a row is measured and drawn or
    ''' removed.
    ''' </summary>
    Private Htbl As Hashtable

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

        Initialize()
    End Sub

    ''' <summary>
    ''' Pixel strip kept at the left of every row for the icon: it is added to each measured width
    ''' and used as the text's X offset.
    ''' </summary>
    Protected Const Espace As Integer = 22

    Public Sub Initialize()
        Htbl = New Hashtable
        MaxDropDownItems = 20
        afont = New System.Drawing.Font("Arial", 10)
        samplestr = " - Hello World"
        both = False
        IntegralHeight = False               'don't take into account border sizes
        Sorted = False
        DropDownStyle = ComboBoxStyle.DropDownList
        ' Variable owner drawing makes the control ask OnMeasureItem for each item's size and
        ' OnDrawItem to paint it.
        DrawMode = DrawMode.OwnerDrawVariable
        Populate()
    End Sub

    ''' <summary>
    ''' Read by both OnMeasureItem and OnDrawItem to choose between name-only rows and
    ''' name-plus-sample rows.
    ''' </summary>
    Public Property ShowExampleText() As Boolean
        Get
            ShowExampleText = both
        End Get
        Set(ByVal Value As Boolean)
            both = Value
        End Set
    End Property

    Protected Sub Populate()
        Dim f As System.Drawing.FontFamily

        Items.Clear()
        For Each f In System.Drawing.FontFamily.Families
            ' A name shared by two installed families is listed once, with the first of them;
            ' Initialize creates a fresh table before each Populate.
            If Htbl.Contains(f.Name) Then Continue For
            Items.Add(f.Name)
            Htbl.Add(f.Name, f)  'add it to the hash table
        Next
        ' An empty font list leaves the box with no selection.
        If Items.Count > 0 Then SelectedIndex = 0
        ' The Type overload resolves each file name as a manifest resource relative to this
        ' class's namespace.
        ttimg = New Bitmap(Me.GetType(), "True Type font.bmp")
        Otimg = New Bitmap(Me.GetType(), "Open Type font.bmp")
        Othertimg = New Bitmap(Me.GetType(), "Other font.bmp")
    End Sub

    ''' <summary>
    ''' Example: a name measuring 80 px wide gives wid = 80 + 22 = 102, raising maxwid if larger.
    ''' With both set, wid is the sample width plus the Arial name width, and the height is the
    ''' taller of the two plus 1. Either way the height is capped at 20.
    ''' </summary>
    Protected Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)
        Dim f As System.Drawing.FontFamily
        Dim g As System.Drawing.Graphics
        Dim wid As Integer
        Dim h1, h2, w1, w2 As Integer
        Dim s As SizeF
        Dim fn As FontFamily

        If e.Index > -1 Then
            If Htbl.Contains(Items(e.Index).ToString()) = False Then
                Items.RemoveAt(e.Index)  'remove it - demo
                Return
            End If
            wid = 0
            g = CreateGraphics()
            f = CType(Htbl(Items(e.Index).ToString()), FontFamily)
            ' Families without a Regular style are measured with the generic sans-serif font
            ' instead.
            If f.IsStyleAvailable(FontStyle.Regular) Then
                nfont = New Font(Items(e.Index).ToString, 10)
            Else
                fn = System.Drawing.FontFamily.GenericSansSerif()
                If fn.IsStyleAvailable(FontStyle.Regular) Then
                    nfont = New Font(fn.Name, 10, FontStyle.Regular)
                Else
                    ' If that font also lacks Regular, nfont keeps whatever font the previous item
                    ' left in it.
                    Debugger.Break()
                End If
                fn.Dispose()
            End If
            ' In the fallback case nfont.Name is the sans-serif family's name, so that name is
            ' what gets measured.
            e.ItemHeight = CInt(g.MeasureString(nfont.Name, nfont).Height) + 1
            wid = CInt(g.MeasureString(nfont.Name, nfont).Width)
            If both = True Then
                s = g.MeasureString(samplestr, nfont)
                h1 = CInt(s.Height)
                s = g.MeasureString(Items(e.Index).ToString, afont)
                h2 = CInt(s.Height)
                s = g.MeasureString(samplestr, nfont)
                w1 = CInt(s.Width)
                s = g.MeasureString(Items(e.Index).ToString, afont)
                w2 = CInt(s.Width)
                If h1 > h2 Then h2 = h1
                e.ItemHeight = h2 + 1
                wid = w1 + w2
            End If

            wid = wid + Espace
            ' maxwid only grows, so the drop-down stays as wide as the widest row measured so far.
            If wid > maxwid Then maxwid = wid

            If e.ItemHeight > 20 Then e.ItemHeight = 20
        End If
        MyBase.OnMeasureItem(e)
    End Sub

    ''' <summary>
    ''' Paints the background and text from Espace to the right, then the icon at the row's left
    ''' edge. Highlight colours are used only while the row has focus.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        Dim f As System.Drawing.FontFamily, fn As FontFamily
        Dim str As String
        Dim wid As Integer
        Dim s As SizeF

        If e.Index > -1 Then
            If Htbl.Contains(Items(e.Index).ToString()) = False Then
                Items.RemoveAt(e.Index)  'remove it - demo
                Return
            End If
            f = CType(Htbl(Items(e.Index).ToString()), FontFamily)
            If f.IsStyleAvailable(FontStyle.Regular) = True Then
                nfont = New Font(Items(e.Index).ToString, 10)
                CurrImg = ttimg
            Else
                fn = System.Drawing.FontFamily.GenericSansSerif()
                CurrImg = Othertimg
                If fn.IsStyleAvailable(FontStyle.Regular) Then
                    nfont = New Font(fn.Name, 10, FontStyle.Regular)
                Else
                    Debugger.Break()
                End If
                fn.Dispose()
            End If
            str = f.Name
            If both = True Then 'draw example also
                s = e.Graphics.MeasureString(str, afont)  'get the size of name string
                ' The sample starts right after the name; a 60 px name puts it at X + 60 + 22.
                wid = CInt(s.Width)  'width of first portion
                If (e.State And DrawItemState.Focus) = 0 Then  'not focused, so draw in normal color
                    e.Graphics.FillRectangle(New SolidBrush(SystemColors.Window), e.Bounds.X + Espace, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                    e.Graphics.DrawString(str, afont, New SolidBrush(SystemColors.WindowText), e.Bounds.X + Espace, e.Bounds.Y)
                    e.Graphics.DrawString(samplestr, nfont, New SolidBrush(SystemColors.WindowText), e.Bounds.X + wid + Espace, e.Bounds.Y)
                Else
                    e.Graphics.FillRectangle(New SolidBrush(SystemColors.Highlight), e.Bounds.X + Espace, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                    e.Graphics.DrawString(str, afont, New SolidBrush(SystemColors.HighlightText), e.Bounds.X + Espace, e.Bounds.Y)
                    e.Graphics.DrawString(samplestr, nfont, New SolidBrush(SystemColors.HighlightText), e.Bounds.X + wid + Espace, e.Bounds.Y)
                End If
            Else  'only one portion to draw
                If (e.State And DrawItemState.Focus) = 0 Then  'draw in normal
                    e.Graphics.FillRectangle(New SolidBrush(SystemColors.Window), e.Bounds.X + Espace, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                    e.Graphics.DrawString(str, nfont, New SolidBrush(SystemColors.WindowText), e.Bounds.X + Espace, e.Bounds.Y)
                Else  'draw in color
                    e.Graphics.FillRectangle(New SolidBrush(SystemColors.Highlight), e.Bounds.X + Espace, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                    e.Graphics.DrawString(str, nfont, New SolidBrush(SystemColors.HighlightText), e.Bounds.X + Espace, e.Bounds.Y)
                End If
            End If
            ' The icon is a square whose side is the row height; with heights capped at 20, it
            ' fits inside the 22 px strip.
            e.Graphics.DrawImage(CurrImg, e.Bounds.X, e.Bounds.Y, e.Bounds.Height, e.Bounds.Height)
        End If
        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
        ' For example, a widest row of 102 gives a drop-down 132 px wide.
        DropDownWidth = maxwid + 30
        MyBase.OnDropDown(e)
    End Sub
End Class
