' Loads a student's current enrolment by process number and turns it into a course-change
' application for the following school year, which it then submits to the central applications
' service. LoadProcesso must run first. It fills Candidatura with student, school, grouping and
' guardian data, records the course the student attends, and sets the year, municipality and user
' name that AtribuirCursoEEnviar uses later. AtribuirCursoEEnviar replaces the lines with one
' first-preference line for the chosen course, sends it, and turns the service's per-entry replies
' into a summary message. DaCodigoPostal normalises every postal code along the way.
Imports System.Text
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports InovarServices.DALDTOs
Imports InovarSisoDal.CentralCandidaturas
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.MatriculaQuestionarios
Imports InovarServices.GLOBAL_

Public Class CandidaturasMudancaCursoController

    ''' <summary>
    ''' Application built by LoadProcesso; it is Nothing until then, and AtribuirCursoEEnviar reads
    ''' it without checking.
    ''' </summary>
    Public Property Candidatura As CandidaturaCab
    Private Property AnoLetivo As Integer
    Private Property CodigoMunicipio As Integer
    Private Property UserName As String
    ''' <summary>
    ''' Internal code of the course attended this year, used to reject an application for that same
    ''' course.
    ''' </summary>
    Public Property CodigoInternoCurso As Integer

    ''' <summary>
    ''' Returns a failed result with a message for a zero process number, a zero school year or a
    ''' missing enrolment. The three fields above are assigned even when it fails.
    ''' </summary>
    Public Function LoadProcesso(ByVal processo As Integer, ByVal _anoLetivo As Integer, ByVal _codigoMunicipio As Integer, ByVal _username As String) As ResultadoOperacao
        AnoLetivo = _anoLetivo
        CodigoMunicipio = _codigoMunicipio
        UserName = _username

        If processo = 0 Then
            Return New ResultadoOperacao(False, "Número de processo em falta")
        End If

        If AnoLetivo = 0 Then
            Return New ResultadoOperacao(False, "Ano letivo em falta")
        End If

        Dim _identAluno As New IdentAluno(IdentAluno.Columns.NumeroProcesso, processo)
        If _identAluno Is Nothing Then
            Return New ResultadoOperacao(False, "Número de processo inválido")
        End If

        ' Enrolment is looked up for the given year, while the application targets the year after,
        ' as set below.
        Dim matricula As DTOMatriculaTurma = New MatriculasNovoLayoutService().DaMatriculaETurma(_identAluno.Pk_IdentAluno, AnoLetivo, False)

        If matricula Is Nothing Then
            Return New ResultadoOperacao(False, "Aluno sem matrícula no ano letivo " & AnoLetivo.ToString() & "/" & (AnoLetivo + 1).ToString())
        End If

        Dim alunoCurso As MatriculaService.MatriculaAlunoCurso = New MatriculaService().GetAlunoCurso(matricula.Pk_Matricula)
        Dim _dalCurso As New Curso(alunoCurso.fkCurso)

        CodigoInternoCurso = _dalCurso.Codigo_Interno


        Candidatura = New CandidaturaCab()

        Candidatura.PkAluno = _identAluno.Pk_IdentAluno
        Candidatura.NumeroDeIdentificacao = _identAluno.NFiscal
        Candidatura.Processo = _identAluno.NumeroProcesso
        Candidatura.NomeAluno = _identAluno.Nome
        Candidatura.MoaradaAluno = _identAluno.Residencia

        Dim _dalCodigoPostal As New T_Codigos_Postai(_identAluno.Id_Codigo_Postal)
        Dim _utilService As New UtilService()

        ' Joins the two postal code parts as text and normalises them; a missing part is treated
        ' as empty.
        Candidatura.CodigoPostalAluno = DaCodigoPostal(_utilService.TryGetValue(Of String)(_dalCodigoPostal.Codigo, "") & "-" & _utilService.TryGetValue(Of String)(_dalCodigoPostal.CP3, ""))
        Candidatura.LocalidadeAluno = _utilService.TryGetValue(Of String)(_dalCodigoPostal.Localidade, "")

        Candidatura.DataNascimento = _identAluno.Nascimento
        ' The application is for the following school year, so loading 2023 yields 2024.
        Candidatura.AnoLetivo = AnoLetivo + 1
        Candidatura.CodigoMunicipio = CodigoMunicipio

        Dim _codigoEscolaAnoAnterior As Integer = New InovarDal.DALIDENT.EscolasAgrupamento(matricula.Fk_Escola).CodigoEscolaMISI
        ' A school without a grouping has Agrup_Id 0, and its own school code then stands in as
        ' the grouping. This matches the grouping-less schools loaded as grouping keys by
        ' CandidaturasInterMunicipaisController.
        Dim _codigAgrupamentoEnvio As Integer = New Escolas_Misi(Escolas_Misi.Columns.Cod_Escola, _codigoEscolaAnoAnterior).Agrup_Id
        If _codigAgrupamentoEnvio = 0 Then
            _codigAgrupamentoEnvio = _codigoEscolaAnoAnterior
        End If
        Candidatura.CodigoEscolaAnoAnterior = _codigoEscolaAnoAnterior
        Candidatura.CodigoAgrupamentoAnoAnterior = _codigAgrupamentoEnvio
        Candidatura.CodigoAgrupamentoMISIEnvio = _codigAgrupamentoEnvio
        Candidatura.Proveniencia = "Escola pública do concelho"

        Candidatura.NeeCei = matricula.CEI
        Candidatura.NeeReduzTurma = matricula.RedutorTurma

        Dim matriculaDb As New Matricula(matricula.Pk_Matricula)
        Dim encedu As DTOEncEducacao = New MatriculaService().DaDadosEncarregadoEducacao(matriculaDb.Fk_EncarregadoEducacao)

        Candidatura.NomeEncEduc = encedu.Nome
        Candidatura.DocumentoIDEncEduc = encedu.Nif

        Dim enc As MatriculaDadosEncEdu = MatriculasDadosExtra_Service.GetRegistoDadosEE(_identAluno.Pk_IdentAluno, AnoLetivo)
        ' Work and residence addresses arrive as free text holding a postal code and a locality.
        ' The locality is what remains after the extracted code is removed, so 4700-123 Braga
        ' gives code 4700-123 and locality Braga. For 4700 Braga the code becomes 4700-000, which
        ' is not in the text, so the whole text stays as the locality.
        Dim codpostalTrabalho As String = DaCodigoPostal(enc.CodPostalTrabalho)
        If Not String.IsNullOrWhiteSpace(codpostalTrabalho) Then
            Candidatura.CodigoPostalTrabalhoEncEduc = codpostalTrabalho
        End If

        If Not String.IsNullOrWhiteSpace(codpostalTrabalho) Then
            Candidatura.LocalidadeTrabalhoEncEduc = enc.CodPostalTrabalho.Replace(codpostalTrabalho, "").Trim()
        End If

        If Not String.IsNullOrWhiteSpace(enc.MoradaTrabalho) Then
            Candidatura.MoaradaTrabalhoEncEduc = enc.MoradaTrabalho
        End If

        Dim codpostalresidencia As String = DaCodigoPostal(enc.CodPostal)
        If Not String.IsNullOrWhiteSpace(codpostalresidencia) Then
            Candidatura.CodigoPostalResidenciaEncEduc = codpostalresidencia
        End If

        If Not String.IsNullOrWhiteSpace(codpostalresidencia) Then
            Candidatura.LocalidadeResidenciaEncEduc = enc.CodPostal.Replace(codpostalresidencia, "").Trim()
        End If

        If Not String.IsNullOrWhiteSpace(enc.Morada) Then
            Candidatura.MoaradaResidenciaEncEduc = enc.Morada
        End If

        ' Uses the guardian record's own address only when a guardian exists and the extra data
        ' gave no residence locality. The code, address and locality are replaced together.
        If encedu.PK_EncarregadoEducacao > 0 Then

            If String.IsNullOrWhiteSpace(Candidatura.LocalidadeResidenciaEncEduc) Then
                Candidatura.CodigoPostalResidenciaEncEduc = DaCodigoPostal(encedu.CP4 & "-" & encedu.CP3)
                Candidatura.MoaradaResidenciaEncEduc = encedu.Residencia
                Candidatura.LocalidadeResidenciaEncEduc = encedu.Localidade
            End If

        End If

        Return New ResultadoOperacao(True, "")
    End Function

    ''' <summary>
    ''' Needs LoadProcesso to have run first. Previous lines are cleared, so each call sends exactly
    ''' one line. Sucesso is True whenever the send returns, and failures are reported inside the
    ''' message.
    ''' </summary>
    Public Function AtribuirCursoEEnviar(ByVal codigoCurso As Integer, ByVal nomeCurso As String, ByVal disciplinas As List(Of String), ByVal codigoEscolas As Integer) As ResultadoOperacao
        Candidatura.LinhasCandidatura.Clear()
        If codigoCurso = CodigoInternoCurso Then
            Return New ResultadoOperacao() With {.Mensagem = "Curso de candiatura igual ao curso frequentado pelo aluno.", .Sucesso = False}
        End If

        Dim candidaturaLinha As New CandidaturaLinha()
        candidaturaLinha.AnoCurricular = 14
        candidaturaLinha.AnoLetivo = Candidatura.AnoLetivo
        candidaturaLinha.CodigoAgrupamento = Candidatura.CodigoAgrupamentoAnoAnterior
        candidaturaLinha.CodigoEscola = codigoEscolas
        candidaturaLinha.CodigoMunicipio = CodigoMunicipio
        candidaturaLinha.DisciplinasDesejadas = disciplinas
        candidaturaLinha.NomeCurso = nomeCurso
        candidaturaLinha.CodigoCurso = codigoCurso
        ' It is the only line, so it takes preference 1.
        candidaturaLinha.OrdemPreferencia = 1

        Candidatura.LinhasCandidatura.Add(candidaturaLinha)

        Dim _list As New List(Of CandidaturaCab)
        _list.Add(Candidatura)
        ' Sent under the previous year's grouping and with the loaded enrolment year, not with the
        ' application year held in Candidatura.AnoLetivo.
        Dim resultadoExportacao As Dictionary(Of String, String) = CentralCandidaturasService.EnviaCandidaturasV2(Candidatura.CodigoMunicipio, Candidatura.CodigoAgrupamentoMISIEnvio, _list, AnoLetivo, UserName, Nothing)

        Return New ResultadoOperacao() With {.Sucesso = True, .Mensagem = TrataResultadoExportacao(resultadoExportacao)}

    End Function


#Region "codpostais"

    ''' <summary>
    ''' Returns the first dddd-ddd match. Failing that, it returns the first four digits with -000
    ''' appended, so 4700 gives 4700-000. Otherwise, and also for Nothing, it returns an empty
    ''' string.
    ''' </summary>
    Private Function DaCodigoPostal(ByVal codPostal As String) As String
        If (codPostal Is Nothing) Then
            Return ""
        End If

        Dim regex As New Text.RegularExpressions.Regex("\d{4}(-\d{3})")
        Dim matches As Text.RegularExpressions.MatchCollection = regex.Matches(codPostal)

        If matches.Count > 0 Then
            Return matches(0).Value
        End If


        Dim regex2 As New Text.RegularExpressions.Regex("\d{4}")
        Dim matches2 As Text.RegularExpressions.MatchCollection = regex2.Matches(codPostal)
        If matches2.Count > 0 Then
            Return matches2(0).Value & "-000"
        End If

        Return ""
    End Function

#End Region


    Public Function EscolasAgrupamento() As List(Of InovarDal.DALIDENT.EscolasAgrupamento)
        ' Returns only schools whose Activa column equals 1.
        Return InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.EscolasAgrupamento.Schema).Where(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Activa).IsEqualTo(1).ExecuteAsCollection(Of EscolasAgrupamentoCollection)().ToList()
    End Function

    Private Function TrataResultadoExportacao(ByVal resultadoExportacao As Dictionary(Of String, String)) As String
        Dim _retorno As String = ""
        ' An empty reply map yields a fixed message saying there are no candidates, rather than a
        ' zero count.
        If resultadoExportacao.Count = 0 Then Return "Não existem candidaturas a enviar."

        Dim erro As String = ""
        Dim _sucesso As Integer = 0

        Dim logBuilder As StringBuilder = New StringBuilder()

        For Each kv As KeyValuePair(Of String, String) In resultadoExportacao
            ' An entry counts as a success if its value contains sucesso or gravadas in any letter
            ' case. Every other entry is listed on its own line as key - value.
            If kv.Value.Trim().ToLower().Contains("sucesso") OrElse kv.Value.Trim().ToLower().Contains("gravadas") Then
                _sucesso += 1
            Else
                erro &= kv.Key & " - " & kv.Value & vbCrLf
            End If

        Next


        Dim _sucessoString As String = "Candidaturas enviadas com sucesso : " & _sucesso

        ' The separator block and the error lines are appended only when at least one entry
        ' failed; otherwise the result is just the success count.
        If erro <> "" Then

            logBuilder.AppendLine("")
            logBuilder.AppendLine("")

            logBuilder.AppendLine("##############################")

            logBuilder.AppendLine("")
            logBuilder.AppendLine("")
            logBuilder.AppendLine("")
            logBuilder.AppendLine("")

            logBuilder.AppendLine(erro)
        End If


        _retorno = _sucessoString & logBuilder.ToString()

        Return _retorno
    End Function

End Class
