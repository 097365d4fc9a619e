' Stand-in for the report renderer (Telerik.Reporting.Processing): renders a report or a book of
' reports to "PDF" or "XLSX".
Namespace Telerik.Reporting.Processing

    Public Class ReportProcessor

        ''' <summary>
        ''' deviceInfo is ignored in this stub; in Telerik it passes settings to the rendering
        ''' extension.
        ''' </summary>
        Public Function RenderReport(format As String, reportSource As InstanceReportSource, deviceInfo As Hashtable) As RenderingResult
            Dim reports As New List(Of Report)
            Junta(reportSource.ReportDocument, reports)
            Select Case format.ToUpperInvariant()
                Case "PDF" : Return New RenderingResult(PdfRenderer.Render(reports))
                Case "XLSX" : Return New RenderingResult(XlsxRenderer.Render(reports))
            End Select
            Throw New NotSupportedException("Report format not supported: " & format)
        End Function

        Private Shared Sub Junta(doc As IReportDocument, reports As List(Of Report))
            If TypeOf doc Is Report Then
                reports.Add(DirectCast(doc, Report))
            ElseIf TypeOf doc Is ReportBook Then
                For Each s In DirectCast(doc, ReportBook).ReportSources
                    Junta(s.ReportDocument, reports)
                Next
            End If
        End Sub
    End Class

    Public Class RenderingResult
        Public ReadOnly Property DocumentBytes As Byte()

        Friend Sub New(bytes As Byte())
            DocumentBytes = bytes
        End Sub
    End Class

End Namespace
