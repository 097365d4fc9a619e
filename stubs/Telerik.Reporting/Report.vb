' Stand-in for the report renderer (Telerik.Reporting): Report, ReportBook and InstanceReportSource.
' A report here is a title, a subtitle, column heads and the rows of its DataSource.
Namespace Telerik.Reporting

    Public Interface IReportDocument
    End Interface

    Public Class Report
        Inherits System.ComponentModel.Component
        Implements IReportDocument

        ''' <summary>Name of the sheet (spreadsheet) or of the section (PDF).</summary>
        Public Property DocumentName As String = ""
        Public Property Title As String = ""
        ''' <summary>One or more lines (separated by vbLf) under the title.</summary>
        Public Property Subtitle As String = ""
        Public ReadOnly Property Columns As New List(Of ReportColumn)
        ''' <summary>The rows: objects whose properties or fields carry the columns' Field names.</summary>
        Public Property DataSource As IEnumerable

        Friend Function Values() As List(Of String())
            Dim rows As New List(Of String())
            If DataSource Is Nothing Then Return rows
            For Each item In DataSource
                Dim t = item.GetType()
                rows.Add(Columns.Select(Function(c)
                                            Dim p = t.GetProperty(c.Field)
                                            Dim v = If(p IsNot Nothing, p.GetValue(item), t.GetField(c.Field)?.GetValue(item))
                                            Return If(v Is Nothing, "", v.ToString())
                                        End Function).ToArray())
            Next
            Return rows
        End Function
    End Class

    Public Class ReportColumn
        Public ReadOnly Header As String
        Public ReadOnly Field As String

        Public Sub New(header As String, field As String)
            Me.Header = header
            Me.Field = field
        End Sub
    End Class

    ''' <summary>Several reports rendered one after the other into one document.</summary>
    Public Class ReportBook
        Implements IReportDocument

        Public ReadOnly Property ReportSources As New List(Of InstanceReportSource)
    End Class

    Public Class InstanceReportSource
        Public Property ReportDocument As IReportDocument
    End Class

End Namespace
