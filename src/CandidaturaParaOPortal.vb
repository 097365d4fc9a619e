''' <summary>
''' Data carrier with 28 properties and two constructors. The parameterless one leaves every
''' property at its type default. The other takes 28 arguments in a fixed order and copies each into
''' the property of the same name. The last four parameters carry a var prefix, and varProveniencias
''' goes to Proveniencia. VB names are case-insensitive, so most parameters share their property's
''' name, and Me. is what makes each assignment reach the property. Without it, the parameter would
''' be assigned to itself and the property would stay empty. Many adjacent parameters share a type,
''' so swapped arguments still compile. disciplinasDesejadas is stored as the caller's list
''' reference.
''' </summary>
Public Class CandidaturaParaOPortal
    Public Property numeroDeIdentificacao As String
    Public Property nomeAluno As String
    Public Property ordemPreferencia As Integer
    Public Property anoLetivo As Integer
    Public Property codigoMunicipio As Integer
    Public Property codigoAgrupamento As Integer
    Public Property codigoEscola As Integer
    Public Property anoCurricular As Integer
    Public Property curso As Integer
    Public Property disciplinasDesejadas As List(Of String)
    Public Property dataNascimento As Date
    Public Property neeReduzTurma As Boolean
    Public Property neeCei As Boolean
    Public Property candidaturaCondicional As Boolean
    Public Property paisEstudantesMenores As Boolean
    Public Property temIrmaosNaEscola As Boolean
    Public Property areaInfluenciaCasaAluno As String
    Public Property areaInfluenciaTrabalhoAluno As String
    Public Property areaInfluenciaCasaEncEdu As String
    Public Property areaInfluenciaTrabalhoEncEdu As String
    Public Property codigoAgrupamentoAnoAnterior As Integer
    Public Property codigoEscolaAnoAnterior As Integer
    Public Property anoCurricularAnoAnterior As Integer
    Public Property frequentouIpssDaArea As Boolean
    Public Property Proveniencia As String
    Public Property CodigoInterno As String
    Public Property IdExterno As Integer
    Public Property IdMatriculaDoPortal As Integer

    Sub New()

    End Sub
    Sub New(ByVal numeroDeIdentificacao As String, ByVal nomeAluno As String, ByVal ordemPreferencia As Integer, ByVal anoLetivo As Integer, ByVal codigoMunicipio As Integer, ByVal codigoAgrupamento As Integer, ByVal codigoEscola As Integer, ByVal anoCurricular As Integer, ByVal curso As Integer, ByVal disciplinasDesejadas As List(Of String), ByVal dataNascimento As Date, ByVal neeReduzTurma As Boolean, ByVal neeCei As Boolean, ByVal candidaturaCondicional As Boolean, ByVal paisEstudantesMenores As Boolean, ByVal temIrmaosNaEscola As Boolean, ByVal areaInfluenciaCasaAluno As String, ByVal areaInfluenciaTrabalhoAluno As String, ByVal areaInfluenciaCasaEncEdu As String, ByVal areaInfluenciaTrabalhoEncEdu As String, ByVal codigoAgrupamentoAnoAnterior As Integer, ByVal codigoEscolaAnoAnterior As Integer, ByVal anoCurricularAnoAnterior As Integer, ByVal frequentouIpssDaArea As Boolean, ByVal varProveniencias As String, ByVal varCodigoInterno As String, ByVal varIdExterno As Integer, ByVal varIdMatriculaDoPortal As Integer)

        Me.numeroDeIdentificacao = numeroDeIdentificacao
        Me.nomeAluno = nomeAluno
        Me.ordemPreferencia = ordemPreferencia
        Me.anoLetivo = anoLetivo
        Me.codigoMunicipio = codigoMunicipio
        Me.codigoAgrupamento = codigoAgrupamento
        Me.codigoEscola = codigoEscola
        Me.anoCurricular = anoCurricular
        Me.curso = curso
        Me.disciplinasDesejadas = disciplinasDesejadas
        Me.dataNascimento = dataNascimento
        Me.neeReduzTurma = neeReduzTurma
        Me.neeCei = neeCei
        Me.candidaturaCondicional = candidaturaCondicional
        Me.paisEstudantesMenores = paisEstudantesMenores
        Me.temIrmaosNaEscola = temIrmaosNaEscola
        Me.areaInfluenciaCasaAluno = areaInfluenciaCasaAluno
        Me.areaInfluenciaTrabalhoAluno = areaInfluenciaTrabalhoAluno
        Me.areaInfluenciaCasaEncEdu = areaInfluenciaCasaEncEdu
        Me.areaInfluenciaTrabalhoEncEdu = areaInfluenciaTrabalhoEncEdu
        Me.codigoAgrupamentoAnoAnterior = codigoAgrupamentoAnoAnterior
        Me.codigoEscolaAnoAnterior = codigoEscolaAnoAnterior
        Me.anoCurricularAnoAnterior = anoCurricularAnoAnterior
        Me.frequentouIpssDaArea = frequentouIpssDaArea
        Me.Proveniencia = varProveniencias
        Me.CodigoInterno = varCodigoInterno
        Me.IdExterno = varIdExterno
        Me.IdMatriculaDoPortal = varIdMatriculaDoPortal
    End Sub


End Class
