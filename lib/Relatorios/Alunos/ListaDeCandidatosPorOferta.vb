Imports Telerik.Reporting

Namespace Relatorios.Alunos

    ''' <summary>
    ''' The applicants to one offer (school and course) (MLC); one report per offer.
    ''' </summary>
    Public Class ListaDeCandidatosPorOferta
        Inherits Report

        ''' <summary>
        ''' Row shape bound by SetFormula. Every property is text, so the caller formats numbers
        ''' beforehand. Each ReportColumn names one of these properties by string, so renaming
        ''' either side must change both.
        ''' </summary>
        Public Class Formula
            Public Property OrdemPreferencia As String
            Public Property NomeAluno As String
            Public Property NrsIdetificacao As String
            Public Property Processo As String
            Public Property Disciplinas As String
            Public Property Tardia As String
        End Class

        ''' <summary>The "Tardia" (late application) column is printed only when incluirColunaTardia is set.</summary>
        Public Sub SetFormula(rows As List(Of Formula), oferta As String, agrupamento As String, ano As String, incluirColunaTardia As Boolean)
            Title = "Lista de candidatos por oferta"
            DocumentName = oferta
            ' Lines are split by vbLf, and the count is rows.Count at the moment SetFormula runs;
            ' for example, three rows print "N.º de candidatos: 3". A rows of Nothing fails here,
            ' before any column is added.
            Subtitle = agrupamento & vbLf & ano & vbLf & oferta & vbLf & "N.º de candidatos: " & rows.Count
            Columns.Add(New ReportColumn("Opção", "OrdemPreferencia"))
            Columns.Add(New ReportColumn("Nome do aluno", "NomeAluno"))
            Columns.Add(New ReportColumn("N.º identificação", "NrsIdetificacao"))
            Columns.Add(New ReportColumn("Processo", "Processo"))
            Columns.Add(New ReportColumn("Disciplina(s) de opção", "Disciplinas"))
            ' Without the flag, the Tardia values are still carried in the rows, but no column
            ' shows them.
            If incluirColunaTardia Then Columns.Add(New ReportColumn("Tardia", "Tardia"))
            DataSource = rows
        End Sub

    End Class

End Namespace
