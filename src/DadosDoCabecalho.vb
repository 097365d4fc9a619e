''' <summary>
''' Plain mutable record of flags, integer codes, a date and address strings, with no logic or
''' validation, so unset members keep their type defaults: False, 0 or Nothing.
''' </summary>
Public Class DadosDoCabecalho
    Public Property MilitarAtivoEncEduc As Boolean
    Public Property NumeroDeIdentificacao As String
    ''' <summary>
    ''' An unset DataNascimento is DateTime.MinValue, not Nothing.
    ''' </summary>
    Public Property DataNascimento As DateTime
    Public Property AnoLetivo As Int32
    Public Property AnoCurricular As Int32
    Public Property CodigoMunicipio As Int32
    Public Property Proveniencia As String
    Public Property CodigoEscola As Int32
    Public Property CodigoAgrupamento As Int32
    Public Property Repetente As Boolean
    Public Property NEECEI As Boolean
    Public Property ReduzTurma As Boolean
    Public Property PaisMenoresEEstudantes As Boolean
    ''' <summary>
    ''' Kept separate from CodigoAgrupamento, and the two are never reconciled here.
    ''' </summary>
    Public Property CodigoAgrupamentoMISIEnvio As Int32
    Public Property codPostalAluno As String
    Public Property MoradaAlunos As String
    Public Property LocalidadeAluno As String
    Public Property codPostalMoradaEncEdu As String
    Public Property MoradaEncEdu As String
    Public Property LocalidadeMoradaEncEdu As String
    Public Property codPostalTrabalhoEncEdu As String
    Public Property MoradaTrabalhoEncEdu As String
    Public Property LocalidadeTrabalhoEncEdu As String
    Public Property Processo As Int32
    Public Property ExcluidaDaSeriacao As Boolean
    Public Property EEDelegadoNaoResidente As Boolean
    ''' <summary>
    ''' Nothing here ties this text to ExcluidaDaSeriacao, so callers must keep the two consistent.
    ''' </summary>
    Public Property JustificacaoDaExclusao As String
    Public Property CandidaturaTardia As Boolean
    ''' <summary>
    ''' Plain Int32 with no range check.
    ''' </summary>
    Public Property EscalaoAbonoFamilia As Int32
    Public Property AnoCurricularAnterior As Int32
End Class
