''' <summary>
''' ReportViewer: FormMiniBrowser as the program creates it, with reports the
''' tests write to a temp folder.
''' </summary>
Public Class ReportViewerTests

    ''' <summary>Writes a small .rdlc (or any file) with the given subreports; returns its path.</summary>
    Private Shared Function WriteReport(ByVal name As String, ParamArray subreports() As String) As String
        ' Each subreport becomes an element whose Name and ReportName are both the given string;
        ' with none, the body has no items.
        Dim items As String = ""
        For Each s As String In subreports
            items &= "<Subreport Name=""" & s & """><ReportName>" & s & "</ReportName></Subreport>"
        Next
        ' CreateDirectory does nothing if the folder exists and WriteAllText overwrites, so
        ' reusing a name replaces the earlier file; the name's extension is what the Open button
        ' tests vary.
        Dim file As String = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "ReportViewerTests")).FullName, name)
        IO.File.WriteAllText(file, "<Report xmlns=""http://schemas.microsoft.com/sqlserver/reporting/2008/01/reportdefinition""><Body><ReportItems>" & items & "</ReportItems></Body></Report>")
        Return file
    End Function

    ''' <summary>The report area's text, one line per entry.</summary>
    Private Shared Function Shown(ByVal f As ReportViewer.FormMiniBrowser) As String
        ' The browser's first child holds the listing; carriage returns are removed so expected
        ' strings need only vbLf line ends.
        Return f.ReportBrowser.Controls(0).Text.Replace(vbCr, "")
    End Function

    Private Shared Function Table(ByVal name As String, ByVal rows As Integer) As DataTable
        ' Assigning to the function name sets its result: a table with one Integer column Id and
        ' rows numbered 1 to rows, whose count the listing shows.
        Table = New DataTable(name)
        Table.Columns.Add("Id", GetType(Integer))
        For i As Integer = 1 To rows
            Table.Rows.Add(i)
        Next
    End Function

    ''' <summary>Runs the program (its entry point, My.Application) and closes its window once it shows.</summary>
    <Fact>
    Public Sub StartOpensWindowAndClosingSavesSettings()
        Dim program As Reflection.Assembly = GetType(ReportViewer.FormMiniBrowser).Assembly
        ' My.Settings is reached by reflection through the non-public shared Settings property,
        ' since the program's generated My module is not visible from the tests.
        Dim settings As Configuration.ApplicationSettingsBase = program.GetType("ReportViewer.My.MySettingsProperty").GetProperty("Settings", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Dim saved, shown As Boolean
        AddHandler settings.SettingsSaving, Sub() saved = True
        ' The timer must start before the entry point runs, because Invoke does not return until
        ' the program's message loop ends; its Tick fires inside that loop.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Dim f As ReportViewer.FormMiniBrowser = Application.OpenForms.OfType(Of ReportViewer.FormMiniBrowser).Single
                               Dim button As ToolStripItem = CType(f.Controls("ToolStrip1"), ToolStrip).Items("ToolStripButtonOpen")
                               ' Also checks that the Open button's image loaded at 16 pixels
                               ' wide.
                               shown = f.Visible AndAlso button.Visible AndAlso button.Image.Width = 16 AndAlso f.ReportBrowser.Visible
                               f.Close()
                           End Sub
        t.Start()
        program.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
        Assert.True(shown)
        Assert.True(saved)
        ' Invoke returns once the window is closed; by then the settings were saved and no
        ' FormMiniBrowser is left open.
        Assert.Empty(Application.OpenForms.OfType(Of ReportViewer.FormMiniBrowser))
    End Sub

    ''' <summary>
    ''' Clicks the toolbar's Open button and chooses path in the file dialog it opens (Mono's dialog:
    ''' types it into the file name box and clicks its Open button).
    ''' </summary>
    Private Shared Sub Choose(ByVal f As ReportViewer.FormMiniBrowser, ByVal path As String)
        ' The dialog is modal, so PerformClick below blocks; the timer set up first runs inside
        ' the dialog's loop and takes the dialog as the last open form.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Dim dlg As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                               For Each c As Control In dlg.Controls
                                   ' Only controls of exactly type ComboBox that already hold text
                                   ' receive the path.
                                   If c.GetType Is GetType(ComboBox) AndAlso c.Text <> "" Then c.Text = path
                               Next
                               For Each c As Control In dlg.Controls
                                   If TypeOf c Is Button AndAlso c.Text = "Open" Then CType(c, Button).PerformClick()
                               Next
                           End Sub
        t.Start()
        CType(f.Controls("ToolStrip1"), ToolStrip).Items("ToolStripButtonOpen").PerformClick()
    End Sub

    <Fact>
    Public Sub OpenButtonLoadsChosenRdlcAndIgnoresOtherFiles()
        Using f As New ReportViewer.FormMiniBrowser
            f.Show()
            Choose(f, WriteReport("chosen.rdlc"))
            Assert.Equal("Report chosen.rdlc" & vbLf, Shown(f))
            ' The .txt file is not loaded, and neither is the missing file below: the listing
            ' still shows chosen.rdlc afterwards.
            Choose(f, WriteReport("chosen.txt"))
            ' The dialog itself refuses a missing file: let it through to reach the form's own check.
            CType(f.GetType.GetProperty("OpenFileDialog1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), OpenFileDialog).CheckFileExists = False
            Choose(f, IO.Path.Combine(IO.Path.GetTempPath(), "missing.rdlc"))
            Assert.Equal("Report chosen.rdlc" & vbLf, Shown(f))
        End Using
    End Sub

    <Fact>
    Public Sub LoadFileShowsReport()
        Using f As New ReportViewer.FormMiniBrowser
            f.Show()
            f.LoadFile(WriteReport("plain.rdlc"))
            Assert.Equal("Report plain.rdlc" & vbLf, Shown(f))
        End Using
    End Sub

    <Fact>
    Public Sub LoadFileWithTableNamesItsDataSourceDataName()
        Using f As New ReportViewer.FormMiniBrowser
            f.Show()
            ' The listing names the source by the third argument, Customers, not by the table's
            ' own name Table1.
            f.LoadFile(WriteReport("data.rdlc"), Table("Table1", 2), "Customers")
            Assert.Equal("Report data.rdlc" & vbLf & "  Data source Customers: 2 rows" & vbLf, Shown(f))
        End Using
    End Sub

    <Fact>
    Public Sub EverySubreportGetsTheTableOnceAlsoOnASecondCall()
        Using f As New ReportViewer.FormMiniBrowser
            f.Show()
            Dim expected As String = "Report subs.rdlc" & vbLf & "  Subreport A" & vbLf & "    Data source Orders: 3 rows" & vbLf & "  Subreport B" & vbLf & "    Data source Orders: 3 rows" & vbLf
            ' With True the table also goes to each subreport, listed once under A and once under
            ' B.
            f.LoadFile(WriteReport("subs.rdlc", "A", "B"), Table("Table1", 3), "Orders", True)
            Assert.Equal(expected, Shown(f))
            ' Loading again, now with a table already named Orders, gives the same listing, with
            ' no source listed twice.
            f.LoadFile(WriteReport("subs.rdlc", "A", "B"), Table("Orders", 3), "Orders", True)
            Assert.Equal(expected, Shown(f))
        End Using
    End Sub
End Class
