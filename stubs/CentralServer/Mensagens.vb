' Replacement of the municipality's central server: the wire shapes it exchanges that the
' program defines in its own files (src is a WinExe and is not referenced); names as the client
' writes them.
Public Class DadosDoCabecalho
    Public Property MilitarAtivoEncEduc As Boolean
    Public Property NumeroDeIdentificacao As String
    Public Property DataNascimento As DateTime
    Public Property AnoLetivo As Integer
    Public Property AnoCurricular As Integer
    Public Property CodigoMunicipio As Integer
    Public Property Proveniencia As String
    Public Property CodigoEscola As Integer
    Public Property CodigoAgrupamento As Integer
    Public Property Repetente As Boolean
    Public Property NEECEI As Boolean
    Public Property ReduzTurma As Boolean
    Public Property PaisMenoresEEstudantes As Boolean
    Public Property CodigoAgrupamentoMISIEnvio As Integer
    Public Property codPostalAluno As String
    Public Property MoradaAlunos As String
    Public Property LocalidadeAluno As String
    Public Property codPostalMoradaEncEdu As String
    Public Property MoradaEncEdu As String
    Public Property LocalidadeMoradaEncEdu As String
    Public Property codPostalTrabalhoEncEdu As String
    Public Property MoradaTrabalhoEncEdu As String
    Public Property LocalidadeTrabalhoEncEdu As String
    Public Property Processo As Integer
    Public Property ExcluidaDaSeriacao As Boolean
    Public Property EEDelegadoNaoResidente As Boolean
    Public Property JustificacaoDaExclusao As String
    Public Property CandidaturaTardia As Boolean
    Public Property EscalaoAbonoFamilia As Integer
End Class

Public Class DadosDaLinhaDaCandidatura
    Public Property Fk_CandidaturasCab As Integer
    Public Property AnoCurricular As Integer
    Public Property CodigoMunicipio As Integer
    Public Property CodigoEscola As Integer
    Public Property CodigoEscolaAntiga As Integer
    Public Property CodigoAgrupamento As Integer
    Public Property CodigoCurso As Integer
    Public Property NomeCurso As String
    Public Property Disciplinas As List(Of String)
    Public Property IPSS As Boolean
    Public Property TemIrmaoNaEscola As Boolean
    Public Property AnosEscolariedadeDosIrmaos As String
    Public Property NomeDosIrmaos As String
    Public Property ProcessosDosIrmaos As List(Of Integer)
    Public Property DisciplinasDeOpcaoSuportadas As Boolean
    Public Property IntegraUnidadeELI As Boolean
End Class

''' <summary>Import log sent by a school; Data is the server's time of receipt.</summary>
Public Class LogCandidaturas
    Public Property CodigoMunicipio As Integer
    Public Property CodigoAgrupamento As Integer
    Public Property Tipo As Integer
    Public Property DescricaoDoLog As String
    Public Property LoginInovar As String
    Public Property AnoLetivo As String
    Public Property CodAnoCurricular As Integer
    Public Property AnoCurricular As String
    Public Property Data As DateTime
End Class

Public Class ApagaCandidatura
    Public Property CodigoAgrupamento As Integer
    Public Property AnoLetivo As Integer
    Public Property NumeroIdentificacao As String
    Public Property AnoCurricular As Integer
End Class

Public Class UpdatePropCandidatura
    Public Property IdCandidatura As Integer
    Public Property Propvalue As String
End Class

Public Class UpdateIrmaosAnos
    Public Property IdCandidatura As Integer
    Public Property Irmaos As String
    Public Property Anos As String
    Public Property lProcessos As List(Of Integer)
End Class

Public Class ObjPost
    Public Property anoLetivo As Integer
    Public Property codigoAgrupamento As Integer
    Public Property anoCurricular As Integer
    Public Property lNifs As List(Of String)
End Class

Public Class MatriculaHash
    Public Property IdMatricula As String
    Public Property Hash As String
    Public Property HashLinhas As New List(Of Oferta)

    Public Class Oferta
        Public Property Ordem As Integer
        Public Property Hash As String
    End Class
End Class

Public Class School
    Public Property codigo As Integer
    Public Property nome As String
End Class

Public Class OfertasCentral
    Public Property CodigoEscola As Integer
    Public Property NomeEscola As String
    Public Property Cursos As New List(Of CursoOferta)
End Class

Public Class CursoOferta
    Public Property CodigoCurso As Integer
    Public Property NomeCurso As String
End Class

Public Class PublicacaoColocados
    Public Property IdAno As Integer
    Public Property NomeAno As String
    Public Property URLDownloadFicheiro As String
End Class

Public Enum EstadoReclamacao
    Pendente
    Aceite
    NaoAceite
    AceitePeloMunicipio
    NaoAceitePeloMunicipio
    Cancelada
End Enum

''' <summary>
''' A complaint as the client reads it, plus what only the server keeps: the address it is about
''' (TipoMorada: ResidenciaEE, TrabalhoEE or ResidenciaAluno) and the curricular year.
''' </summary>
Public Class Reclamacao
    Public Property Id As Integer
    Public Property NumeroDeIdentificacao As String
    Public Property Nome As String
    Public Property CodigoAgrupamentoReclama As Integer
    Public Property CodigoEscolaReclama As Integer
    Public Property NomeEscolaReclama As String
    Public Property NomeAgrupamentoReclama As String
    Public Property CodigoAgrupamentoReclamado As Integer
    Public Property CodigoEscolaReclamada As Integer
    Public Property NomeEscolaReclamada As String
    Public Property NomeAgrupamentoReclamado As String
    Public Property MoradaReclamada As String
    Public Property DataReclamacao As DateTime
    Public Property Estado As EstadoReclamacao
    Public Property DataEstado As DateTime
    Public Property AnoLetivo As Integer
    Public Property CodigoMunicipio As Integer
    Public Property IDCandidatura As Integer
    Public Property TipoMorada As String
    Public Property AnoCurricular As Integer
End Class
