' Reads and updates enrolment applications held by a central service over REST, and matches them
' against the local school database. getCandidaturas fetches the applications for one curricular
' year and fills in school, year and course names. It then matches each applicant to last year's
' local enrolments by identity document, adopts the local process number and auto-validates simple
' first-year cases. Any school or process mismatch is pushed back to the central service as a
' correction. The area-of-influence methods change the central record first and mirror the new
' situation onto the in-memory lines only when the call succeeds. CodigoAnoCurricular is shared
' state: the URL properties read it, so callers set it before reading them.
Imports InovarAlunos.Commons.Dial
Imports InovarMais.Core
Imports InovarDal.DALMISI
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports RestSharp
Imports System.Web
Imports InovarSisoDal.CentralCandidaturas
Imports InovarServices.CentralCandidaturasService
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions.Data
Imports ServiceStack.Text

Public Class CandidaturasController

    ''' <summary>
    ''' Read by URLCompleto and URLOfertasComparador. getCandidaturas and getOfertasComparador
    ''' assign it before building their URLs, so the instance keeps the last curricular year
    ''' requested.
    ''' </summary>
    Public Property CodigoAnoCurricular As Integer

    ''' <summary>
    ''' Rebuilt on every read from the central base URL, the agrupamento code, the central school
    ''' year and CodigoAnoCurricular. A change to the shared settings therefore applies to the next
    ''' request without recreating the controller.
    ''' </summary>
    Private ReadOnly Property URLCompleto As String
        Get
            Return SharedFunctions.GetUrlCentral() + "/" + String.Format("api/candidaturas/GetForAnoLetivo/{0}/{1}/{2}", SharedFunctions.GetCodAgrupamento(), SharedFunctions.GetAnoLetivoCentral(), CodigoAnoCurricular)
        End Get

    End Property

    ''' <summary>
    ''' Same composition as URLCompleto but for the comparator offers endpoint, so it also depends
    ''' on CodigoAnoCurricular being set first.
    ''' </summary>
    Private ReadOnly Property URLOfertasComparador As String
        Get
            Return SharedFunctions.GetUrlCentral() + "/" + String.Format("api/Comparador/DaOfertas/{0}/{1}/{2}", SharedFunctions.GetCodAgrupamento(), SharedFunctions.GetAnoLetivoCentral(), CodigoAnoCurricular)
        End Get

    End Property

    Public Property numerosDeIdentificacao As List(Of String)

    Public Function getOfertasComparador(_codigoAnoCurricular As Integer) As List(Of OfertasCentral)
        ' Assigned before the configuration check, so the property holds this year even when an
        ' empty list is returned.
        CodigoAnoCurricular = _codigoAnoCurricular

        ' Without a configured central service no request is made and callers get an empty list
        ' rather than Nothing.
        If (SharedFunctions.CentralNaoConfigurada()) Then
            Return New List(Of OfertasCentral)
        End If
        Dim client = New RestClient(URLOfertasComparador)
        Dim request = New RestRequest(Method.GET)
        request.AddCentralHeaders()
        ' The call runs synchronously and blocks until the central service answers or the request
        ' fails.
        Dim response As IRestResponse = client.Execute(request)

        ' A missing response or an empty body is treated the same as no offers, so callers never
        ' have to handle Nothing.
        If (response Is Nothing OrElse String.IsNullOrEmpty(response.Content)) Then
            Return New List(Of OfertasCentral)
        End If

        ' Deserialised with the ServiceStack FromJson extension. A body that yields Nothing is
        ' caught by the next check.
        Dim candidaturas = response.Content.FromJson(Of System.Collections.Generic.List(Of OfertasCentral))

        If (candidaturas Is Nothing) Then
            Return New List(Of OfertasCentral)
        End If

        Return candidaturas
    End Function

    ''' <summary>
    ''' Unlike the other fetches, this method builds its URL from its own arguments and leaves
    ''' CodigoAnoCurricular untouched. It keeps the same empty-list fallbacks for no configuration,
    ''' no body and failed deserialisation.
    ''' </summary>
    Public Function getCandidaturasComparador(_codigoAnoCurricular As Integer, _codigoEscola As Integer, _codigoCurso As Integer) As List(Of CandidaturaLinha)

        If (SharedFunctions.CentralNaoConfigurada()) Then
            Return New List(Of CandidaturaLinha)
        End If

        ' Path segments in order: agrupamento, central school year, curricular year, school code,
        ' course code.
        Dim endereco As String = SharedFunctions.GetUrlCentral() + "/" + String.Format("api/Comparador/DaCandidaturas/{0}/{1}/{2}/{3}/{4}",
                                                     SharedFunctions.GetCodAgrupamento().ToString(),
                                                     SharedFunctions.GetAnoLetivoCentral().ToString(),
                                                     _codigoAnoCurricular,
                                                     _codigoEscola,
                                                     _codigoCurso)
        Dim client = New RestClient(endereco)
        Dim request = New RestRequest(Method.GET)
        request.AddCentralHeaders()

        Dim response As IRestResponse = client.Execute(request)

        If (response Is Nothing OrElse String.IsNullOrEmpty(response.Content)) Then
            Return New List(Of CandidaturaLinha)
        End If

        Dim candidaturas = response.Content.FromJson(Of System.Collections.Generic.List(Of CandidaturaLinha))

        If (candidaturas Is Nothing) Then
            Return New List(Of CandidaturaLinha)
        End If

        Return candidaturas
    End Function

    ''' <summary>
    ''' Returns an empty string when there is no year or no configuration, which callers can tell
    ''' apart from the "not done" message returned when the service has no log entry.
    ''' </summary>
    Public Function getLastImportDate(codigoAnoCurricular As Integer) As String


        If codigoAnoCurricular = 0 Then
            Return ""

        End If

        If (SharedFunctions.CentralNaoConfigurada()) Then
            Return ""
        End If

        ' Here the base URL goes to the client and the relative resource goes to the request,
        ' unlike the other fetches, which put the full URL on the client.
        Dim client = New RestClient(SharedFunctions.GetUrlCentral())

        Dim request = New RestRequest($"/api/candidaturas/GetLogImportacao/{codigoAnoCurricular}/{SharedFunctions.GetAnoLetivoCentral()}", Method.GET)
        request.AddCentralHeaders()
        ' The body is the raw JSON text, so a string value arrives wrapped in double quotes.
        Dim response As String = client.Execute(request).Content

        If (String.IsNullOrEmpty(response)) Then
            Return "Importação não realizada"
        End If
        ' Stripping every double quote turns a quoted empty JSON string into an empty value, which
        ' is also reported as no import. For example, a body of "abc" in quotes becomes the
        ' message ending in "a abc".
        If (String.IsNullOrEmpty(response.Replace("""", ""))) Then
            Return "Importação não realizada"
        End If
        Return "Última importação a " + response.Replace("""", "")
    End Function

    ''' <summary>
    ''' Builds the header correction payload from the application's current fields and posts it to
    ''' the central correction endpoint. It is called only from getCandidaturas, after the previous
    ''' school or process number has been replaced with the local values.
    ''' </summary>
    Private Sub EnviaCorrecaoParaACentral(candidatura As CandidaturaCab)
        Dim corrigir As DadosDoCabecalho = New DadosDoCabecalho With {
            .NumeroDeIdentificacao = candidatura.NumeroDeIdentificacao,
            .AnoLetivo = candidatura.AnoLetivo,
            .CodigoAgrupamento = candidatura.CodigoAgrupamentoAnoAnterior,
            .AnoCurricular = candidatura.LinhasCandidatura.Max(Function(x) x.AnoCurricular),
            .CodigoEscola = candidatura.CodigoEscolaAnoAnterior,
            .CodigoMunicipio = candidatura.CodigoMunicipio,
            .NEECEI = candidatura.NeeCei,
            .ReduzTurma = candidatura.NeeReduzTurma,
            .PaisMenoresEEstudantes = candidatura.PaisEstudantesMenores,
            .Repetente = candidatura.Repetente,
            .Processo = candidatura.Processo,
            .ExcluidaDaSeriacao = candidatura.ExcluidaDaSeriacao,
            .JustificacaoDaExclusao = candidatura.JustificacaoDaExclusao,
            .EscalaoAbonoFamilia = candidatura.EscalaoAbonoFamilia,
            .CodigoAgrupamentoMISIEnvio = SharedFunctions.GetCodAgrupamento(),
            .EEDelegadoNaoResidente = candidatura.EncarregadoDelegadoNaoResidente,
            .CandidaturaTardia = candidatura.CandidaturaTardia
        }
        ' The call is routed with the application's own sending agrupamento, while the payload
        ' field is set to the current agrupamento.
        CentralCandidaturasService.EnviaCandidaturas(candidatura.CodigoMunicipio, candidatura.AnoLetivo, candidatura.CodigoAgrupamentoMISIEnvio, corrigir,
                                                     "/api/candidaturas/CorrigeDadosCandidaturaInovarAlunos", "")
    End Sub

    ''' <summary>
    ''' Fetches the year's applications, fills in display names, runs one database query for all
    ''' identifiers, and then reconciles each application with its most recent matching enrolment
    ''' from the previous school year.
    ''' </summary>
    Public Function getCandidaturas(_codigoAnoCurricular As Integer) As List(Of CandidaturaCab)

        ' A zero year returns before CodigoAnoCurricular is changed, so the property keeps its
        ' previous value.
        If _codigoAnoCurricular = 0 Then
            Return New List(Of CandidaturaCab)

        End If


        CodigoAnoCurricular = _codigoAnoCurricular

        If (SharedFunctions.CentralNaoConfigurada()) Then
            Return New List(Of CandidaturaCab)
        End If
        Dim client = New RestClient(URLCompleto)
        Dim request = New RestRequest(Method.GET)
        request.AddCentralHeaders()
        Dim response As IRestResponse = client.Execute(request)

        If (response Is Nothing OrElse String.IsNullOrEmpty(response.Content)) Then
            Return New List(Of CandidaturaCab)
        End If

        Dim candidaturas = response.Content.FromJson(Of System.Collections.Generic.List(Of CandidaturaCab))

        If (candidaturas Is Nothing) Then
            Return New List(Of CandidaturaCab)
        End If

        ' Names are filled before matching, so even applications that are later skipped by the
        ' matching carry school, year and course text.
        PreencherNomeEscola(candidaturas)
        PreencherNomeAnoCurricular(candidaturas)
        PreencherNomeCurso(candidaturas)

        ' Collects quoted SQL literals for a single IN query. Document-card identifiers go to one
        ' list and all other identifiers go to the second.
        Dim outrodocidents As New List(Of String)
        Dim numeroprocessosNome As New List(Of String)
        For Each cand As CandidaturaCab In candidaturas
            Dim outroDocIdentComParteNumerica As String

            ' Identifiers are expected to be a type prefix, then a space, then the number. A
            ' single-part identifier adds nothing to either list.
            Dim PartesDoDocIdent = cand.NumeroDeIdentificacao.Split(" "c)
            If (PartesDoDocIdent.Length >= 2) Then
                If cand.NumeroDeIdentificacao.StartsWith("CC") OrElse cand.NumeroDeIdentificacao.StartsWith("BI") Then
                    ' Keeps at most the first 8 characters of the number. For example, "CC
                    ' 12345678ZZ4" gives "12345678", and "BI 1234" gives "1234", because Min picks
                    ' the length 4.
                    outroDocIdentComParteNumerica = PartesDoDocIdent(1).Substring(0, {PartesDoDocIdent(1).Length, 8}.Min())
                    ' Doubling single quotes keeps the value inside one SQL string literal.
                    outrodocidents.Add("'" + outroDocIdentComParteNumerica.Replace("'", "''") + "'")
                Else
                    ' For other prefixes the whole trimmed second part is kept, and it is compared
                    ' later against the full document column.
                    numeroprocessosNome.Add("'" + PartesDoDocIdent(1).Trim.Replace("'", "''") + "'")
                End If

            End If

        Next
        outrodocidents.RemoveAll(Function(x) String.IsNullOrEmpty(x))
        ' SQL rejects an empty IN () list, so a fixed literal is added when nothing was collected.
        ' The query then simply finds no rows for that branch.
        If Not outrodocidents.Any Then
            outrodocidents.Add("'TESTE'")
        End If
        numeroprocessosNome.RemoveAll(Function(x) String.IsNullOrEmpty(x))
        If Not numeroprocessosNome.Any Then
            numeroprocessosNome.Add("'TESTE'")
        End If
        ' Joins classes, enrolments, optional evaluation records, students and schools across the
        ' main and identity databases, for the year before the central school year, limited to
        ' enrolment states 1, 6 and 8. It returns the document truncated to 8 characters and in
        ' full (OutroDocIdentX), newest enrolment first, so that the loop below can take the first
        ' match.
        Dim alunos = SQL.Q(InovarMais.Core.Shared.BdItem.Inovar, $"select substring(isnull({IdentAluno.Columns.OutroDocIdent}, ''), 1, 8) OutroDocIdent, isnull({IdentAluno.Columns.OutroDocIdent}, '') OutroDocIdentX, {IdentAluno.Columns.NumeroProcesso}, {EscolasAgrupamento.Columns.CodigoEscolaMISI}, {Matricula.Columns.Cei}, {Matricula.Columns.ReduzTurma}, {Matricula.Columns.EscalaoAbonoFamilia}, {Matricula.Columns.TransitaExtenso}, {Matricula.Columns.Fk_Nivel}, {AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula} from {InovarDal.DALENSINOBASICO.Tables.Turma} join {InovarDal.DALENSINOBASICO.Tables.Matricula} on {Turma.Columns.Pk_Turma} = {Matricula.Columns.Fk_Turma} left join {InovarDal.DALENSINOBASICO.Tables.AvaliacaoMatriculaTurma} on {Turma.Columns.Pk_Turma} = {AvaliacaoMatriculaTurma.Fk_TurmaColumn.QualifiedName} and {AvaliacaoMatriculaTurma.Columns.Fk_Matricula} = {Matricula.Columns.Pk_Matricula} join {SQL.GetBdName(BdItem.IdentBase)}.dbo.{InovarDal.DALIDENT.Tables.IdentAluno} on {Matricula.Columns.Fk_Aluno} = {IdentAluno.Columns.Pk_IdentAluno} join {SQL.GetBdName(BdItem.IdentBase)}.dbo.{InovarDal.DALIDENT.Tables.EscolasAgrupamento} on {InovarDal.DALENSINOBASICO.Tables.Turma}.{Turma.Columns.Fk_Escola} = {EscolasAgrupamento.Columns.Pk_EscolaAgrupamento} where ((substring(isnull({IdentAluno.Columns.OutroDocIdent}, ''), 1, 8) in ({outrodocidents.ToCsv()})) or (isnull({IdentAluno.Columns.OutroDocIdent}, '') in ({numeroprocessosNome.ToCsv()}))) and {Turma.Columns.AnoLectivo} = {SharedFunctions.GetAnoLetivoCentral() - 1}  and {Matricula.Columns.Fk_SituacaoDaMatricula} IN (1, 6, 8) order by {Matricula.Columns.DataMatricula} desc")


        For Each cand As CandidaturaCab In candidaturas
            Dim processo As Integer = cand.Processo
            ' The test is case-insensitive and matches "ci" anywhere in the identifier. Such
            ' applications skip matching and only go to OcultarProcessoAoNIF.
            If cand.NumeroDeIdentificacao.ToLower.Contains("ci") Then

                SharedFunctions.OcultarProcessoAoNIF(cand.NumeroDeIdentificacao)

            Else
                Dim rows As DataRow() = Nothing
                Dim outroDocIdentComParteNumerica As String = ""
                Dim PartesDoDocIdent = cand.NumeroDeIdentificacao.Split(" "c)
                ' Identifiers with two or more parts are looked up by the second, as the first loop
                ' queried them; with one part, rows stays Nothing and the candidate is unmatched.
                If (PartesDoDocIdent.Length >= 2) Then
                    If cand.NumeroDeIdentificacao.StartsWith("CC") OrElse cand.NumeroDeIdentificacao.StartsWith("BI") Then
                        outroDocIdentComParteNumerica = PartesDoDocIdent(1).Substring(0, {PartesDoDocIdent(1).Length, 8}.Min())
                        ' DataTable.Select filter on the truncated column, built the same way as
                        ' the first loop's literals so that the two sides compare equal.
                        rows = alunos.Select(IdentAluno.Columns.OutroDocIdent + " = '" + outroDocIdentComParteNumerica.Replace("'", "''") + "'")
                    Else
                        outroDocIdentComParteNumerica = PartesDoDocIdent(1)
                        ' Appending "X" to the column name targets the OutroDocIdentX alias, which
                        ' holds the full document value.
                        rows = alunos.Select(IdentAluno.Columns.OutroDocIdent + "X = '" + outroDocIdentComParteNumerica.Replace("'", "''") + "'")

                    End If
                End If


                ' With no local enrolment the application is left as received apart from the
                ' OcultarProcessoAoNIF call, and no correction is sent.
                If rows Is Nothing OrElse rows.Length = 0 Then
                    SharedFunctions.OcultarProcessoAoNIF(cand.NumeroDeIdentificacao)
                    Continue For
                End If

                ' Auto-validation applies only when there is one line, it is for year 1, it is for
                ' the same school as last year, and it is not yet validated. The central service
                ' is updated first through MarcaCandidatura.
                If cand.LinhasCandidatura.Count = 1 AndAlso cand.LinhasCandidatura.FirstOrDefault().AnoCurricular = 1 AndAlso cand.CodigoEscolaAnoAnterior = cand.LinhasCandidatura.FirstOrDefault().CodigoEscola AndAlso cand.LinhasCandidatura.FirstOrDefault().Validada = False Then
                    MarcaCandidatura(cand.Id, True)
                    ' The local lines are marked validated whatever MarcaCandidatura returned.
                    cand.LinhasCandidatura.ForEach(Sub(x) x.Validada = True)
                End If


                ' Because of the query's ordering, the first row is the most recent enrolment. Try
                ' falls back to 0 when the value is missing.
                Dim numeroprocesso As Integer = rows.First.Try(IdentAluno.Columns.NumeroProcesso, 0)
                cand.Processo = numeroprocesso

                ' Applications already corrected from this side keep their school and agrupamento
                ' and send no new correction.
                If Not cand.CorrigidaPeloInovarAlunos Then
                    Dim codigoescola = rows.First.Try(EscolasAgrupamento.Columns.CodigoEscolaMISI, 0)
                    If cand.CodigoEscolaAnoAnterior <> codigoescola OrElse processo <> numeroprocesso Then

                        cand.Processo = numeroprocesso
                        cand.CodigoEscolaAnoAnterior = codigoescola
                        ' The previous agrupamento becomes the current one, because the matched
                        ' enrolment came from this database.
                        cand.CodigoAgrupamentoAnoAnterior = SharedFunctions.GetCodAgrupamento()
                        EnviaCorrecaoParaACentral(cand)
                    End If

                End If

            End If

        Next

        Return candidaturas
    End Function

    ''' <summary>
    ''' The id is sent as a request header rather than in the path. On any failure an empty
    ''' CandidaturaCab is returned instead of Nothing.
    ''' </summary>
    Public Function getCandidaturaByID(id As Integer) As CandidaturaCab
        If SharedFunctions.CentralNaoConfigurada() Then
            Return New CandidaturaCab
        End If
        Dim client = New RestClient(SharedFunctions.GetUrlCentral() + "/api/candidaturas/GetByID")
        Dim request = New RestRequest(Method.GET)
        request.AddCentralHeaders()
        request.AddHeader("id", id)

        Dim response As IRestResponse = client.Execute(request)

        If (response Is Nothing OrElse String.IsNullOrEmpty(response.Content)) Then
            Return New CandidaturaCab
        End If

        Dim candidatura = response.Content.FromJson(Of CandidaturaCab)

        If (candidatura Is Nothing) Then
            Return New CandidaturaCab
        End If
        ' The single application is wrapped in a list for the list-based name fillers. Because the
        ' lines are the same objects, the names end up on candidatura itself.
        Dim list = {candidatura}.ToList()
        PreencherNomeEscola(list)
        list = {candidatura}.ToList()
        PreencherNomeAnoCurricular(list)


        Return candidatura
    End Function

    ''' <summary>
    ''' Clears residence influence of the guardian from the agrupamento's other schools that hold it
    ''' for this year, then sets it on the chosen school. The central service is called once per
    ''' school.
    ''' </summary>
    Public Function SetAreaDeInfluenciaResidenciaEERemoveInfluenciaDoAgrupamento(codigoEscolaParaArea As Integer, idAno As Integer, codigoAgrupamento As Integer, ByRef candidatura As CandidaturaCab) As Boolean

        'remover influencia de todas as escolas do agrupamento

        Dim escolasDoAgrupamento = (From c In candidatura.LinhasCandidatura
                                    Where c.CodigoAgrupamento = codigoAgrupamento AndAlso c.CodigoEscola <> codigoEscolaParaArea AndAlso c.AnoCurricular = idAno AndAlso c.SitInfluenciaMoradaResidenciaEncEduc = SitsInfluencia.Influencia
                                    Select c.CodigoEscola).ToList

        ' Every removal is attempted even after a failure. Removals that succeeded are not undone,
        ' and a single failure stops the new influence from being set.
        Dim todoValido = True
        For Each _escola In escolasDoAgrupamento
            If Not RemoveAreaInfluenciaEReclamacaoResidenciaEE(_escola, idAno, candidatura) Then
                todoValido = False
            End If
        Next

        If Not todoValido Then
            Return False
        End If


        'Fazer influencia para a escola
        Return SetAreaInfluenciaResidenciaEE(codigoEscolaParaArea, idAno, candidatura)
    End Function

    ''' <summary>
    ''' Same sequence as the residence variant, applied to the guardian's workplace influence field
    ''' and its removal endpoint.
    ''' </summary>
    Public Function SetAreaDeInfluenciaTrabalhoEERemoveInfluenciaDoAgrupamento(codigoEscolaParaArea As Integer, idAno As Integer, codigoAgrupamento As Integer, ByRef candidatura As CandidaturaCab) As Boolean

        'remover influencia de todas as escolas do agrupamento
        Dim escolasDoAgrupamento = (From c In candidatura.LinhasCandidatura
                                    Where c.CodigoAgrupamento = codigoAgrupamento AndAlso c.CodigoEscola <> codigoEscolaParaArea AndAlso c.AnoCurricular = idAno AndAlso c.SitInfluenciaMoradaTrabalhoEncEduc = SitsInfluencia.Influencia
                                    Select c.CodigoEscola).ToList

        Dim todoValido = True
        For Each _escola In escolasDoAgrupamento
            If Not RemoveAreaInfluenciaResidenciaEReclamacaoTrabalhoEE(_escola, idAno, candidatura) Then
                todoValido = False
            End If
        Next

        If Not todoValido Then
            Return False
        End If


        'Fazer influencia para a escola
        Return SetAreaInfluenciaTrabalhoEE(codigoEscolaParaArea, idAno, candidatura)
    End Function

    ''' <summary>
    ''' Same sequence for the student's own residence. After the removals, it also resets matching
    ''' lines locally.
    ''' </summary>
    Public Function SetAreaDeInfluenciaResidenciaAlunoRemoveInfluenciaDoAgrupamento(codigoEscolaParaArea As Integer, idAno As Integer, codigoAgrupamento As Integer, ByRef candidatura As CandidaturaCab) As Boolean

        'remover influencia de todas as escolas do agrupamento
        Dim escolasDoAgrupamento = (From c In candidatura.LinhasCandidatura
                                    Where c.CodigoAgrupamento = codigoAgrupamento AndAlso c.CodigoEscola <> codigoEscolaParaArea AndAlso c.AnoCurricular = idAno AndAlso c.SitInfluenciaMoradaAluno = SitsInfluencia.Influencia
                                    Select c.CodigoEscola).ToList

        Dim todoValido = True
        For Each _escola In escolasDoAgrupamento
            If Not RemoveAreaInfluenciaResidenciaEReclamacaoAluno(_escola, idAno, candidatura) Then
                todoValido = False
            End If
        Next

        If Not todoValido Then
            Return False
        End If

        ' This filter has no year condition, so lines of other schools in the agrupamento still
        ' marked with influence are reset locally for every year. No extra request is sent for
        ' them.
        Dim linhasDoAgrupamento = (From c In candidatura.LinhasCandidatura
                  Where c.CodigoAgrupamento = codigoAgrupamento AndAlso c.CodigoEscola <> codigoEscolaParaArea AndAlso c.SitInfluenciaMoradaAluno = SitsInfluencia.Influencia
                  Select c).ToList

        For Each linha In linhasDoAgrupamento
            linha.SitInfluenciaMoradaAluno = SitsInfluencia.NI
        Next


        'Fazer influencia para a escola
        Return SetAreaInfluenciaResidenciaAluno(codigoEscolaParaArea, idAno, candidatura)
    End Function

    ''' <summary>
    ''' The level is derived from idAno. After a successful central call, every line for that
    ''' school, whatever its year, is marked with influence.
    ''' </summary>
    Public Function SetAreaInfluenciaResidenciaEE(codigoEscola As Integer, idAno As Integer, candidatura As CandidaturaCab) As Boolean
        Dim nivel = ConverteAnosEmNivel(idAno)
        Dim response = EnviaPedidoAreaInfluencia("/api/areasinfluencia/SetAreaInfluenciaResidenciaEE", codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno, nivel)

        If response Then
            candidatura.LinhasCandidatura.ForEach(Sub(x)
                                                      If x.CodigoEscola = codigoEscola Then
                                                          x.SitInfluenciaMoradaResidenciaEncEduc = CInt(SitsInfluencia.Influencia)
                                                      End If
                                                  End Sub)
            Return True
        End If

        Return False

    End Function

    Public Function SetAreaInfluenciaTrabalhoEE(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        ' The year comes from the first line for this school rather than from idAno, so the school
        ' must have a line in the application.
        Dim AnoCurricular As Integer = candidatura.LinhasCandidatura.FirstOrDefault(Function(x) x.CodigoEscola = codigoEscola).AnoCurricular
        Dim nivel As Integer = ConverteAnosEmNivel(AnoCurricular)
        Dim response = EnviaPedidoAreaInfluencia("/api/areasinfluencia/SetAreaInfluenciaTrabalhoEE", codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, AnoCurricular, nivel)

        If response Then
            candidatura.LinhasCandidatura.ForEach(Sub(x)
                                                      If x.CodigoEscola = codigoEscola Then
                                                          x.SitInfluenciaMoradaTrabalhoEncEduc = CInt(SitsInfluencia.Influencia)
                                                      End If
                                                  End Sub)
            Return True
        End If

        Return False

    End Function

    Public Function SetAreaInfluenciaResidenciaAluno(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        Dim nivel = ConverteAnosEmNivel(idAno)
        Dim result = EnviaPedidoAreaInfluencia("/api/areasinfluencia/SetAreaInfluenciaResidenciaAluno", codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno, nivel)

        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x)
                                                      If x.CodigoEscola = codigoEscola Then
                                                          x.SitInfluenciaMoradaAluno = CInt(SitsInfluencia.Influencia)
                                                      End If
                                                  End Sub)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Claims are sent with level 0. After success, the school's lines get the Reclamado situation
    ''' for guardian residence.
    ''' </summary>
    Public Function ReclamaAreaInfluenciaResidenciaEE(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        Dim result = EnviaPedidoAreaInfluencia("/api/areasinfluencia/SetReclamacaoResidenciaEE", codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno, 0)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x)
                                                      If x.CodigoEscola = codigoEscola Then
                                                          x.SitInfluenciaMoradaResidenciaEncEduc = CInt(SitsInfluencia.Reclamado)
                                                      End If
                                                  End Sub)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Workplace counterpart of the residence claim, updating the workplace situation field.
    ''' </summary>
    Public Function ReclamaAreaInfluenciaTrabalhoEE(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        Dim result = EnviaPedidoAreaInfluencia("/api/areasinfluencia/SetReclamacaoTrabalhoEE", codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno, 0)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x)
                                                      If x.CodigoEscola = codigoEscola Then
                                                          x.SitInfluenciaMoradaTrabalhoEncEduc = CInt(SitsInfluencia.Reclamado)
                                                      End If
                                                  End Sub)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Student-residence counterpart of the claim methods.
    ''' </summary>
    Public Function ReclamaAreaInfluenciaResidenciaAluno(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        Dim result = EnviaPedidoAreaInfluencia("/api/areasinfluencia/SetReclamacaoResidenciaAluno", codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno, 0)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x)
                                                      If x.CodigoEscola = codigoEscola Then
                                                          x.SitInfluenciaMoradaAluno = CInt(SitsInfluencia.Reclamado)
                                                      End If
                                                  End Sub)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Clears both influence and claim on the central service, then resets the school's
    ''' student-residence situation to NI locally.
    ''' </summary>
    Public Function RemoveAreaInfluenciaResidenciaEReclamacaoAluno(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        Dim result = EnviaPedidoAreaInfluencia("/api/reclamacao/RemoveAreaInfluenciaEReclamacaoResidenciaAluno", codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno, 0)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x)
                                                      If x.CodigoEscola = codigoEscola Then
                                                          x.SitInfluenciaMoradaAluno = SitsInfluencia.NI
                                                      End If
                                                  End Sub)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Guardian-residence counterpart. It is used by
    ''' SetAreaDeInfluenciaResidenciaEERemoveInfluenciaDoAgrupamento for each competing school.
    ''' </summary>
    Public Function RemoveAreaInfluenciaEReclamacaoResidenciaEE(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        Dim result = EnviaPedidoAreaInfluencia("/api/reclamacao/RemoveAreaInfluenciaEReclamacaoResidenciaEE", codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno, 0)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x)
                                                      If x.CodigoEscola = codigoEscola Then
                                                          x.SitInfluenciaMoradaResidenciaEncEduc = SitsInfluencia.NI
                                                      End If
                                                  End Sub)
            Return True
        End If

        Return False


    End Function

    ''' <summary>
    ''' Despite its name, it calls the workplace endpoint and resets the workplace field. It is used
    ''' by the workplace set-and-remove method.
    ''' </summary>
    Public Function RemoveAreaInfluenciaResidenciaEReclamacaoTrabalhoEE(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        Dim result = EnviaPedidoAreaInfluencia("/api/reclamacao/RemoveAreaInfluenciaEReclamacaoTrabalhoEE", codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno, 0)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x)
                                                      If x.CodigoEscola = codigoEscola Then
                                                          x.SitInfluenciaMoradaTrabalhoEncEduc = SitsInfluencia.NI
                                                      End If
                                                  End Sub)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Ids below 1 return False without any request. Otherwise id and the state ("True" or "False")
    ''' travel as headers to the validation endpoint.
    ''' </summary>
    Public Function MarcaCandidatura(id As Integer, estado As Boolean) As Boolean

        If id < 1 Then
            Return False
        End If

        Dim request = New RestRequest(Method.POST)
        request.AddCentralHeaders()
        request.AddHeader("id", id.ToString)
        request.AddHeader("estado", estado.ToString)

        Return SharedFunctions.ComunicaComCentral(request, "/api/candidaturas/ValidaCandidatura")

    End Function

    ''' <summary>
    ''' Same guard and header scheme as MarcaCandidatura, sending the placement flag for one
    ''' application line.
    ''' </summary>
    Public Function MarcaColocacao(id As Integer, colocado As Boolean) As Boolean

        If id < 1 Then
            Return False
        End If

        Dim request = New RestRequest(Method.GET)
        request.AddCentralHeaders()
        request.AddHeader("id", id.ToString)
        request.AddHeader("colocado", colocado.ToString)

        Return SharedFunctions.ComunicaComCentral(request, "/api/candidaturas/MarcaColucacaoNaLinha")

    End Function

    ''' <summary>
    ''' Looks the course code up in the static course list by Item1 and returns its Item2 text. An
    ''' unknown code gives an empty string.
    ''' </summary>
    Private Function GetNomeCurso(codigoCurso As Integer)
        Dim cur As IEnumerable(Of Tuple(Of Integer, String)) = From c In InovarSisoDal.CentralCandidaturas.Listas.Cursos Where c.Item1 = codigoCurso
        If (cur IsNot Nothing AndAlso cur.Count > 0) Then
            Return cur.First().Item2
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Same lookup against the curricular year list.
    ''' </summary>
    Private Function GetNomeAnoCurricular(codigoAno As Integer)
        Dim cur As IEnumerable(Of Tuple(Of Integer, String)) = From c In Listas.AnosCurricularesV2 Where c.Item1 = codigoAno
        If (cur IsNot Nothing AndAlso cur.Count > 0) Then
            Return cur.First().Item2
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Makes one service call with the distinct school codes from all lines, then names each line
    ''' from the results.
    ''' </summary>
    Private Sub PreencherNomeEscola(ByRef candidaturas As List(Of CandidaturaCab))


        Dim Escola As List(Of Escolas_Misi) = CentralCandidaturasService.DaEscolas(candidaturas.SelectMany(Function(x) x.LinhasCandidatura).Select(Function(x) x.CodigoEscola).Distinct.ToList)

        For Each cand As CandidaturaCab In candidaturas
            For Each linha As CandidaturaLinha In cand.LinhasCandidatura
                ' Schools the service did not return get a generated name. For example, code 123
                ' becomes "Escola 123".
                linha.NomeEscola = (From c In Escola Where c.Cod_Escola = linha.CodigoEscola Select c).DefaultIfEmpty(New Escolas_Misi With {.Cod_Escola = linha.CodigoEscola, .Nome = "Escola " & linha.CodigoEscola}).First().Nome
            Next
        Next
    End Sub
    ''' <summary>
    ''' Single-application variant. Its fallback is a default Escolas_Misi, so an unknown school
    ''' gets that object's Nome.
    ''' </summary>
    Private Sub PreencherNomeEscola(ByRef candidatura As CandidaturaCab)
        Dim Escola As List(Of Escolas_Misi) = CentralCandidaturasService.DaEscolas(candidatura.LinhasCandidatura.Select(Function(x) x.CodigoEscola).ToList)
        For Each linha As CandidaturaLinha In candidatura.LinhasCandidatura
            linha.NomeEscola = (From c In Escola Where c.Cod_Escola = linha.CodigoEscola Select c).DefaultIfEmpty(New Escolas_Misi()).First().Nome
        Next
    End Sub

    ''' <summary>
    ''' Names coming from the central service are kept. Only empty course names are filled from the
    ''' static list.
    ''' </summary>
    Private Sub PreencherNomeCurso(ByRef candidaturas As List(Of CandidaturaCab))
        For Each cand As CandidaturaCab In candidaturas
            For Each linha As CandidaturaLinha In cand.LinhasCandidatura
                If String.IsNullOrEmpty(linha.NomeCurso) Then
                    linha.NomeCurso = GetNomeCurso(linha.CodigoCurso)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Always overwrites the description, including with an empty string when the year is unknown.
    ''' </summary>
    Private Sub PreencherNomeAnoCurricular(ByRef candidaturas As List(Of CandidaturaCab))
        For Each cand As CandidaturaCab In candidaturas
            For Each linha As CandidaturaLinha In cand.LinhasCandidatura
                linha.AnoDescricao = GetNomeAnoCurricular(linha.AnoCurricular)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Every value travels as a request header, including the session user name, and the call goes
    ''' through SharedFunctions.ComunicaComCentral, whose Boolean is passed back to the caller.
    ''' </summary>
    Private Function EnviaPedidoAreaInfluencia(URl As String, codigoEscola As Integer, NumeroDeIdentificacao As String, AnoLetivo As Integer, anoCurricular As Integer, Optional nivel As Integer = 0) As Boolean
        Dim request = New RestRequest(Method.GET)
        request.AddCentralHeaders()
        request.AddHeader("CodigoEscola", codigoEscola.ToString)
        request.AddHeader("NumeroDeIdentificacao", NumeroDeIdentificacao.ToString)
        request.AddHeader("AnoLetivo", AnoLetivo.ToString)
        request.AddHeader("AnoCurricular", anoCurricular.ToString)

        request.AddHeader("nivel", nivel.ToString)
        request.AddHeader("loginInovar", SessionHelper.Username)
        Return SharedFunctions.ComunicaComCentral(request, URl)
    End Function

    ''' <summary>
    ''' Maps a curricular year to a level by range. For example, 7 lies in 5–8 and gives 2, while
    ''' any value outside 1–16, such as 0, gives 0.
    ''' </summary>
    Private Function ConverteAnosEmNivel(ano As Integer) As Integer
        If (ano.IsBetween(1, 4)) Then
            Return 1
        ElseIf (ano.IsBetween(5, 8)) Then
            Return 2
        ElseIf (ano.IsBetween(9, 10)) Then
            Return 3
        ElseIf (ano.IsBetween(11, 13)) Then
            Return 4
        ElseIf (ano.IsBetween(14, 16)) Then
            Return 5
        Else
            Return 0
        End If
    End Function

    Private Sub AtribuirNumeroProcesso(ByRef candidaturasDaCentral As List(Of CandidaturaCab))
        'Aqui tenho de ver as candidaturas que nao sao deste agrupamento,
        'nao tem numero de processo, mas estao ligadas por CC.
        Dim lista = (From v In candidaturasDaCentral Where v.ImportadaDoPortal AndAlso v.CodigoAgrupamentoMISIEnvio <> SharedFunctions.GetCodAgrupamento).Select(Function(v) v.NumeroDeIdentificacao).ToList

    End Sub

    ''' <summary>
    ''' Builds the exclusion reasons offered for an application. The first entry is a heading item,
    ''' then three reasons specific to continuation or new applications, then two shared ones.
    ''' </summary>
    Public Shared Function GetListaDeJustificacoesExclusao(continuacao As Boolean) As List(Of String)
        Dim list As List(Of String) = New List(Of String)

        list.Add("<Justificação>")

        If continuacao Then
            list.Add("Candidatura duplicada (várias para o mesmo candidato/aluno)")
            list.Add("Impossibilidade de confirmar o pedido de matrícula/renovação")
            list.Add("Aluno aceite em escola fora do município")
        Else
            list.Add("Candidatura a ano de escolaridade inválido (por reprovação ou outro motivo)")
            list.Add("Candidatura criada por engano")
            list.Add("Candidatura duplicada (várias para o mesmo candidato/aluno)")
        End If

        ' These two reasons are appended in both cases, so each list has six entries.
        list.Add("Aluno aceite em escola do ensino particular ou cooperativo do município")
        list.Add("Aluno excluído do acesso ao ensino regular por maioridade")

        Return list

    End Function

    Public Shared Function GetTextoAdiamento() As String
        Return "Adiamento de ingresso aceite."
    End Function

    ''' <summary>
    ''' Exact, case-sensitive comparison with the deferral text, so any change to GetTextoAdiamento
    ''' also changes which justifications count as deferral.
    ''' </summary>
    Public Shared Function VerificaSeAdiamento(justificacao As String) As Boolean
        Return justificacao = GetTextoAdiamento()
    End Function

    Public Shared Sub UpdateAbono(idPortal As String, abono As Integer)

        ' The portal id and the allowance level are placed in the path, and the request is sent
        ' with the usual central headers.
        Dim endereco As String = SharedFunctions.GetUrlCentral() + String.Format("/api/candidaturas/UpdateEscalao/{0}/{1}", idPortal, abono)
        Dim client = New RestClient(endereco)
        Dim request = New RestRequest(Method.GET)
        request.AddCentralHeaders()

        Dim response As IRestResponse = client.Execute(request)
    End Sub

End Class
