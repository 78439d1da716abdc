''' <summary>
''' The control library as one assembly: a toolbar, a scroll bar and a categorized list hosted and
''' shown on a form.
''' </summary>
Public Class ControlsBuildTests

    <Fact>
    Public Sub ToolBarScrollBarAndListShowOnAForm()
        Using frm As New Form
            frm.ClientSize = New Size(600, 400)
            Dim tb As New BVToolBar
            tb.ButtonSize = New Size(24, 24)
            Dim band As New BVToolBarBand("b1")
            tb.Bands.Add(band)
            band.Buttons.Add(New BVToolBarButton("open"))
            Dim hsb As New CYSANEX.Controls.HScrollBar With {.Location = New Point(0, 100)}
            Dim lst As New CategorizedList With {.Location = New Point(0, 150)}
            lst.Add(Nothing, "red", "colors")
            frm.Controls.AddRange(New Control() {tb, hsb, lst})
            frm.Show()
            Application.DoEvents()
            frm.Refresh()

            Assert.Equal(New Point(12, 2), band.Buttons(0).Location)
            Assert.Equal(New Size(600, 28), tb.Size)
            hsb.Value = 50
            Assert.Equal(50, hsb.Value)
            Assert.True(lst.Visible)
        End Using
    End Sub

End Class
