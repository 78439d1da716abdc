' Shows local RDLC report files in a ReportViewer, loaded from code by path, by path with a
' DataTable, or picked by the user in an open-file dialog. The DataTable either becomes a data
' source of the main report or is kept in fields and supplied to subreports when the viewer raises
' SubreportProcessing. The bHasSubReport flag records whether that handler was attached, so the
' next load detaches it first.
Imports Microsoft.Reporting.WinForms
Imports System.ComponentModel
Imports System.IO

Public Class FormMiniBrowser

    Public ReadOnly Property ReportBrowser() As Microsoft.Reporting.WinForms.ReportViewer
        Get
            Return ReportViewer1
        End Get
    End Property

    ''' <summary>
    ''' Carica il report
    ''' </summary>
    Public Sub LoadFile(ByVal FileName As String)

        ' Data sources and any subreport handler from an earlier call are left in place.
        ReportViewer1.LocalReport.ReportPath = FileName
        ReportViewer1.RefreshReport()
    End Sub

    ''' <summary>
    ''' Carica il datatable come datasource
    ''' </summary>
    ''' <param name="DataToMerge">Il datasource</param>
    ''' <param name="DataToSubReport">True se e' per il report esterno, false per la visualizzazione</param>
    Public Sub LoadFile(ByVal FileName As String, ByVal DataToMerge As DataTable, ByVal DataName As String, Optional ByVal DataToSubReport As Boolean = False)
        ReportViewer1.Clear()
        ReportViewer1.LocalReport.ReportPath = ""
        ReportViewer1.LocalReport.DataSources.Clear()
        ReportViewer1.LocalReport.ReportPath = FileName


        With ReportViewer1.LocalReport

            ' Detaching before a possible re-attach keeps the handler from being added twice
            ' across repeated loads, which would run it twice per subreport.
            If bHasSubReport Then RemoveHandler .SubreportProcessing, New SubreportProcessingEventHandler(AddressOf OnSubReportLoading)

            If Not DataToMerge Is Nothing Then
                If DataToSubReport Then
                    intData = DataToMerge
                    intDataName = DataName
                    AddHandler .SubreportProcessing, New SubreportProcessingEventHandler(AddressOf OnSubReportLoading)
                Else
                    ' DataName, the dataset name in the report definition, is the data source name.
                    .DataSources.Add(New ReportDataSource(DataName, DataToMerge))
                End If
            End If
            ' Set even when DataToMerge is Nothing and no handler was attached; a later
            ' RemoveHandler then just finds nothing to remove.
            bHasSubReport = DataToSubReport

        End With

        ReportViewer1.RefreshReport()

    End Sub

    Private Sub ToolStripButtonOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonOpen.Click
        ' Loading happens in the FileOk handler below; cancelling the dialog changes nothing.
        OpenFileDialog1.ShowDialog()
    End Sub


    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As CancelEventArgs) Handles OpenFileDialog1.FileOk

        ' Comparing in lower case lets ".RDLC" through; existing files of any other extension are
        ' ignored.
        If File.Exists(OpenFileDialog1.FileName) AndAlso Path.GetExtension(OpenFileDialog1.FileName).ToLower = ".rdlc" Then
            Try
                ReportViewer1.LocalReport.ReportPath = OpenFileDialog1.FileName
                ReportViewer1.RefreshReport()

            Catch ex As Exception

            End Try
        End If
    End Sub

#Region " Subreports "


    Private intData As DataTable
    Private intDataName As String
    Private bHasSubReport As Boolean
    ''' <summary>
    ''' The table used is the one from the latest LoadFile call with DataToSubReport True.
    ''' </summary>
    Private Sub OnSubReportLoading(ByVal sender As Object, ByVal e As SubreportProcessingEventArgs)

        ' Every subreport gets this same table under the DataName it was loaded with.
        e.DataSources.Add(New ReportDataSource(intDataName, intData))

    End Sub
#End Region
End Class
