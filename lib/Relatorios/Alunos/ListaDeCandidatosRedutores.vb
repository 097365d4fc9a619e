Imports Telerik.Reporting

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Applicants who reduce the class size (MLR), one row each.
    ''' </summary>
    Public Class ListaDeCandidatosRedutores
        Inherits Report

        ''' <summary>
        ''' Text-only row. Each property name is the data field string given to a ReportColumn in
        ''' SetFormula, so the two must be renamed together. The columns are added there in a
        ''' different order from this declaration.
        ''' </summary>
        Public Class Formula
            Public Property NomeAluno As String
            Public Property NrsIdetificacao As String
            Public Property Processo As String
            Public Property OrdemPreferencia As String
            Public Property Escola As String
            Public Property Curso As String
        End Class

        Public Sub SetFormula(rows As List(Of Formula), agrupamento As String, ano As String)
            Title = "Lista de candidatos redutores"
            DocumentName = "Candidatos redutores"
            ' Unlike the per-offer list, this subtitle has no offer line, and DocumentName is
            ' fixed rather than taken from the data. The count is rows.Count when SetFormula runs,
            ' so a rows of Nothing fails here.
            Subtitle = agrupamento & vbLf & ano & vbLf & "N.º de candidatos: " & rows.Count
            Columns.Add(New ReportColumn("Nome do aluno", "NomeAluno"))
            Columns.Add(New ReportColumn("N.º identificação", "NrsIdetificacao"))
            Columns.Add(New ReportColumn("Processo", "Processo"))
            Columns.Add(New ReportColumn("Opção", "OrdemPreferencia"))
            Columns.Add(New ReportColumn("Escola", "Escola"))
            Columns.Add(New ReportColumn("Curso", "Curso"))
            DataSource = rows
        End Sub

    End Class

End Namespace
