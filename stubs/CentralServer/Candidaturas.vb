' Replacement of the municipality's central server: api/candidaturas/* (applications, their
' lines, permissions, logs, hashes, attachments and published placement lists).
Imports InovarSisoDal.CentralCandidaturas

Public Module Candidaturas

    Private Const TextoAdiamento As String = "Adiamento de ingresso aceite."

    Public Function Trata(p As Pedido) As Resposta
        Select Case p.Metodo & " " & p.Rota(3)
            Case "GET api/candidaturas/getforanoletivo" : Return GetForAnoLetivo(p)
            Case "GET api/candidaturas/getbyid" : Return GetByID(p)
            Case "GET api/candidaturas/edicaocandidaturas" : Return Permissao(p, True)
            Case "GET api/candidaturas/enviodecandidaturas" : Return Permissao(p, False)
            Case "POST api/candidaturas/validacandidatura" : Return ValidaCandidatura(p)
            Case "GET api/candidaturas/marcacolucacaonalinha" : Return MarcaColocacao(p)
            Case "POST api/candidaturas/atualizadadoscandidatura" : Return AtualizaDadosCandidatura(p)
            Case "POST api/candidaturas/corrigedadoscandidaturainovaralunos" : Return CorrigeDados(p)
            Case "POST api/candidaturas/recebelog" : Return RecebeLog(p)
            Case "GET api/candidaturas/getlogimportacao" : Return GetLogImportacao(p)
            Case "POST api/candidaturas/atualizadadosdalinhadacandidatura" : Return AtualizaLinha(p)
            Case "POST api/candidaturas/apagacandidaturadaescola" : Return ApagaCandidaturaDaEscola(p)
            Case "POST api/candidaturas/novacandidatura" : Return NovaCandidatura(p)
            Case "POST api/candidaturas/gethashesfor" : Return GetHashesFor(p)
            Case "GET api/candidaturas/getcandidaturabyidportal" : Return GetByIdPortal(p)
            Case "DELETE api/candidaturas/byidportal" : Return DeleteByIdPortal(p)
            Case "POST api/candidaturas/updateirmaoscandidatura" : Return UpdateIrmaos(p)
            Case "GET api/candidaturas/updateescalao" : Return UpdateEscalao(p)
            Case "POST api/candidaturas/updatenaocolocacao" : Return UpdateNaoColocacao(p)
            Case "POST api/candidaturas/updateschools" : Return UpdateSchools(p)
            Case "POST api/candidaturas/adiaringresso" : Return AdiarIngresso(p)
            Case "POST api/candidaturas/updateanotacoes" : Return UpdateAnotacoes(p)
            Case "POST api/candidaturas/novalinhacandidaturacondicional" : Return NovaLinhaCondicional(p)
            Case "POST api/candidaturas/getalunosparafora" : Return GetAlunosParaFora(p)
            Case "POST api/candidaturas/sendfiles" : Return Ficheiros.SendFiles(p)
            Case "POST api/candidaturas/savertp" : Return Ficheiros.SaveRTP(p)
            Case "GET api/candidaturas/getrtp" : Return Ficheiros.GetRTP(p)
            Case "POST api/candidaturas/deletertp" : Return Ficheiros.DeleteRTP(p)
            Case "GET api/candidaturas/verificarcolocados" : Return Ficheiros.VerificarColocados(p)
            Case "GET api/candidaturas/downloadcolocados" : Return Ficheiros.DownloadColocados(p)
        End Select
        Return SemRota(p)
    End Function

    ''' <summary>Applications of the year with a line of the agrupamento in the curricular year, with all their lines.</summary>
    Private Function GetForAnoLetivo(p As Pedido) As Resposta
        Dim agr = p.SegmentoInt(3), ano = p.SegmentoInt(4), anoCurricular = p.SegmentoInt(5)
        Dim lista = Dados.Candidaturas.Where(Function(c) c.AnoLetivo = ano AndAlso
                        c.LinhasCandidatura.Any(Function(l) l.AnoCurricular = anoCurricular AndAlso l.CodigoAgrupamento = agr)).ToList()
        Return Resposta.Json(lista.Select(AddressOf Comparador.ComRating).ToList())
    End Function

    Private Function GetByID(p As Pedido) As Resposta
        Dim c = CabPorId(p.HeaderInt("id"))
        Return If(c Is Nothing, Resposta.Vazio(), Resposta.Json(Comparador.ComRating(c)))
    End Function

    ''' <summary>200 when the settings open the school year and curricular year for editing (or sending); 400 otherwise.</summary>
    Private Function Permissao(p As Pedido, edicao As Boolean) As Resposta
        Dim ano = p.HeaderInt("AnoLetivo"), anoCurricular = p.HeaderInt("AnoCurricular")
        Dim aberto = If(edicao, EdicaoAberta(ano, anoCurricular), EnvioAberto(ano, anoCurricular))
        Dim operacao = If(edicao, "A edição de candidaturas", "O envio de candidaturas")
        If aberto Then Return Resposta.Ok(operacao & " está disponível.")
        Return Resposta.Recusa(operacao & " ao " & DescricaoAno(anoCurricular) & " em " & ano & " não está disponível na central.")
    End Function

    ''' <summary>Sets Validada on the lines of the calling agrupamento.</summary>
    Private Function ValidaCandidatura(p As Pedido) As Resposta
        Dim c = CabPorId(p.HeaderInt("id"))
        If c Is Nothing Then Return Resposta.NaoEncontrado("Candidatura não encontrada.")
        Dim linhas = c.LinhasCandidatura.Where(Function(l) l.CodigoAgrupamento = p.Agrupamento).ToList()
        If Not linhas.Any() Then Return Resposta.Recusa("A candidatura não tem linhas deste agrupamento.")
        Dim estado = p.HeaderBool("estado")
        linhas.ForEach(Sub(l) l.Validada = estado)
        Grava()
        Return Resposta.Ok(If(estado, "Candidatura validada.", "Validação da candidatura retirada."))
    End Function

    ''' <summary>Pre-selects (or not) one line of the calling agrupamento.</summary>
    Private Function MarcaColocacao(p As Pedido) As Resposta
        Dim cl = LinhaPorId(p.HeaderInt("id"))
        If cl Is Nothing Then Return Resposta.NaoEncontrado("Linha da candidatura não encontrada.")
        If cl.Item2.CodigoAgrupamento <> p.Agrupamento Then Return Resposta.Recusa("A linha não é deste agrupamento.")
        cl.Item2.ColocadaPorForcaMaior = p.HeaderBool("colocado")
        Grava()
        Return Resposta.Ok("Pré-seleção gravada.")
    End Function

    ''' <summary>Header data of an application, found by document number, school year and curricular year.</summary>
    Private Function AtualizaDadosCandidatura(p As Pedido) As Resposta
        Dim d = p.Json(Of DadosDoCabecalho)()
        If d Is Nothing OrElse String.IsNullOrEmpty(d.NumeroDeIdentificacao) Then Return Resposta.Recusa("Dados da candidatura em falta.")
        Dim c = Escolhe(DaPessoa(p.Agrupamento, d.NumeroDeIdentificacao, d.AnoLetivo, d.AnoCurricular))
        If c Is Nothing Then Return Resposta.NaoEncontrado("Candidatura não encontrada.")
        If Not EdicaoAberta(c.AnoLetivo, c.LinhasCandidatura.Max(Function(l) l.AnoCurricular)) Then Return Resposta.Recusa("A central não está a aceitar modificações nesta candidatura.")

        ' Null texts, a zero code or process number and an unset date mean "not sent".
        c.MilitarAtivoEncEduc = d.MilitarAtivoEncEduc
        c.NeeCei = d.NEECEI
        c.NeeReduzTurma = d.ReduzTurma
        c.PaisEstudantesMenores = d.PaisMenoresEEstudantes
        c.Repetente = d.Repetente
        c.ExcluidaDaSeriacao = d.ExcluidaDaSeriacao
        c.EncarregadoDelegadoNaoResidente = d.EEDelegadoNaoResidente
        c.CandidaturaTardia = d.CandidaturaTardia
        c.EscalaoAbonoFamilia = d.EscalaoAbonoFamilia
        If d.CodigoAgrupamento > 0 Then c.CodigoAgrupamentoAnoAnterior = d.CodigoAgrupamento
        If d.CodigoEscola > 0 Then c.CodigoEscolaAnoAnterior = d.CodigoEscola
        If d.CodigoMunicipio > 0 Then c.CodigoMunicipio = d.CodigoMunicipio
        If d.Processo > 0 Then c.Processo = d.Processo
        If d.DataNascimento.Year > 1 Then c.DataNascimento = d.DataNascimento
        c.Proveniencia = If(d.Proveniencia, c.Proveniencia)
        c.JustificacaoDaExclusao = If(d.JustificacaoDaExclusao, c.JustificacaoDaExclusao)
        c.MoaradaAluno = If(d.MoradaAlunos, c.MoaradaAluno)
        c.CodigoPostalAluno = If(d.codPostalAluno, c.CodigoPostalAluno)
        c.LocalidadeAluno = If(d.LocalidadeAluno, c.LocalidadeAluno)
        c.MoaradaResidenciaEncEduc = If(d.MoradaEncEdu, c.MoaradaResidenciaEncEduc)
        c.CodigoPostalResidenciaEncEduc = If(d.codPostalMoradaEncEdu, c.CodigoPostalResidenciaEncEduc)
        c.LocalidadeResidenciaEncEduc = If(d.LocalidadeMoradaEncEdu, c.LocalidadeResidenciaEncEduc)
        c.MoaradaTrabalhoEncEduc = If(d.MoradaTrabalhoEncEdu, c.MoaradaTrabalhoEncEduc)
        c.CodigoPostalTrabalhoEncEduc = If(d.codPostalTrabalhoEncEdu, c.CodigoPostalTrabalhoEncEduc)
        c.LocalidadeTrabalhoEncEduc = If(d.LocalidadeTrabalhoEncEdu, c.LocalidadeTrabalhoEncEduc)
        Grava()
        Return Resposta.Ok("Candidatura atualizada com sucesso.")
    End Function

    ''' <summary>
    ''' The school's own record of the pupil (process number, last year's school) on every
    ''' application of that person and year, marked as corrected so it is not sent again.
    ''' </summary>
    Private Function CorrigeDados(p As Pedido) As Resposta
        Dim d = p.Json(Of DadosDoCabecalho)()
        If d Is Nothing OrElse String.IsNullOrEmpty(d.NumeroDeIdentificacao) Then Return Resposta.Recusa("Dados da candidatura em falta.")
        Dim lista = DaPessoa(p.Agrupamento, d.NumeroDeIdentificacao, d.AnoLetivo, d.AnoCurricular)
        If Not lista.Any() Then Return Resposta.NaoEncontrado("Candidatura não encontrada.")
        For Each c In lista
            If d.Processo > 0 Then c.Processo = d.Processo
            c.CodigoEscolaAnoAnterior = d.CodigoEscola
            c.CodigoAgrupamentoAnoAnterior = d.CodigoAgrupamento
            c.CorrigidaPeloInovarAlunos = True
        Next
        Grava()
        Return Resposta.Ok("Candidatura corrigida com sucesso.")
    End Function

    Private Function RecebeLog(p As Pedido) As Resposta
        Dim l = p.Json(Of LogCandidaturas)()
        If l Is Nothing Then Return Resposta.Recusa("Registo em falta.")
        If l.CodigoAgrupamento <= 0 Then l.CodigoAgrupamento = p.Agrupamento
        If l.CodigoMunicipio <= 0 Then l.CodigoMunicipio = p.Municipio
        If String.IsNullOrEmpty(l.AnoLetivo) Then l.AnoLetivo = p.Header("AnoLetivo")
        l.Data = DateTime.UtcNow
        Dados.Logs.Add(l)
        Grava()
        Return Resposta.Ok("Registo gravado com sucesso.")
    End Function

    ''' <summary>Time of the calling agrupamento's latest import log for the curricular year and school year, as a JSON string ("" when none).</summary>
    Private Function GetLogImportacao(p As Pedido) As Resposta
        Dim anoCurricular = p.SegmentoInt(3), ano = p.Segmento(4)
        Dim ultimo = Dados.Logs.Where(Function(l) l.CodigoAgrupamento = p.Agrupamento AndAlso l.CodAnoCurricular = anoCurricular AndAlso l.AnoLetivo = ano).
                                OrderByDescending(Function(l) l.Data).FirstOrDefault()
        Return Resposta.Json(If(ultimo Is Nothing, "", ultimo.Data.ToLocalTime().ToString("dd-MM-yyyy HH:mm")))
    End Function

    ''' <summary>The line at the old school (same curricular year) moves to the new school and takes the line data sent.</summary>
    Private Function AtualizaLinha(p As Pedido) As Resposta
        Dim d = p.Json(Of DadosDaLinhaDaCandidatura)()
        If d Is Nothing Then Return Resposta.Recusa("Dados da linha em falta.")
        Dim c = CabPorId(d.Fk_CandidaturasCab)
        If c Is Nothing Then Return Resposta.NaoEncontrado("Candidatura não encontrada.")
        Dim l = c.LinhasCandidatura.Where(Function(x) x.CodigoEscola = d.CodigoEscolaAntiga AndAlso (d.AnoCurricular <= 0 OrElse x.AnoCurricular = d.AnoCurricular)).
                                    OrderByDescending(Function(x) x.CodigoCurso = d.CodigoCurso).FirstOrDefault()
        If l Is Nothing Then Return Resposta.NaoEncontrado("Linha da candidatura não encontrada.")
        If Not EdicaoAberta(c.AnoLetivo, l.AnoCurricular) Then Return Resposta.Recusa("A central não está a aceitar modificações nesta candidatura.")
        If d.CodigoEscola <> d.CodigoEscolaAntiga AndAlso c.LinhasCandidatura.Any(Function(x) x IsNot l AndAlso x.CodigoEscola = d.CodigoEscola AndAlso x.AnoCurricular = l.AnoCurricular AndAlso x.CodigoCurso = d.CodigoCurso) Then
            Return Resposta.Recusa("A candidatura já tem uma preferência nessa escola e curso.")
        End If
        If l.CodigoEscola <> d.CodigoEscola Then l.NomeEscola = NomeDaEscola(d.CodigoEscola, "")
        l.CodigoEscola = d.CodigoEscola
        If d.CodigoAgrupamento > 0 Then l.CodigoAgrupamento = d.CodigoAgrupamento
        If d.CodigoMunicipio > 0 Then l.CodigoMunicipio = d.CodigoMunicipio
        If d.CodigoCurso > 0 Then
            l.CodigoCurso = d.CodigoCurso
            l.NomeCurso = d.NomeCurso
        End If
        l.FrequentouIpssDaArea = d.IPSS
        l.TemIrmaosNaEscola = d.TemIrmaoNaEscola
        l.AnosFreqIrmaos = d.AnosEscolariedadeDosIrmaos
        l.NomesIrmaos = d.NomeDosIrmaos
        If d.ProcessosDosIrmaos IsNot Nothing Then l.ProcessosDosIrmaos = d.ProcessosDosIrmaos
        l.DisciplinasDeOpcaoSuportadas = d.DisciplinasDeOpcaoSuportadas
        l.IntegraUnidadeELI = d.IntegraUnidadeELI
        If d.Disciplinas IsNot Nothing Then l.DisciplinasDesejadas = d.Disciplinas
        Grava()
        Return Resposta.Ok("Linha da candidatura atualizada com sucesso.")
    End Function

    ''' <summary>Removes a continuation application (not from the portal) sent by the agrupamento; the reason phrase tells the outcome.</summary>
    Private Function ApagaCandidaturaDaEscola(p As Pedido) As Resposta
        Dim a = p.Json(Of ApagaCandidatura)()
        If a Is Nothing Then Return Resposta.Recusa("Pedido em falta.")
        Dim lista = Dados.Candidaturas.Where(Function(c) c.NumeroDeIdentificacao = a.NumeroIdentificacao AndAlso c.AnoLetivo = a.AnoLetivo AndAlso
                                                 c.CodigoAgrupamentoMISIEnvio = a.CodigoAgrupamento AndAlso String.IsNullOrEmpty(c.IdMatriculaDoPortal) AndAlso
                                                 c.LinhasCandidatura.Any(Function(l) l.AnoCurricular = a.AnoCurricular)).ToList()
        If Not lista.Any() Then
            Dim r = Resposta.NaoEncontrado("Candidatura não encontrada.")
            r.Razao = "Candidatura nao encontrada"
            Return r
        End If
        lista.ForEach(AddressOf Remove)
        Grava()
        Dim ok = Resposta.Ok("Candidatura removida.")
        ok.Razao = "Candidatura removida"
        Return ok
    End Function

    Private Sub Remove(c As CandidaturaCab)
        Dados.Candidaturas.Remove(c)
        Dados.Reclamacoes.RemoveAll(Function(r) r.IDCandidatura = c.Id)
        Ficheiros.ApagaRTP(c.Id)
    End Sub

    ''' <summary>
    ''' Stores an application. An existing Id takes the lines with a new preference order; a
    ''' known portal number updates that application; the same person already sent (same pupil id,
    ''' or same document in the same year and curricular year outside the portal) is "supérflua";
    ''' otherwise it is created.
    ''' </summary>
    Private Function NovaCandidatura(p As Pedido) As Resposta
        Dim n = p.Json(Of CandidaturaCab)()
        If n Is Nothing OrElse String.IsNullOrWhiteSpace(n.NumeroDeIdentificacao) Then Return Resposta.Recusa("Candidatura sem número de identificação.")
        If n.LinhasCandidatura Is Nothing OrElse Not n.LinhasCandidatura.Any() Then Return Resposta.Recusa("Candidatura sem preferências.")
        If n.CodigoMunicipio <= 0 Then n.CodigoMunicipio = p.Municipio
        If n.CodigoAgrupamentoMISIEnvio <= 0 Then n.CodigoAgrupamentoMISIEnvio = p.Agrupamento
        For Each l In n.LinhasCandidatura
            If l.CodigoMunicipio <= 0 Then l.CodigoMunicipio = n.CodigoMunicipio
            If l.AnoLetivo <= 0 Then l.AnoLetivo = n.AnoLetivo
            If l.DisciplinasDesejadas Is Nothing Then l.DisciplinasDesejadas = New List(Of String)
            ' The siblings' years are a comma list, empty when none; the course is named from its code.
            If l.AnosFreqIrmaos Is Nothing Then l.AnosFreqIrmaos = ""
            If String.IsNullOrEmpty(l.NomeCurso) Then l.NomeCurso = If(Listas.Cursos().FirstOrDefault(Function(x) x.Item1 = l.CodigoCurso)?.Item2, "")
        Next
        Dim fechado = n.LinhasCandidatura.Select(Function(l) l.AnoCurricular).Distinct().FirstOrDefault(Function(a) Not EnvioAberto(n.AnoLetivo, a))
        If fechado <> 0 Then Return Resposta.Recusa("O envio de candidaturas ao " & DescricaoAno(fechado) & " em " & n.AnoLetivo & " está fechado na central.")

        If n.Id > 0 Then
            Dim c = CabPorId(n.Id)
            If c Is Nothing Then Return Resposta.NaoEncontrado("Candidatura " & n.Id & " não encontrada.")
            Dim novas = n.LinhasCandidatura.Where(Function(l) Not c.LinhasCandidatura.Any(Function(x) x.OrdemPreferencia = l.OrdemPreferencia)).ToList()
            If Not novas.Any() Then Return Resposta.Ok("Candidatura supérflua: sem preferências novas.")
            novas.ForEach(Sub(l) AcrescentaLinha(c, l))
            Grava()
            Return Resposta.Ok("Alterações gravadas com sucesso.")
        End If

        If Not String.IsNullOrEmpty(n.IdMatriculaDoPortal) Then
            Dim c = Dados.Candidaturas.FirstOrDefault(Function(x) x.IdMatriculaDoPortal = n.IdMatriculaDoPortal AndAlso x.AnoLetivo = n.AnoLetivo AndAlso x.CodigoAgrupamentoMISIEnvio = n.CodigoAgrupamentoMISIEnvio)
            If c IsNot Nothing Then
                AtualizaDoPortal(c, n)
                Grava()
                Return Resposta.Ok("Alterações gravadas com sucesso.")
            End If
        Else
            Dim anos = n.LinhasCandidatura.Select(Function(l) l.AnoCurricular).ToList()
            If Dados.Candidaturas.Any(Function(x) x.AnoLetivo = n.AnoLetivo AndAlso x.CodigoAgrupamentoMISIEnvio = n.CodigoAgrupamentoMISIEnvio AndAlso
                                          ((n.IdExterno > 0 AndAlso x.IdExterno = n.IdExterno) OrElse
                                           (String.IsNullOrEmpty(x.IdMatriculaDoPortal) AndAlso x.NumeroDeIdentificacao = n.NumeroDeIdentificacao AndAlso
                                            x.LinhasCandidatura.Any(Function(l) anos.Contains(l.AnoCurricular))))) Then
                Return Resposta.Ok("Candidatura supérflua: já existe na central.")
            End If
        End If

        Dados.UltimoIdCandidatura += 1
        n.Id = Dados.UltimoIdCandidatura
        n.CorrigidaPeloInovarAlunos = False
        Dim linhas = n.LinhasCandidatura.ToList()
        n.LinhasCandidatura.Clear()
        linhas.ForEach(Sub(l) AcrescentaLinha(n, l))
        Dados.Candidaturas.Add(n)
        Grava()
        Return Resposta.Ok("Candidatura gravada com sucesso.")
    End Function

    Private Sub AcrescentaLinha(c As CandidaturaCab, l As CandidaturaLinha)
        l.Id = NovaLinhaId()
        l.Fk_CandidaturaCab = c.Id
        c.LinhasCandidatura.Add(l)
    End Sub

    ''' <summary>
    ''' A re-import of a portal application: the portal's data replace the stored ones, except
    ''' what the schools and the central decided (exclusion, notes, NEE flags, corrections…);
    ''' lines are matched by preference order within the curricular years sent, keeping their
    ''' state while school, course and year stay the same.
    ''' </summary>
    Private Sub AtualizaDoPortal(c As CandidaturaCab, n As CandidaturaCab)
        n.Id = c.Id
        n.CorrigidaPeloInovarAlunos = c.CorrigidaPeloInovarAlunos
        n.Anotacoes = c.Anotacoes
        n.ExcluidaDaSeriacao = c.ExcluidaDaSeriacao
        n.JustificacaoDaExclusao = c.JustificacaoDaExclusao
        n.CandidaturaManual = c.CandidaturaManual
        n.NeeCei = c.NeeCei
        n.NeeReduzTurma = c.NeeReduzTurma
        n.MilitarAtivoEncEduc = c.MilitarAtivoEncEduc
        n.Proveniencia = If(n.Proveniencia, c.Proveniencia)
        Dim anos = n.LinhasCandidatura.Select(Function(l) l.AnoCurricular).Distinct().ToList()
        Dim recebidas = n.LinhasCandidatura.ToList()
        n.LinhasCandidatura = c.LinhasCandidatura.Where(Function(l) Not anos.Contains(l.AnoCurricular)).ToList()
        For Each l In recebidas
            Dim antiga = c.LinhasCandidatura.FirstOrDefault(Function(x) x.OrdemPreferencia = l.OrdemPreferencia AndAlso anos.Contains(x.AnoCurricular))
            If antiga Is Nothing Then
                AcrescentaLinha(n, l)
                Continue For
            End If
            l.Id = antiga.Id
            l.Fk_CandidaturaCab = c.Id
            If antiga.CodigoEscola = l.CodigoEscola AndAlso antiga.CodigoCurso = l.CodigoCurso AndAlso antiga.AnoCurricular = l.AnoCurricular Then
                l.Validada = antiga.Validada
                l.SitInfluenciaMoradaResidenciaEncEduc = antiga.SitInfluenciaMoradaResidenciaEncEduc
                l.SitInfluenciaMoradaTrabalhoEncEduc = antiga.SitInfluenciaMoradaTrabalhoEncEduc
                l.SitInfluenciaMoradaAluno = antiga.SitInfluenciaMoradaAluno
                l.ColocadaPorForcaMaior = antiga.ColocadaPorForcaMaior
                l.InvalidadaPorForcaMaior = antiga.InvalidadaPorForcaMaior
                l.JustificacaoForcaMaior = antiga.JustificacaoForcaMaior
                l.BeneficiaFrequencia = antiga.BeneficiaFrequencia
                l.ConfirmadoComoNaoColocado = antiga.ConfirmadoComoNaoColocado
                l.FrequentouIpssDaArea = antiga.FrequentouIpssDaArea
                l.NomesIrmaos = antiga.NomesIrmaos
                l.AnosFreqIrmaos = antiga.AnosFreqIrmaos
                l.ProcessosDosIrmaos = antiga.ProcessosDosIrmaos
                l.IntegraUnidadeELI = antiga.IntegraUnidadeELI
            End If
            n.LinhasCandidatura.Add(l)
        Next
        Dados.Candidaturas(Dados.Candidaturas.IndexOf(c)) = n
    End Sub

    ''' <summary>Hashes of the portal applications the agrupamento sent, for the portal numbers asked.</summary>
    Private Function GetHashesFor(p As Pedido) As Resposta
        Dim pedidos = If(p.Json(Of List(Of MatriculaHash))(), New List(Of MatriculaHash))
        Dim lista As New List(Of MatriculaHash)
        For Each m In pedidos.Where(Function(x) Not String.IsNullOrEmpty(x.IdMatricula))
            Dim c = DoPortal(p, m.IdMatricula, False)
            If c Is Nothing Then Continue For
            lista.Add(New MatriculaHash With {
                .IdMatricula = m.IdMatricula,
                .Hash = c.CandidaturaHash,
                .HashLinhas = c.LinhasCandidatura.Select(Function(l) New MatriculaHash.Oferta With {.Ordem = l.OrdemPreferencia, .Hash = l.Hash}).ToList()})
        Next
        Return Resposta.Json(lista)
    End Function

    ''' <summary>
    ''' The latest application with that portal number: sent by the calling agrupamento, or
    ''' (`municipio`) of the calling municipality.
    ''' </summary>
    Private Function DoPortal(p As Pedido, idPortal As String, municipio As Boolean) As CandidaturaCab
        Return Dados.Candidaturas.Where(Function(c) c.IdMatriculaDoPortal = idPortal AndAlso
                                            If(municipio, c.CodigoMunicipio = p.Municipio, c.CodigoAgrupamentoMISIEnvio = p.Agrupamento)).
                                  OrderByDescending(Function(c) c.AnoLetivo).FirstOrDefault()
    End Function

    Private Function GetByIdPortal(p As Pedido) As Resposta
        Dim c = DoPortal(p, p.Segmento(3), True)
        Return If(c Is Nothing, Resposta.Vazio(), Resposta.Json(Comparador.ComRating(c)))
    End Function

    Private Function DeleteByIdPortal(p As Pedido) As Resposta
        Dim c = DoPortal(p, p.Segmento(3), False)
        If c Is Nothing Then Return Resposta.NaoEncontrado("Candidatura do portal não encontrada.")
        Remove(c)
        Grava()
        Return Resposta.Ok("Candidatura removida.")
    End Function

    ''' <summary>Siblings of one line (its Id comes as IdCandidatura); years are kept as a comma list, e.g. "3,5,".</summary>
    Private Function UpdateIrmaos(p As Pedido) As Resposta
        Dim u = p.Json(Of UpdateIrmaosAnos)()
        Dim cl = If(u Is Nothing, Nothing, LinhaPorId(u.IdCandidatura))
        If cl Is Nothing Then Return Resposta.NaoEncontrado("Linha da candidatura não encontrada.")
        Dim l = cl.Item2
        Dim anos = If(u.Anos, "").Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(a) a.Trim()).Where(Function(a) a <> "")
        l.NomesIrmaos = u.Irmaos
        l.AnosFreqIrmaos = String.Concat(anos.Select(Function(a) a & ","))
        l.ProcessosDosIrmaos = If(u.lProcessos, New List(Of Integer))
        If l.ProcessosDosIrmaos.Any() OrElse Not String.IsNullOrWhiteSpace(u.Irmaos) Then l.TemIrmaosNaEscola = True
        Grava()
        Return Resposta.Ok("Irmãos da candidatura atualizados com sucesso.")
    End Function

    Private Function UpdateEscalao(p As Pedido) As Resposta
        Dim c = DoPortal(p, p.Segmento(3), False)
        If c Is Nothing Then Return Resposta.NaoEncontrado("Candidatura do portal não encontrada.")
        Dim escalao = p.SegmentoInt(4)
        If escalao < 0 OrElse escalao > 6 Then Return Resposta.Recusa("Escalão inválido.")
        c.EscalaoAbonoFamilia = escalao
        Grava()
        Return Resposta.Ok("Escalão atualizado.")
    End Function

    Private Function UpdateNaoColocacao(p As Pedido) As Resposta
        Dim cl = LinhaPorId(p.SegmentoInt(3))
        If cl Is Nothing Then Return Resposta.NaoEncontrado("Linha da candidatura não encontrada.")
        Dim v As Boolean
        If Not Boolean.TryParse(p.Segmento(4), v) Then Return Resposta.Recusa("Valor inválido.")
        cl.Item2.ConfirmadoComoNaoColocado = v
        Grava()
        Return Resposta.Ok("Não colocação gravada.")
    End Function

    Private Function UpdateSchools(p As Pedido) As Resposta
        For Each e In If(p.Json(Of List(Of School))(), New List(Of School))
            If e.codigo > 0 AndAlso Not String.IsNullOrEmpty(e.nome) Then Dados.Escolas(e.codigo) = e.nome
        Next
        Grava()
        Return Resposta.Ok("Escolas atualizadas.")
    End Function

    ''' <summary>
    ''' Postpones entry into the 1.º ano: its lines are invalidated and, when absent, a
    ''' pre-school line at last year's school is added.
    ''' </summary>
    Private Function AdiarIngresso(p As Pedido) As Resposta
        Dim c = CabPorId(p.SegmentoInt(3))
        If c Is Nothing Then Return Resposta.NaoEncontrado("Candidatura não encontrada.")
        Dim primeiroAno = c.LinhasCandidatura.Where(Function(l) l.AnoCurricular = 5).ToList()
        If Not primeiroAno.Any() Then Return Resposta.Recusa("A candidatura não tem preferências ao 1.º ano.")
        For Each l In primeiroAno
            l.InvalidadaPorForcaMaior = True
            l.JustificacaoForcaMaior = TextoAdiamento
        Next
        If Not c.LinhasCandidatura.Any(Function(l) l.AnoCurricular = 1) Then AcrescentaLinha(c, LinhaPreEscolar(c, p.Agrupamento))
        c.JustificacaoDaExclusao = TextoAdiamento
        Grava()
        Return Resposta.Ok(TextoAdiamento)
    End Function

    ''' <summary>A pre-school line at the school the child attended last year, after the last preference.</summary>
    Private Function LinhaPreEscolar(c As CandidaturaCab, agrupamento As Integer) As CandidaturaLinha
        Dim curso = Listas.CursosPorAno(1)(0)
        Return New CandidaturaLinha With {
            .NumeroDeIdentificacao = c.NumeroDeIdentificacao,
            .NomeAluno = c.NomeAluno,
            .AnoLetivo = c.AnoLetivo,
            .CodigoMunicipio = c.CodigoMunicipio,
            .CodigoAgrupamento = If(c.CodigoAgrupamentoAnoAnterior > 0, c.CodigoAgrupamentoAnoAnterior, agrupamento),
            .CodigoEscola = c.CodigoEscolaAnoAnterior,
            .NomeEscola = NomeDaEscola(c.CodigoEscolaAnoAnterior, ""),
            .AnoCurricular = 1,
            .AnoDescricao = DescricaoAno(1),
            .AnosFreqIrmaos = "",
            .CodigoCurso = curso.Item1,
            .NomeCurso = curso.Item2,
            .OrdemPreferencia = If(c.LinhasCandidatura.Any(), c.LinhasCandidatura.Max(Function(l) l.OrdemPreferencia), 0) + 1}
    End Function

    Private Function UpdateAnotacoes(p As Pedido) As Resposta
        Dim u = p.Json(Of UpdatePropCandidatura)()
        Dim c = If(u Is Nothing, Nothing, CabPorId(u.IdCandidatura))
        If c Is Nothing Then Return Resposta.NaoEncontrado("Candidatura não encontrada.")
        c.Anotacoes = u.Propvalue
        Grava()
        Return Resposta.Ok("Anotações gravadas.")
    End Function

    ''' <summary>Adds (or returns the existing) pre-school line of an application to the 1.º ano.</summary>
    Private Function NovaLinhaCondicional(p As Pedido) As Resposta
        Dim c = CabPorId(p.SegmentoInt(3))
        If c Is Nothing Then Return Resposta.Vazio()
        Dim l = c.LinhasCandidatura.FirstOrDefault(Function(x) x.AnoCurricular = 1)
        If l Is Nothing Then
            l = LinhaPreEscolar(c, p.Agrupamento)
            AcrescentaLinha(c, l)
            Grava()
        End If
        Return Resposta.Json(l)
    End Function

    ''' <summary>
    ''' Applications in the year and curricular year whose first preference is outside the
    ''' agrupamento, of the pupils whose documents were sent ("CC 12345678", "PA X1", or a bare
    ''' number; CC/BI compared on 8 characters), answered with the document as the school has it
    ''' without the type; plus those without a document ("CI…") whose pupil was in the agrupamento.
    ''' </summary>
    Private Function GetAlunosParaFora(p As Pedido) As Resposta
        Dim o = p.Json(Of ObjPost)()
        If o Is Nothing Then Return Resposta.Recusa("Pedido em falta.")
        Dim agr = If(o.codigoAgrupamento > 0, o.codigoAgrupamento, p.Agrupamento)
        Dim pedidos = If(o.lNifs, New List(Of String)).Where(Function(x) Not String.IsNullOrWhiteSpace(x)).Select(AddressOf ChaveDocumento).ToList()
        Dim lista As New List(Of CandidaturaCab)
        For Each c In Dados.Candidaturas.Where(Function(x) x.AnoLetivo = o.anoLetivo AndAlso x.NumeroDeIdentificacao IsNot Nothing)
            Dim linhas = c.LinhasCandidatura.Where(Function(l) l.AnoCurricular = o.anoCurricular).OrderBy(Function(l) l.OrdemPreferencia).ToList()
            If Not linhas.Any() OrElse linhas(0).CodigoAgrupamento = agr Then Continue For
            If c.NumeroDeIdentificacao.ToUpperInvariant().StartsWith("CI") Then
                If c.CodigoAgrupamentoAnoAnterior = agr Then lista.Add(c)
                Continue For
            End If
            Dim chave = ChaveDocumento(c.NumeroDeIdentificacao)
            Dim enviado = pedidos.FirstOrDefault(Function(x) x.Item1 = chave.Item1)
            If enviado Is Nothing Then Continue For
            Dim copia = c.ToJson().FromJson(Of CandidaturaCab)()
            copia.NumeroDeIdentificacao = enviado.Item2
            lista.Add(copia)
        Next
        Return Resposta.Json(lista)
    End Function

    ''' <summary>(key to compare, bare document): "CC 12345678XY" gives ("12345678", "12345678XY").</summary>
    Private Function ChaveDocumento(documento As String) As Tuple(Of String, String)
        Dim partes = documento.Trim().Split({" "c}, 2)
        Dim numero = If(partes.Length = 2, partes(1).Replace(" ", ""), partes(0))
        Dim tipo = If(partes.Length = 2, partes(0).ToUpperInvariant(), "")
        Return Tuple.Create(If(tipo = "CC" OrElse tipo = "BI", Left(numero, 8), numero).ToUpperInvariant(), numero)
    End Function

End Module
