Imports Telerik.Reporting

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Applicants whose preference next to this agrupamento's is in another municipality (MLIM).
    ''' </summary>
    Public Class ListaDeCandidaturasInterMunicipais
        Inherits Report

        ''' <summary>One row: the preference outside the municipality and its applicant.</summary>
        Public Class Formula
            Public Property MunicipioFora As String
            Public Property AgrupamentoFora As String
            Public Property NomeAluno As String
            Public Property NomeEncarregado As String
            Public Property NrsIdetificacao As String
            Public Property OrdemPreferencia As String
        End Class

        ''' <summary>
        ''' saida False lists the incoming applicants (the preference outside comes right before this
        ''' agrupamento's), True the outgoing ones (it comes right after). Rows print in the given order.
        ''' </summary>
        Public Sub SetFormula(rows As List(Of Formula), saida As Boolean)
            Title = "Lista de candidatos com candidaturas inter municipais"
            DocumentName = If(saida, "Saídas", "Entradas")
            Subtitle = If(saida, "Saídas: candidatos cuja opção seguinte à deste agrupamento é noutro município",
                                 "Entradas: candidatos cuja opção anterior à deste agrupamento é noutro município")
            Columns.Add(New ReportColumn("Município", "MunicipioFora"))
            Columns.Add(New ReportColumn("Agrupamento / escola", "AgrupamentoFora"))
            Columns.Add(New ReportColumn("Nome do aluno", "NomeAluno"))
            Columns.Add(New ReportColumn("Encarregado de educação", "NomeEncarregado"))
            Columns.Add(New ReportColumn("N.º identificação", "NrsIdetificacao"))
            Columns.Add(New ReportColumn("Opção", "OrdemPreferencia"))
            DataSource = rows
        End Sub

    End Class

End Namespace
