' Data holder with auto-properties only and the implicit parameterless constructor. Every property
' therefore starts at its type default until a caller assigns it. Strings and DisciplinasDesejadas
' start as Nothing, Booleans as False and Integers as zero.
Imports System.Numerics

Public Class CandidaturaParaDemos
    Public Property AgrupamentoID As Integer
    Public Property AnoCurricular As Integer
    Public Property AnoCurricularAnoAnterior As Integer
    Public Property AnoLetivo As Integer
    Public Property AreaInfluenciaCasaEncEdu As String
    Public Property AreaInfluenciaCasaAluno As String
    Public Property AreaInfluenciaTrabalhoAluno As String
    Public Property AreaInfluenciaTrabalhoEncEdu As String
    Public Property CandidaturaCondicional As Boolean
    Public Property CodigoAgrupamento As Integer
    Public Property CodigoAgrupamentoAnoAnterior As Integer
    Public Property CodigoEscola As Integer
    Public Property CodigoEscolaAnoAnterior As Integer
    Public Property CodigoMunicipio As Integer
    Public Property ColocadaPorForcaMaior As Boolean
    Public Property ColocadoPorRating As Boolean
    Public Property Curso As Integer
    ''' <summary>
    ''' Unset Date values are Date.MinValue, midnight of 1 January year 1, not Nothing.
    ''' </summary>
    Public Property DataEntrada As Date
    Public Property DataNascimento As Date
    ''' <summary>
    ''' No list is created here, so callers must assign one before adding items.
    ''' </summary>
    Public Property DisciplinasDesejadas As List(Of String)
    Public Property FrequentouIpssDaArea As Boolean
    Public Property InvalidadaPorForcaMaior As Boolean
    Public Property InvalidadaPorMelhorColocacao As Boolean
    Public Property InvalidadaPorOfertaInexistente As Boolean
    Public Property JustificacaoForcaMaior As String
    Public Property NeeCei As Boolean
    Public Property NeeReduzTurma As Boolean
    Public Property NomeAluno As String
    Public Property NumeroDeIdentificacao As String
    Public Property OrdemPreferencia As Integer
    Public Property PaisEstudantesMenores As Boolean
    ''' <summary>
    ''' BigInteger, from the System.Numerics import, so Rating is not limited to the range of Long.
    ''' </summary>
    Public Property Rating As BigInteger
    Public Property TemIrmaosNaEscola As Boolean
End Class
