' Loads applications from spreadsheet files, sends them to the central applications service and
' turns the per-item replies into a summary for the user. The constructor fixes the context: year,
' municipality, group, curricular year, user, and the applications already in the system.
' ProcessarEEnviarCandidaturasXLSX fills CandidaturasParaImportar, checks the year, sends, logs
' and formats the outcome. DadosCandidaturasAAtualizar is a queue of header records that
' GeraCabecalho fills and EnviaDadosCabecalho empties after the main send. The comparison routines
' match loaded applications against CandidaturasNoSistema, either dropping unchanged ones from the
' import list or turning matches into header updates.
Imports System.Text
Imports CentralMatriculas.CentralCandidaturasService
Imports InovarSisoDal.CentralCandidaturas
Imports TaskBar

Public Class GeradorCandidaturasController
    Private AnoCurricular As Integer
    ''' <summary>
    ''' Replaced wholesale by the list the XLSX reader returns, and later trimmed in place by
    ''' TrataCandidaturasDoPortal.
    ''' </summary>
    Private CandidaturasParaImportar As List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab)
    ''' <summary>
    ''' Pending header updates built by GeraCabecalho; sent one request each by EnviaDadosCabecalho.
    ''' </summary>
    Private DadosCandidaturasAAtualizar As List(Of DadosDoCabecalho)
    Private AnoLetivo As Integer
    Private CodigoMunicipio As Integer
    Private CodigoAgrupamento As Integer
    Private resultadoExportacao As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Private CandidaturasNoSistema As List(Of CandidaturaCab)
    Private UserName As String
    Public Sub New(_anoLetivo As Integer, codMunicipio As Integer, _codigoAgrupamento As Integer, _anoCurricular As Integer, _username As String, _candidaturasNoSistema As List(Of CandidaturaCab))
        AnoLetivo = _anoLetivo
        CodigoMunicipio = codMunicipio
        CodigoAgrupamento = _codigoAgrupamento
        CandidaturasParaImportar = New List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab)()
        DadosCandidaturasAAtualizar = New List(Of DadosDoCabecalho)()
        ' The caller's list is stored as given, so the comparison methods see whatever that list
        ' holds when they run.
        CandidaturasNoSistema = _candidaturasNoSistema
        AnoCurricular = _anoCurricular
        UserName = _username
    End Sub

    Public Function ProcessarEEnviarCandidaturasXLSX(PBar As ProgrBar, caminhos As String) As String
        If PBar IsNot Nothing Then PBar.SetMinMaxProgressBar(1, 2)
        If PBar IsNot Nothing Then PBar.ReportProgress(1, "", "A ler informação dos ficheiros...")

        Dim _leitorXLSX = New ImportadorXLSX()

        ' AnoCurricular is handed to the reader along with the paths, and the field is replaced by
        ' the result.
        CandidaturasParaImportar = _leitorXLSX.LoadCandidaturas(caminhos, AnoCurricular)

        ' The whole batch is refused if even one application has another AnoLetivo than the
        ' controller's. Nothing is sent or logged in that case.
        If CandidaturasParaImportar.Any(Function(x) x.AnoLetivo <> AnoLetivo) Then
            Return "Existem candidaturas no ficheiro que não correspondem ao ano letivo ativo."
        End If

        Dim resultadoEnvio = EnviaCandidaturasV2(CodigoMunicipio, CodigoAgrupamento, CandidaturasParaImportar,
                                             AnoLetivo, UserName, PBar)
        ' The log is sent whatever the send returned, and before any header updates.
        EnviaLogNovasCandidaturas()

        If DadosCandidaturasAAtualizar.Count > 0 Then
            EnviaDadosCabecalho()
        End If

        Return TrataResultadoExportacao(resultadoEnvio)

    End Function

    Private Sub EnviaDadosCabecalho()
        Dim objSchoolData As DadosDoCabecalho
        ' Each queued header is posted separately to the update endpoint with an empty user name,
        ' in queue order.
        For Each objSchoolData In DadosCandidaturasAAtualizar
            EnviaCandidaturas(CodigoMunicipio, AnoLetivo, CodigoAgrupamento, objSchoolData,
                                              "/api/candidaturas/AtualizaDadosCandidatura", "")

        Next
    End Sub

    ''' <summary>
    ''' The parameter shadows the field of the same name, so only the dictionary passed in is read.
    ''' </summary>
    Private Function TrataResultadoExportacao(resultadoExportacao As Dictionary(Of String, String)) As String
        If resultadoExportacao.Count = 0 Then
            Return "Não existem candidaturas a enviar."
        End If
        Dim errorMessage = ""

        Dim sucessExportações = 0
        Dim sb = New StringBuilder()
        For Each exportationResult As KeyValuePair(Of String, String) In resultadoExportacao
            ' An entry counts as a success when its trimmed, lower-cased value contains "sucesso"
            ' or "gravadas". For example, {"A":"Gravadas", "B":"Erro X"} gives 1 success and the
            ' error text "B - Erro X".
            If exportationResult.Value.Trim().ToLower().Contains("sucesso") OrElse exportationResult.Value.Trim().ToLower().Contains("gravadas") Then
                sucessExportações += 1
            Else
                errorMessage &= (exportationResult.Key & " - " & exportationResult.Value) & vbNewLine
            End If
        Next

        ' The count is of dictionary entries that matched, not of the applications inside each
        ' entry.
        Dim result As String = "Candidaturas enviadas com sucesso : " & sucessExportações

        ' Failures are appended below a separator and blank lines, so the first line always
        ' carries the success count.
        If errorMessage <> "" Then
            sb.AppendLine("")
            sb.AppendLine("")
            sb.AppendLine("##############################")
            sb.AppendLine("")
            sb.AppendLine("")
            sb.AppendLine("")
            sb.AppendLine("")
            sb.AppendLine(errorMessage)
        End If

        Return result & sb.ToString()

    End Function

    Private Sub EnviaLogNovasCandidaturas()
        Dim msg As String = ""

        ' If only school-sourced applications exist, the message starts with a line break. If the
        ' list is empty, an empty message is still logged.
        If CandidaturasParaImportar.Any(Function(c) c.ImportadaDoPortal) Then
            msg = "Foram importadas candidaturas provenientes do portal da escola"
        End If

        If CandidaturasParaImportar.Any(Function(c) Not c.ImportadaDoPortal) Then
            msg = msg & Environment.NewLine & "Foram importadas candidaturas provenientes das matriculas da escola"
        End If

        Dim anoCNome As String
        ' First throws if AnoCurricular has no entry in Listas.AnosCurricularesV2, so the log step
        ' needs a known curricular year.
        anoCNome = (From x In Listas.AnosCurricularesV2() Where x.Item1 = AnoCurricular).First().Item2

        EnviaLog(msg, AnoCurricular, anoCNome)
    End Sub

    Private Sub EnviaLog(msgLog As String, codAnoCurricular As Integer, anoCurricular As String)
        Dim log = New LogCandidaturas()

        log.CodigoAgrupamento = CodigoAgrupamento
        log.CodigoMunicipio = CodigoMunicipio
        log.DescricaoDoLog = msgLog
        log.LoginInovar = UserName
        log.AnoLetivo = AnoLetivo
        ' The log carries both the numeric curricular year and its display name, plus the user
        ' login.
        log.Tipo = 1
        log.AnoCurricular = anoCurricular
        log.CodAnoCurricular = codAnoCurricular

        EnviaCandidaturas(CodigoMunicipio, AnoLetivo, CodigoAgrupamento, log, "/api/candidaturas/RecebeLog", UserName)

    End Sub

    Private Sub TrataCandidaturasDoPortal()

        ' Only system applications flagged as coming from the portal take part, keyed by
        ' NumeroDeIdentificacao.
        Dim candidatsFromPortal = (From x In CandidaturasNoSistema Where x.ImportadaDoPortal).ToList()
        Dim numidsDoPortal = (From x In candidatsFromPortal Select x.NumeroDeIdentificacao).Distinct().ToArray()

        Dim candidaturasARemover = New List(Of String)()

        ' ToList takes a snapshot before looping, and removal happens once after the loop, so the
        ' import list is never changed while it is enumerated.
        For Each nCand As CandidaturaCab In (From l In CandidaturasParaImportar Where l.NumeroDeIdentificacao.IsIn(numidsDoPortal)).ToList()
            ' When several portal records share an identifier, Find uses the first one.
            Dim dbCand = candidatsFromPortal.Find(Function(c) c.NumeroDeIdentificacao = nCand.NumeroDeIdentificacao)
            If dbCand Is Nothing Then
                Continue For
            End If

            ComparaLinhas(nCand.LinhasCandidatura, dbCand.LinhasCandidatura, candidaturasARemover)

        Next

        ' Every loaded application whose identifier was marked as identical is dropped, including
        ' any duplicates sharing that identifier.
        CandidaturasParaImportar.RemoveAll(Function(x) candidaturasARemover.Contains(x.NumeroDeIdentificacao))

    End Sub

    Private Sub GeraAtualizacaoCabecalhoDaEscola(novaCandidatura As CandidaturaCab, candidaturaNoSistema As CandidaturaCab)
        GeraCabecalho(novaCandidatura, candidaturaNoSistema)
    End Sub

    ''' <summary>
    ''' Builds the header by mixing two sources. Identity, year, municipality, NEE, repetition and
    ''' exclusion flags come from the system record. Previous-year school and group, birth date,
    ''' provenance and all addresses come from the file. CodigoAgrupamentoMISIEnvio is the
    ''' controller's group.
    ''' </summary>
    Private Sub GeraCabecalho(novaCandidatura As CandidaturaCab, candidaturaNoSistema As CandidaturaCab)
        Dim dadosDoCabecalho = New DadosDoCabecalho()
        dadosDoCabecalho.AnoLetivo = candidaturaNoSistema.AnoLetivo
        dadosDoCabecalho.CodigoEscola = novaCandidatura.CodigoEscolaAnoAnterior
        dadosDoCabecalho.CodigoMunicipio = candidaturaNoSistema.CodigoMunicipio
        ' Takes the highest curricular year among the file lines; for example, lines with 5 and 7
        ' give 7. Max throws if the file application has no lines.
        dadosDoCabecalho.AnoCurricular = (From x In novaCandidatura.LinhasCandidatura Select x.AnoCurricular).Max()
        dadosDoCabecalho.NumeroDeIdentificacao = candidaturaNoSistema.NumeroDeIdentificacao
        dadosDoCabecalho.DataNascimento = novaCandidatura.DataNascimento
        dadosDoCabecalho.NEECEI = candidaturaNoSistema.NeeCei
        dadosDoCabecalho.ReduzTurma = candidaturaNoSistema.NeeReduzTurma
        dadosDoCabecalho.PaisMenoresEEstudantes = candidaturaNoSistema.PaisEstudantesMenores
        dadosDoCabecalho.Repetente = candidaturaNoSistema.Repetente
        dadosDoCabecalho.ExcluidaDaSeriacao = candidaturaNoSistema.ExcluidaDaSeriacao
        dadosDoCabecalho.JustificacaoDaExclusao = candidaturaNoSistema.JustificacaoDaExclusao
        dadosDoCabecalho.Proveniencia = novaCandidatura.Proveniencia
        dadosDoCabecalho.CodigoAgrupamento = novaCandidatura.CodigoAgrupamentoAnoAnterior
        dadosDoCabecalho.CodigoAgrupamentoMISIEnvio = CodigoAgrupamento
        dadosDoCabecalho.MoradaAlunos = novaCandidatura.MoaradaAluno
        dadosDoCabecalho.codPostalAluno = novaCandidatura.CodigoPostalAluno
        dadosDoCabecalho.LocalidadeAluno = novaCandidatura.LocalidadeAluno
        dadosDoCabecalho.MoradaTrabalhoEncEdu = novaCandidatura.MoaradaTrabalhoEncEduc
        dadosDoCabecalho.codPostalTrabalhoEncEdu = novaCandidatura.CodigoPostalTrabalhoEncEduc
        dadosDoCabecalho.LocalidadeTrabalhoEncEdu = novaCandidatura.LocalidadeTrabalhoEncEduc
        dadosDoCabecalho.MoradaEncEdu = novaCandidatura.MoaradaResidenciaEncEduc
        dadosDoCabecalho.codPostalMoradaEncEdu = novaCandidatura.CodigoPostalResidenciaEncEduc
        dadosDoCabecalho.LocalidadeMoradaEncEdu = novaCandidatura.LocalidadeResidenciaEncEduc
        DadosCandidaturasAAtualizar.Add(dadosDoCabecalho)
    End Sub

    Private Function TrataCandidaturasDeContinuacao(candidaturasContinuacao As List(Of CandidaturaCab)) As List(Of CandidaturaCab)

        ' Only school-sourced records sent by this controller's group are candidates, and they are
        ' matched by student name rather than by identifier.
        Dim candidaturasEscola = (From x In CandidaturasNoSistema Where Not x.ImportadaDoPortal AndAlso
                                     (x.CodigoAgrupamentoMISIEnvio = CodigoAgrupamento)).ToList()
        Dim nomesAlunosEscola = (From x In candidaturasEscola Select x.NomeAluno).Distinct().ToArray()

        ' The loop runs over a snapshot, so the RemoveAll below can change candidaturasContinuacao
        ' without breaking the enumeration.
        For Each nCand As CandidaturaCab In (From l In candidaturasContinuacao Where l.NomeAluno.IsIn(nomesAlunosEscola)).ToList()
            Dim dbCand = candidaturasEscola.Find(Function(c) c.NomeAluno = nCand.NomeAluno)
            If dbCand Is Nothing Then Continue For

            Dim haveTheSamePref = True
            ' Each system line must have a file line with the same group, school and course, and
            ' the same preference order. Extra lines in the file do not stop a match here.
            For Each item As CandidaturaLinha In dbCand.LinhasCandidatura
                Dim nItem = nCand.LinhasCandidatura.Find(Function(l) l.CodigoAgrupamento = item.CodigoAgrupamento AndAlso
                                                                           l.CodigoEscola = item.CodigoEscola AndAlso
                                                                           l.CodigoCurso = item.CodigoCurso)
                If nItem Is Nothing Then
                    haveTheSamePref = False
                    Continue For
                End If
                If nItem.OrdemPreferencia <> item.OrdemPreferencia OrElse Not nItem.CodigoCurso = item.CodigoCurso Then
                    haveTheSamePref = False
                    Continue For
                End If

            Next

            If haveTheSamePref Then
                GeraAtualizacaoCabecalhoDaEscola(nCand, dbCand)
                ' Every application with that student name is removed, and the same list object is
                ' returned changed.
                candidaturasContinuacao.RemoveAll(Function(c) c.NomeAluno = nCand.NomeAluno)
            End If
        Next

        Return candidaturasContinuacao

    End Function

    ''' <summary>
    ''' Marks a file application as identical when each system line has a file line with the same
    ''' group, school and course and the same preference order, and the file has no extra lines. For
    ''' example, system {A:1, B:2} against file {A:1, B:2} is identical; file {A:1, B:2, C:3} or
    ''' {A:2, B:1} is not.
    ''' </summary>
    Private Sub ComparaLinhas(ByRef linhasDoFicheiro As List(Of CandidaturaLinha), linhasDoSistema As List(Of CandidaturaLinha), ByRef candidaturasARemover As List(Of String))
        Dim CandidaturaAIgualADB As Boolean = True
        For Each item As CandidaturaLinha In linhasDoSistema
            Dim nLinha As CandidaturaLinha = linhasDoFicheiro.Find(Function(l) l.CodigoAgrupamento = item.CodigoAgrupamento AndAlso
                                                                              l.CodigoEscola = item.CodigoEscola AndAlso
                                                                              l.CodigoCurso = item.CodigoCurso)
            If nLinha Is Nothing Then
                CandidaturaAIgualADB = False
                Continue For
            End If
            If nLinha.OrdemPreferencia <> item.OrdemPreferencia Then
                CandidaturaAIgualADB = False
                'Por agora o caso de existir uma alteração na ordem de preferencia não será propagado para as escolas
                CopiarInformacaoLinha(nLinha, item)
            End If
        Next

        If linhasDoFicheiro.Count > linhasDoSistema.Count Then
            CandidaturaAIgualADB = False
        End If

        If CandidaturaAIgualADB Then
            ' The identifier is taken from the first file line, so all lines are expected to share
            ' one NumeroDeIdentificacao.
            candidaturasARemover.Add(linhasDoFicheiro.First().NumeroDeIdentificacao)
        End If

    End Sub

    ''' <summary>
    ''' Only the influence-area, sibling and validation fields are overwritten. The key fields and
    ''' preference order of the file line stay as read.
    ''' </summary>
    Private Sub CopiarInformacaoLinha(ByRef linhaDoFicheiro As CandidaturaLinha, linhaDoSistema As CandidaturaLinha)
        linhaDoFicheiro.SitInfluenciaMoradaTrabalhoEncEduc = linhaDoSistema.SitInfluenciaMoradaTrabalhoEncEduc
        linhaDoFicheiro.SitInfluenciaMoradaResidenciaEncEduc = linhaDoSistema.SitInfluenciaMoradaResidenciaEncEduc
        linhaDoFicheiro.SitInfluenciaMoradaAluno = linhaDoSistema.SitInfluenciaMoradaAluno
        linhaDoFicheiro.AreaInfluenciaCasaEncEdu = linhaDoSistema.AreaInfluenciaCasaEncEdu
        linhaDoFicheiro.AreaInfluenciaCasaAluno = linhaDoSistema.AreaInfluenciaCasaAluno
        linhaDoFicheiro.AreaInfluenciaTrabalhoAluno = linhaDoSistema.AreaInfluenciaTrabalhoAluno
        linhaDoFicheiro.AreaInfluenciaTrabalhoEncEdu = linhaDoSistema.AreaInfluenciaTrabalhoEncEdu
        linhaDoFicheiro.FrequentouIpssDaArea = linhaDoSistema.FrequentouIpssDaArea
        linhaDoFicheiro.NomesIrmaos = linhaDoSistema.NomesIrmaos
        linhaDoFicheiro.AnosFreqIrmaos = linhaDoSistema.AnosFreqIrmaos
        linhaDoFicheiro.TemIrmaosNaEscola = linhaDoSistema.TemIrmaosNaEscola
        linhaDoFicheiro.Validada = linhaDoSistema.Validada


    End Sub

End Class
