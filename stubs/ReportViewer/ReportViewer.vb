' Stand-in for Microsoft.Reporting.WinForms (the report viewer control), which no registry here serves.
' It renders no report: RefreshReport reads the .rdlc XML at LocalReport.ReportPath, raises
' SubreportProcessing once for each Subreport element in it, and shows as plain text the report's file
' name, each data source with its name and row count, and each subreport with the data sources its
' handler gave; a path that does not exist or is not a report shows the error text. No server is contacted.
' Only the members that FormMiniBrowser uses are here.
Namespace Microsoft.Reporting.WinForms

    Public Class ReportViewer
        Inherits UserControl

        Private ReadOnly TextReport As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both}
        Public ReadOnly Property LocalReport As New LocalReport
        Public ReadOnly Property ServerReport As New ServerReport
        Public Property ZoomPercent As Integer = 100

        Public Sub New()
            Controls.Add(TextReport)
        End Sub

        ''' <summary>Shows the local report as text, or the error that stops it.</summary>
        Public Sub RefreshReport()
            Try
                TextReport.Text = LocalReport.Describe()
            Catch ex As Exception
                TextReport.Text = ex.Message
            End Try
        End Sub

        Public Sub Clear()
            TextReport.Text = ""
        End Sub
    End Class

    Public Class ServerReport
        Public ReportServerUrl As Uri
    End Class

    Public Class LocalReport
        Public ReportPath As String
        Public ReadOnly DataSources As New List(Of ReportDataSource)
        Public Event SubreportProcessing As SubreportProcessingEventHandler

        Friend Function Describe() As String
            Dim doc As New XmlDocument
            doc.Load(ReportPath)
            If doc.DocumentElement.LocalName <> "Report" Then Throw New FormatException(ReportPath & " is not a report.")
            Dim text As String = "Report " & IO.Path.GetFileName(ReportPath) & vbCrLf & DescribeSources(DataSources, "  ")
            For Each node As XmlElement In doc.SelectNodes("//*[local-name()='Subreport']")
                Dim e As New SubreportProcessingEventArgs(node.Item("ReportName")?.InnerText)
                RaiseEvent SubreportProcessing(Me, e)
                text &= "  Subreport " & e.ReportPath & vbCrLf & DescribeSources(e.DataSources, "    ")
            Next
            Return text
        End Function

        Private Shared Function DescribeSources(ByVal sources As List(Of ReportDataSource), ByVal indent As String) As String
            Dim text As String = ""
            For Each source As ReportDataSource In sources
                Dim rows As Integer = 0
                If TypeOf source.Value Is DataTable Then rows = CType(source.Value, DataTable).Rows.Count
                text &= indent & "Data source " & source.Name & ": " & rows & " rows" & vbCrLf
            Next
            Return text
        End Function
    End Class

    Public Class ReportDataSource
        Public Name As String
        Public Value As Object

        Public Sub New(ByVal name As String, ByVal value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

    Public Delegate Sub SubreportProcessingEventHandler(ByVal sender As Object, ByVal e As SubreportProcessingEventArgs)

    Public Class SubreportProcessingEventArgs
        Inherits EventArgs

        ''' <summary>The subreport's name (its ReportName in the report definition).</summary>
        Public ReadOnly ReportPath As String
        Public ReadOnly DataSources As New List(Of ReportDataSource)

        Public Sub New(ByVal reportPath As String)
            Me.ReportPath = reportPath
        End Sub
    End Class
End Namespace
