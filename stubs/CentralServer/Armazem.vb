' Replacement of the municipality's central server: what it keeps (applications with their lines,
' complaints, import logs, school names) in DATADIR/dados.json, and its own settings in
' DATADIR/configuracao.json (periods open for editing and sending, the municipalities' postal
' codes, agrupamento names), read again on every request so they can be edited while it runs.
Imports InovarSisoDal.CentralCandidaturas
Imports ServiceStack.Text

Public Class DadosCentral
    Public Property UltimoIdCandidatura As Integer
    Public Property UltimoIdLinha As Integer
    Public Property UltimoIdReclamacao As Integer
    Public Property Candidaturas As New List(Of CandidaturaCab)
    Public Property Reclamacoes As New List(Of Reclamacao)
    Public Property Logs As New List(Of LogCandidaturas)
    Public Property Escolas As New Dictionary(Of Integer, String)
End Class

''' <summary>One school year and curricular year: may the schools edit, may they send new applications.</summary>
Public Class Periodo
    Public Property AnoLetivo As Integer
    Public Property AnoCurricular As Integer
    Public Property Edicao As Boolean
    Public Property Envio As Boolean
End Class

Public Class Configuracao
    Public Property Periodos As New List(Of Periodo)
    ''' <summary>Per municipality code, the postal codes (or their starts, e.g. "4700") inside it.</summary>
    Public Property CodigosPostais As New Dictionary(Of Integer, List(Of String))
    Public Property NomesAgrupamentos As New Dictionary(Of Integer, String)
End Class

Public Module Armazem

    Public Pasta As String
    Public Dados As DadosCentral
    Public Config As Configuracao

    Private ReadOnly Property FicheiroDados As String
        Get
            Return IO.Path.Combine(Pasta, "dados.json")
        End Get
    End Property

    Private ReadOnly Property FicheiroConfig As String
        Get
            Return IO.Path.Combine(Pasta, "configuracao.json")
        End Get
    End Property

    ''' <summary>
    ''' Reads both files. A missing settings file is written with every curricular year of the
    ''' current calendar year open for editing and sending.
    ''' </summary>
    Public Sub Carrega()
        Dados = If(IO.File.Exists(FicheiroDados), IO.File.ReadAllText(FicheiroDados).FromJson(Of DadosCentral)(), Nothing)
        If Dados Is Nothing Then Dados = New DadosCentral
        If Not IO.File.Exists(FicheiroConfig) Then
            Dim c As New Configuracao
            For Each ano In Listas.AnosCurricularesV2()
                c.Periodos.Add(New Periodo With {.AnoLetivo = Now.Year, .AnoCurricular = ano.Item1, .Edicao = True, .Envio = True})
            Next
            IO.File.WriteAllText(FicheiroConfig, c.ToJson().IndentJson())
        End If
        Config = IO.File.ReadAllText(FicheiroConfig).FromJson(Of Configuracao)()
    End Sub

    Public Sub Grava()
        Dim temp = FicheiroDados & ".tmp"
        IO.File.WriteAllText(temp, Dados.ToJson())
        If IO.File.Exists(FicheiroDados) Then IO.File.Delete(FicheiroDados)
        IO.File.Move(temp, FicheiroDados)
    End Sub

    Public Function PeriodoDe(anoLetivo As Integer, anoCurricular As Integer) As Periodo
        Return Config.Periodos.FirstOrDefault(Function(p) p.AnoLetivo = anoLetivo AndAlso p.AnoCurricular = anoCurricular)
    End Function

    Public Function EdicaoAberta(anoLetivo As Integer, anoCurricular As Integer) As Boolean
        Dim p = PeriodoDe(anoLetivo, anoCurricular)
        Return p IsNot Nothing AndAlso p.Edicao
    End Function

    Public Function EnvioAberto(anoLetivo As Integer, anoCurricular As Integer) As Boolean
        Dim p = PeriodoDe(anoLetivo, anoCurricular)
        Return p IsNot Nothing AndAlso p.Envio
    End Function

    Public Function NomeAgrupamento(codigo As Integer) As String
        Dim nome As String = Nothing
        Return If(Config.NomesAgrupamentos.TryGetValue(codigo, nome), nome, "Agrupamento " & codigo)
    End Function

    Public Function NomeDaEscola(codigo As Integer, Optional conhecido As String = Nothing) As String
        Dim nome As String = Nothing
        If Dados.Escolas.TryGetValue(codigo, nome) Then Return nome
        Return If(String.IsNullOrEmpty(conhecido), "Escola " & codigo, conhecido)
    End Function

    Public Function DescricaoAno(anoCurricular As Integer) As String
        Dim a = Listas.AnosCurricularesV2().FirstOrDefault(Function(x) x.Item1 = anoCurricular)
        Return If(a Is Nothing, anoCurricular.ToString(), a.Item2)
    End Function

    Public Function CabPorId(id As Integer) As CandidaturaCab
        Return Dados.Candidaturas.FirstOrDefault(Function(c) c.Id = id)
    End Function

    Public Function LinhaPorId(id As Integer) As Tuple(Of CandidaturaCab, CandidaturaLinha)
        For Each c In Dados.Candidaturas
            Dim l = c.LinhasCandidatura.FirstOrDefault(Function(x) x.Id = id)
            If l IsNot Nothing Then Return Tuple.Create(c, l)
        Next
        Return Nothing
    End Function

    Public Function NovaLinhaId() As Integer
        Dados.UltimoIdLinha += 1
        Return Dados.UltimoIdLinha
    End Function

    ''' <summary>
    ''' Among the applications of one person in one school year (a portal one and a continuation
    ''' one may coexist), the one a header-only request means: not excluded first, then not from
    ''' the portal, then the oldest.
    ''' </summary>
    Public Function Escolhe(candidatas As IEnumerable(Of CandidaturaCab)) As CandidaturaCab
        Return candidatas.OrderBy(Function(c) c.ExcluidaDaSeriacao).ThenBy(Function(c) Not String.IsNullOrEmpty(c.IdMatriculaDoPortal)).ThenBy(Function(c) c.Id).FirstOrDefault()
    End Function

    ''' <summary>Applications of one person in one year that the calling agrupamento sees (a line there, or sent by it).</summary>
    Public Function DaPessoa(agrupamento As Integer, numero As String, ano As Integer, anoCurricular As Integer) As List(Of CandidaturaCab)
        Return Dados.Candidaturas.Where(Function(c) c.NumeroDeIdentificacao = numero AndAlso c.AnoLetivo = ano AndAlso
                                            (anoCurricular <= 0 OrElse c.LinhasCandidatura.Any(Function(l) l.AnoCurricular = anoCurricular)) AndAlso
                                            (c.CodigoAgrupamentoMISIEnvio = agrupamento OrElse c.LinhasCandidatura.Any(Function(l) l.CodigoAgrupamento = agrupamento))).ToList()
    End Function

End Module
