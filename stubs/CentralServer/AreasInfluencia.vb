' Replacement of the municipality's central server: api/areasinfluencia/* and api/reclamacao/*
' (areas of influence of the three addresses on each preference, and the complaints one
' agrupamento files when another one holds the area of an address).
Imports InovarSisoDal.CentralCandidaturas

''' <summary>
''' Trata answers only GET requests and sends each one to a handler by its route, building the
''' area-of-influence routes from the three address kinds (ResidenciaEE, TrabalhoEE,
''' ResidenciaAluno); anything else goes to SemRota. Marca, Reclama and Remove each find the
''' caller's application through DaEscola, then set that address's SitsInfluencia value on every
''' line of the school. Reclama also adds a pending complaint to Dados.Reclamacoes, with the next
''' UltimoIdReclamacao. Decide is what the addressed agrupamento calls: if it accepts, the claimed
''' area moves to the claiming school. Every handler that changes data ends with Grava.
''' </summary>
Public Module AreasInfluencia

    Public Function Trata(p As Pedido) As Resposta
        If p.Metodo <> "GET" Then Return SemRota(p)
        Dim rota = p.Rota(3)
        Select Case rota
            Case "api/areasinfluencia/validacp" : Return ValidaCP(p)
            Case "api/reclamacao/get" : Return Pendentes(p)
            Case "api/reclamacao/aceitareclamacao" : Return Decide(p, EstadoReclamacao.Aceite)
            Case "api/reclamacao/naoaceitareclamacao" : Return Decide(p, EstadoReclamacao.NaoAceite)
        End Select
        For Each tipo In {"ResidenciaEE", "TrabalhoEE", "ResidenciaAluno"}
            Select Case rota
                Case "api/areasinfluencia/setareainfluencia" & tipo.ToLowerInvariant() : Return Marca(p, tipo)
                Case "api/areasinfluencia/setreclamacao" & tipo.ToLowerInvariant() : Return Reclama(p, tipo)
                Case "api/reclamacao/removeareainfluenciaereclamacao" & tipo.ToLowerInvariant() : Return Remove(p, tipo)
            End Select
        Next
        Return SemRota(p)
    End Function

    Private Function Sit(l As CandidaturaLinha, tipo As String) As Integer
        Select Case tipo
            Case "ResidenciaEE" : Return l.SitInfluenciaMoradaResidenciaEncEduc
            Case "TrabalhoEE" : Return l.SitInfluenciaMoradaTrabalhoEncEduc
            Case Else : Return l.SitInfluenciaMoradaAluno
        End Select
    End Function

    Private Sub MudaSit(l As CandidaturaLinha, tipo As String, valor As SitsInfluencia)
        Select Case tipo
            Case "ResidenciaEE" : l.SitInfluenciaMoradaResidenciaEncEduc = valor
            Case "TrabalhoEE" : l.SitInfluenciaMoradaTrabalhoEncEduc = valor
            Case Else : l.SitInfluenciaMoradaAluno = valor
        End Select
    End Sub

    Private Function Morada(c As CandidaturaCab, tipo As String) As String
        Select Case tipo
            Case "ResidenciaEE" : Return c.GetMoradaCompletaResidenciaEncEdu()
            Case "TrabalhoEE" : Return c.GetMoradaCompletaTrabalhoEncEdu()
            Case Else : Return c.GetMoradaCompletaResidenciaAluno()
        End Select
    End Function

    ''' <summary>
    ''' The application (headers NumeroDeIdentificacao, AnoLetivo, AnoCurricular) that has a
    ''' preference at school CodigoEscola of the calling agrupamento.
    ''' </summary>
    Private Function DaEscola(p As Pedido) As CandidaturaCab
        Dim escola = p.HeaderInt("CodigoEscola")
        Return Escolhe(DaPessoa(p.Agrupamento, p.Header("NumeroDeIdentificacao"), p.HeaderInt("AnoLetivo"), p.HeaderInt("AnoCurricular")).
                       Where(Function(c) c.LinhasCandidatura.Any(Function(l) l.CodigoEscola = escola AndAlso l.CodigoAgrupamento = p.Agrupamento)))
    End Function

    ''' <summary>Another preference of the same curricular year that holds the area of that address.</summary>
    Private Function Detentora(c As CandidaturaCab, p As Pedido, tipo As String) As CandidaturaLinha
        Dim escola = p.HeaderInt("CodigoEscola"), ano = p.HeaderInt("AnoCurricular")
        Return c.LinhasCandidatura.FirstOrDefault(Function(l) l.CodigoEscola <> escola AndAlso l.AnoCurricular = ano AndAlso Sit(l, tipo) = SitsInfluencia.Influencia)
    End Function

    ''' <summary>Gives the school's preferences the area of the address, refused while another preference of the year holds it.</summary>
    Private Function Marca(p As Pedido, tipo As String) As Resposta
        Dim c = DaEscola(p)
        If c Is Nothing Then Return Resposta.NaoEncontrado("Candidatura não encontrada.")
        If Not EdicaoAberta(c.AnoLetivo, p.HeaderInt("AnoCurricular")) Then Return Resposta.Recusa("A central não está a aceitar modificações nesta candidatura.")
        Dim d = Detentora(c, p, tipo)
        If d IsNot Nothing Then Return Resposta.Recusa("A área de influência desta morada já está atribuída à " & d.OrdemPreferencia & ".ª preferência.")
        Dim escola = p.HeaderInt("CodigoEscola")
        c.LinhasCandidatura.Where(Function(l) l.CodigoEscola = escola).ToList().ForEach(Sub(l) MudaSit(l, tipo, SitsInfluencia.Influencia))
        Grava()
        Return Resposta.Ok("Área de influência atribuída.")
    End Function

    ''' <summary>Claims the area held by a preference of another agrupamento: a pending complaint addressed to it.</summary>
    Private Function Reclama(p As Pedido, tipo As String) As Resposta
        Dim c = DaEscola(p)
        If c Is Nothing Then Return Resposta.NaoEncontrado("Candidatura não encontrada.")
        If Not EdicaoAberta(c.AnoLetivo, p.HeaderInt("AnoCurricular")) Then Return Resposta.Recusa("A central não está a aceitar modificações nesta candidatura.")
        Dim d = Detentora(c, p, tipo)
        If d Is Nothing Then Return Resposta.Recusa("Nenhuma outra preferência tem a área de influência desta morada.")
        If d.CodigoAgrupamento = p.Agrupamento Then Return Resposta.Recusa("A área de influência está numa escola do próprio agrupamento.")
        Dim escola = p.HeaderInt("CodigoEscola")
        If Dados.Reclamacoes.Any(Function(r) r.IDCandidatura = c.Id AndAlso r.TipoMorada = tipo AndAlso r.CodigoEscolaReclama = escola AndAlso r.Estado = EstadoReclamacao.Pendente) Then
            Return Resposta.Recusa("Já existe uma reclamação pendente desta área de influência.")
        End If
        Dim linhas = c.LinhasCandidatura.Where(Function(l) l.CodigoEscola = escola).ToList()
        linhas.ForEach(Sub(l) MudaSit(l, tipo, SitsInfluencia.Reclamado))
        Dados.UltimoIdReclamacao += 1
        Dados.Reclamacoes.Add(New Reclamacao With {
            .Id = Dados.UltimoIdReclamacao,
            .NumeroDeIdentificacao = c.NumeroDeIdentificacao,
            .Nome = c.NomeAluno,
            .CodigoAgrupamentoReclama = p.Agrupamento,
            .NomeAgrupamentoReclama = NomeAgrupamento(p.Agrupamento),
            .CodigoEscolaReclama = escola,
            .NomeEscolaReclama = NomeDaEscola(escola, linhas(0).NomeEscola),
            .CodigoAgrupamentoReclamado = d.CodigoAgrupamento,
            .NomeAgrupamentoReclamado = NomeAgrupamento(d.CodigoAgrupamento),
            .CodigoEscolaReclamada = d.CodigoEscola,
            .NomeEscolaReclamada = NomeDaEscola(d.CodigoEscola, d.NomeEscola),
            .MoradaReclamada = Morada(c, tipo),
            .DataReclamacao = DateTime.UtcNow,
            .DataEstado = DateTime.UtcNow,
            .Estado = EstadoReclamacao.Pendente,
            .AnoLetivo = c.AnoLetivo,
            .CodigoMunicipio = If(c.CodigoMunicipio > 0, c.CodigoMunicipio, p.Municipio),
            .IDCandidatura = c.Id,
            .TipoMorada = tipo,
            .AnoCurricular = p.HeaderInt("AnoCurricular")})
        Grava()
        Return Resposta.Ok("Reclamação registada.")
    End Function

    ''' <summary>Clears the school's area or claim of the address, cancelling its pending complaint.</summary>
    Private Function Remove(p As Pedido, tipo As String) As Resposta
        Dim c = DaEscola(p)
        If c Is Nothing Then Return Resposta.NaoEncontrado("Candidatura não encontrada.")
        Dim escola = p.HeaderInt("CodigoEscola")
        c.LinhasCandidatura.Where(Function(l) l.CodigoEscola = escola).ToList().ForEach(Sub(l) MudaSit(l, tipo, SitsInfluencia.NI))
        For Each r In Dados.Reclamacoes.Where(Function(x) x.IDCandidatura = c.Id AndAlso x.TipoMorada = tipo AndAlso x.CodigoEscolaReclama = escola AndAlso x.Estado = EstadoReclamacao.Pendente)
            r.Estado = EstadoReclamacao.Cancelada
            r.DataEstado = DateTime.UtcNow
        Next
        Grava()
        Return Resposta.Ok("Área de influência removida.")
    End Function

    ''' <summary>Is the postal code one of the calling municipality's (settings: CodigosPostais)?</summary>
    Private Function ValidaCP(p As Pedido) As Resposta
        Dim cp = p.Segmento(3).Trim()
        Dim codigos As List(Of String) = Nothing
        Dim valido = cp <> "" AndAlso cp <> "0000-000" AndAlso Config.CodigosPostais.TryGetValue(p.Municipio, codigos) AndAlso
                     codigos.Any(Function(x) Not String.IsNullOrWhiteSpace(x) AndAlso cp.StartsWith(x.Trim()))
        Return Resposta.Json(valido)
    End Function

    ''' <summary>Pending complaints of the school year addressed to the calling agrupamento.</summary>
    Private Function Pendentes(p As Pedido) As Resposta
        Dim ano = p.HeaderInt("AnoLetivo")
        Return Resposta.Json(Dados.Reclamacoes.Where(Function(r) r.Estado = EstadoReclamacao.Pendente AndAlso r.AnoLetivo = ano AndAlso
                                                         r.CodigoAgrupamentoReclamado = p.Agrupamento).ToList())
    End Function

    ''' <summary>
    ''' The agrupamento holding the area answers a pending complaint: accepted, the area passes
    ''' to the claiming preference; not accepted, it stays for the municipality to decide.
    ''' </summary>
    Private Function Decide(p As Pedido, estado As EstadoReclamacao) As Resposta
        Dim id = p.HeaderInt("IDReclamacao")
        Dim r = Dados.Reclamacoes.FirstOrDefault(Function(x) x.Id = id)
        If r Is Nothing OrElse r.Estado <> EstadoReclamacao.Pendente OrElse r.CodigoAgrupamentoReclamado <> p.Agrupamento Then
            Return Resposta.Recusa("Reclamação inexistente, já decidida ou dirigida a outro agrupamento.")
        End If
        r.Estado = estado
        r.DataEstado = DateTime.UtcNow
        Dim c = CabPorId(r.IDCandidatura)
        If estado = EstadoReclamacao.Aceite AndAlso c IsNot Nothing Then
            For Each l In c.LinhasCandidatura
                If l.CodigoEscola = r.CodigoEscolaReclamada AndAlso Sit(l, r.TipoMorada) = SitsInfluencia.Influencia Then MudaSit(l, r.TipoMorada, SitsInfluencia.NI)
                If l.CodigoEscola = r.CodigoEscolaReclama Then MudaSit(l, r.TipoMorada, SitsInfluencia.Influencia)
            Next
        End If
        Grava()
        Return Resposta.Ok(If(estado = EstadoReclamacao.Aceite, "Reclamação aceite.", "Reclamação contestada."))
    End Function

End Module
