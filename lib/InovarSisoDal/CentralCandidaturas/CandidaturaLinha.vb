Namespace InovarSisoDal.CentralCandidaturas

    ''' <summary>
    ''' One preference of an application (school, course and curricular year) held by the central
    ''' server. Exchanged as JSON inside CandidaturaCab.LinhasCandidatura.
    ''' </summary>
    Public Class CandidaturaLinha
        Public Property Id As Integer
        Public Property Fk_CandidaturaCab As Integer
        Public Property NumeroDeIdentificacao As String
        Public Property NomeAluno As String
        Public Property OrdemPreferencia As Integer
        Public Property AnoLetivo As Integer
        Public Property CodigoMunicipio As Integer
        Public Property CodigoAgrupamento As Integer
        Public Property CodigoEscola As Integer
        Public Property NomeEscola As String
        Public Property AnoCurricular As Integer
        Public Property AnoDescricao As String
        Public Property CodigoCurso As Integer
        Public Property NomeCurso As String
        Public Property CursoProfissional As Boolean
        Public Property DisciplinasDesejadas As List(Of String)
        Public Property DisciplinasDeOpcaoSuportadas As Boolean
        Public Property IntegraUnidadeELI As Boolean
        Public Property Validada As Boolean
        ''' <summary>SitsInfluencia values: 0 none, 1 area of influence, 2 claimed.</summary>
        Public Property SitInfluenciaMoradaResidenciaEncEduc As Integer
        Public Property SitInfluenciaMoradaTrabalhoEncEduc As Integer
        Public Property SitInfluenciaMoradaAluno As Integer
        Public Property AreaInfluenciaCasaEncEdu As String
        Public Property AreaInfluenciaCasaAluno As String
        Public Property AreaInfluenciaTrabalhoAluno As String
        Public Property AreaInfluenciaTrabalhoEncEdu As String
        Public Property FrequentouIpssDaArea As Boolean
        Public Property TemIrmaosNaEscola As Boolean
        Public Property NomesIrmaos As String
        ''' <summary>Curricular years of the siblings, e.g. "5,1,".</summary>
        Public Property AnosFreqIrmaos As String
        Public Property ProcessosDosIrmaos As List(Of Integer)
        ''' <summary>Pre-selected for this offer.</summary>
        Public Property ColocadaPorForcaMaior As Boolean
        Public Property InvalidadaPorForcaMaior As Boolean
        Public Property JustificacaoForcaMaior As String
        Public Property BeneficiaFrequencia As Boolean
        Public Property ConfirmadoComoNaoColocado As Boolean
        ''' <summary>Ranking text of the line; a lower text ranks first.</summary>
        Public Property Rating As String
        Public Property Hash As String

        Public Sub New()
            DisciplinasDesejadas = New List(Of String)
        End Sub

        ''' <summary>The desired subjects as one text.</summary>
        Public Function Disciplinas() As String
            If DisciplinasDesejadas Is Nothing Then Return ""
            Return String.Join(", ", DisciplinasDesejadas.Where(Function(x) Not String.IsNullOrWhiteSpace(x)))
        End Function

        ''' <summary>
        ''' Cell text of a catchment status as seen by agrupamento `codigoAgrupamento`: lines of
        ''' another agrupamento only tell whether the area is taken.
        ''' </summary>
        Public Function RetornaDescricaoSitAreaInfluencia(codigoAgrupamento As Integer, situacao As Integer) As String
            Dim outro = If(codigoAgrupamento = Me.CodigoAgrupamento, "", " (outro agrupamento)")
            Select Case situacao
                Case SitsInfluencia.Influencia
                    Return "Sim" & outro
                Case SitsInfluencia.Reclamado
                    Return "Reclamado" & outro
                Case Else
                    Return ""
            End Select
        End Function

    End Class

End Namespace
