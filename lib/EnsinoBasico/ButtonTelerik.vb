Imports InovarMais.Core.Shared
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing

Namespace EnsinoBasico

    ''' <summary>
    ''' A report button: collects report pages (AddPage) and renders them, in the order added, into
    ''' one PDF or spreadsheet (Publish).
    ''' </summary>
    Public Class ButtonTelerik

        Public Property ButtonText As String
        Public Property ButtonToolTip As String

        Private ReadOnly _livro As New ReportBook

        ''' <summary>
        ''' Appends the report as the next section (next sheet in a spreadsheet). The report is kept as
        ''' it is now: the caller may dispose it right after. The format is the one Publish gets; the
        ''' last argument (always False here) changes nothing in these lists.
        ''' </summary>
        Public Sub AddPage(report As Report, tipo As DownloadContentType, opcao As Boolean)
            _livro.ReportSources.Add(New InstanceReportSource With {.ReportDocument = report})
        End Sub

        ''' <summary>
        ''' Renders every page added so far into one file of the given type and returns its bytes;
        ''' the pages are then cleared. With send set the file is also handed to the user as a
        ''' download named nome (the button's text when empty) plus extensao. The last argument
        ''' (always False here) changes nothing in these lists.
        ''' </summary>
        Public Function Publish(send As Boolean, tipo As DownloadContentType, extensao As String, nome As String, opcao As Boolean) As Byte()
            Dim formato = If(tipo = DownloadContentType.Excel, "XLSX", "PDF")
            Dim bytes = New ReportProcessor().RenderReport(formato, New InstanceReportSource With {.ReportDocument = _livro}, Nothing).DocumentBytes
            _livro.ReportSources.Clear()
            If send Then InovarMais.Core.Web.FormBase.SaveDownload(bytes, If(String.IsNullOrEmpty(nome), ButtonText, nome) & extensao)
            Return bytes
        End Function

    End Class

End Namespace
