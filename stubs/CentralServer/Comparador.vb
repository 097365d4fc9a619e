' Replacement of the municipality's central server: api/comparador/* (offers, applicants of an
' offer, and the side-by-side table of the priority criteria), and the ranking text (Rating) of
' each line, built from the same criteria.
Imports InovarSisoDal.CentralCandidaturas
Imports InovarSisoDal.CentralMatriculas

Public Module Comparador

    ''' <summary>Priority criteria of the ranking, most important first.</summary>
    Private ReadOnly Criterios As New List(Of Tuple(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))) From {
        Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Necessidades educativas específicas", Function(c, l) c.NeeCei),
        Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Irmãos no estabelecimento", Function(c, l) l.TemIrmaosNaEscola OrElse Not String.IsNullOrEmpty(l.AnosFreqIrmaos)),
        Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Beneficiário de ASE (escalão 1 ou 2)", Function(c, l) c.EscalaoAbonoFamilia = 1 OrElse c.EscalaoAbonoFamilia = 2),
        Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Residência do EE na área de influência", Function(c, l) l.SitInfluenciaMoradaResidenciaEncEduc = SitsInfluencia.Influencia),
        Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Pais estudantes menores", Function(c, l) c.PaisEstudantesMenores),
        Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Frequentou IPSS da área", Function(c, l) l.FrequentouIpssDaArea),
        Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Trabalho do EE na área de influência", Function(c, l) l.SitInfluenciaMoradaTrabalhoEncEduc = SitsInfluencia.Influencia),
        Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Residência do aluno na área de influência", Function(c, l) l.SitInfluenciaMoradaAluno = SitsInfluencia.Influencia),
        Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Frequentou o agrupamento no ano anterior", Function(c, l) c.CodigoAgrupamentoAnoAnterior = l.CodigoAgrupamento),
        Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Candidatura dentro do prazo", Function(c, l) Not c.CandidaturaTardia)}

    Public Function Trata(p As Pedido) As Resposta
        If p.Segmentos.Length = 2 AndAlso p.Metodo = "POST" Then Return Compara(p)
        Select Case p.Metodo & " " & p.Rota(3)
            Case "GET api/comparador/daofertas" : Return DaOfertas(p)
            Case "GET api/comparador/dacandidaturas" : Return DaCandidaturas(p)
        End Select
        Return SemRota(p)
    End Function

    ''' <summary>
    ''' Ranking text of a line; lower ranks first: excluded or invalidated last, then the
    ''' criteria (0 met, 1 not), the older child, the higher preference.
    ''' </summary>
    Private Function Rating(c As CandidaturaCab, l As CandidaturaLinha) As String
        Return If(c.ExcluidaDaSeriacao OrElse l.InvalidadaPorForcaMaior, "1", "0") &
               String.Concat(Criterios.Select(Function(k) If(k.Item2(c, l), "0", "1"))) &
               c.DataNascimento.ToLocalTime().ToString("yyyyMMdd") & l.OrdemPreferencia.ToString("00")
    End Function

    Public Function ComRating(c As CandidaturaCab) As CandidaturaCab
        c.LinhasCandidatura.ForEach(Sub(l) l.Rating = Rating(c, l))
        Return c
    End Function

    ''' <summary>Schools of the agrupamento with applications in the year, and their courses.</summary>
    Private Function DaOfertas(p As Pedido) As Resposta
        Dim agr = p.SegmentoInt(3), ano = p.SegmentoInt(4), anoCurricular = p.SegmentoInt(5)
        Dim linhas = Dados.Candidaturas.Where(Function(c) c.AnoLetivo = ano).SelectMany(Function(c) c.LinhasCandidatura).
                                        Where(Function(l) l.CodigoAgrupamento = agr AndAlso l.AnoCurricular = anoCurricular).ToList()
        Dim ofertas = linhas.GroupBy(Function(l) l.CodigoEscola).OrderBy(Function(g) g.Key).
            Select(Function(g) New OfertasCentral With {
                .CodigoEscola = g.Key,
                .NomeEscola = NomeDaEscola(g.Key, g.First().NomeEscola),
                .Cursos = g.GroupBy(Function(l) l.CodigoCurso).Select(Function(k) New CursoOferta With {.CodigoCurso = k.Key, .NomeCurso = k.First().NomeCurso}).ToList()}).ToList()
        Return Resposta.Json(ofertas)
    End Function

    ''' <summary>Lines (with the applicant's name and document) at one school and course, in ranking order.</summary>
    Private Function DaCandidaturas(p As Pedido) As Resposta
        Dim ano = p.SegmentoInt(4), anoCurricular = p.SegmentoInt(5), escola = p.SegmentoInt(6), curso = p.SegmentoInt(7)
        Dim linhas As New List(Of CandidaturaLinha)
        For Each c In Dados.Candidaturas.Where(Function(x) x.AnoLetivo = ano AndAlso Not x.ExcluidaDaSeriacao)
            For Each l In c.LinhasCandidatura.Where(Function(x) x.AnoCurricular = anoCurricular AndAlso x.CodigoEscola = escola AndAlso x.CodigoCurso = curso)
                l.NomeAluno = c.NomeAluno
                l.NumeroDeIdentificacao = c.NumeroDeIdentificacao
                l.Rating = Rating(c, l)
                linhas.Add(l)
            Next
        Next
        Return Resposta.Json(linhas.OrderBy(Function(l) l.Rating).ToList())
    End Function

    ''' <summary>
    ''' The criteria of the chosen applicants at one school, as a JSON string: a ";" table with
    ''' "\r\n" between rows, "Sim"/"Não" cells; a one-line message when none is found.
    ''' </summary>
    Private Function Compara(p As Pedido) As Resposta
        Dim d = p.Json(Of DadosComparador)()
        If d Is Nothing OrElse d.Alunos Is Nothing OrElse Not d.Alunos.Any() Then Return Resposta.Json("Não foram indicadas candidaturas a comparar.")
        Dim pares As New List(Of Tuple(Of CandidaturaCab, CandidaturaLinha))
        For Each a In d.Alunos
            Dim numero = If(a.CodigoInterno, a.NIF)
            Dim c = Escolhe(Dados.Candidaturas.Where(Function(x) x.AnoLetivo = d.AnoLetivo AndAlso x.NumeroDeIdentificacao = numero AndAlso
                                                         x.LinhasCandidatura.Any(Function(l) l.CodigoEscola = d.CodigoEscola AndAlso l.AnoCurricular = d.AnoCurricular)))
            If c Is Nothing OrElse pares.Any(Function(x) x.Item1 Is c) Then Continue For
            pares.Add(Tuple.Create(c, c.LinhasCandidatura.First(Function(l) l.CodigoEscola = d.CodigoEscola AndAlso l.AnoCurricular = d.AnoCurricular)))
        Next
        If Not pares.Any() Then Return Resposta.Json("Não foram encontradas as candidaturas a comparar nesta escola.")

        Dim ordem = pares.OrderBy(Function(x) Rating(x.Item1, x.Item2)).ToList()
        Dim linhas As New List(Of String) From {"Critério;" & String.Join(";", pares.Select(Function(x) Limpa(x.Item1.NomeAluno)))}
        For Each k In Criterios
            linhas.Add(k.Item1 & ";" & String.Join(";", pares.Select(Function(x) If(k.Item2(x.Item1, x.Item2), "Sim", "Não"))))
        Next
        linhas.Add("Data de nascimento;" & String.Join(";", pares.Select(Function(x) x.Item1.DataNascimento.ToLocalTime().ToString("dd-MM-yyyy"))))
        linhas.Add("Preferência;" & String.Join(";", pares.Select(Function(x) x.Item2.OrdemPreferencia & ".ª")))
        linhas.Add("Candidatura admitida à seriação;" & String.Join(";", pares.Select(Function(x) If(x.Item1.ExcluidaDaSeriacao OrElse x.Item2.InvalidadaPorForcaMaior, "Não", "Sim"))))
        linhas.Add("Posição na seriação;" & String.Join(";", pares.Select(Function(x) ordem.IndexOf(x) + 1 & ".º")))
        Return Resposta.Json(String.Concat(linhas.Select(Function(x) x & vbCrLf)))
    End Function

    Private Function Limpa(texto As String) As String
        Return If(texto, "").Replace(";", ",")
    End Function

End Module
