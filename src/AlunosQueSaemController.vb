' Finds the students enrolled in a given curricular year whose document identifiers or process
' numbers come back from a remote candidacy service, and returns them with their school, class and
' matching remote header. GetAlunosQueSaem first loads enrollments and identity rows from the
' database. It then posts prefixed document strings to the service and parses the JSON reply.
' Finally it matches records through CheckId or through "CI" process numbers. The nested classes
' hold the database rows, the request body and the result rows.
Imports System.Numerics
Imports InovarServices
Imports System.Web
Imports RestSharp
Imports InovarSisoDal.CentralCandidaturas
Imports InovarDal
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Collections
Imports ServiceStack.Text

Public Class AlunosQueSaemController
    ''' <summary>
    ''' Typed row for the identity query: OutroDocIdent holds the first 8 characters of the document
    ''' and OutroDocIdentX the full value, both empty strings when the column is null.
    ''' </summary>
    Public Class Identificacao
        Property Pk_IdentAluno As Integer
        Property NumeroProcesso As Integer
        Property NFiscal As Integer
        Property Nome As String
        Property Id_TipoDocIdent As Integer
        Property OutroDocIdent As String
        Property OutroDocIdentX As String
    End Class

    Public Class AlunoQueSai
        Property processo As Integer
        Property nome As String
        Property escola As String
        Property turma As String
        Property nif As String
        ''' <summary>
        ''' First remote header matched for this student by document or process number, or Nothing
        ''' when none matches.
        ''' </summary>
        Property cabecalhoCentral As InovarSisoDal.CentralCandidaturas.CandidaturaCab
    End Class

    Public Class ObjPost
        Property anoLetivo As Integer
        Property codigoAgrupamento As Integer
        Property anoCurricular As Integer
        ''' <summary>
        ''' Holds document strings prefixed by their type code, not only tax numbers.
        ''' </summary>
        Property lNifs As List(Of String)
    End Class


    Public Function GetAlunosQueSaem(idAno As Integer) As List(Of AlunoQueSai)
        Dim ret As New List(Of AlunoQueSai)



        Dim dtAlunosNoAno = SharedFunctions.DTAlunosDoNivel(idAno)

        ' Distinct student ids, so a student with several enrollment rows is queried and posted
        ' once.
        Dim idsMatriculas = dtAlunosNoAno.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)


        ' Returning early skips the database query and the remote call when the year has no
        ' enrollments.
        If Not idsMatriculas.Any Then Return ret


        ' SQL substring is 1-based, so positions 1 to 8 give the first eight characters.
        Dim identificacoes = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, DALIDENT.IdentAluno.Columns.Id_TipoDocIdent,
                                    "substring(isnull(" & DALIDENT.IdentAluno.Columns.OutroDocIdent & ", ''), 1, 8) OutroDocIdent",
                                    "isnull(" & DALIDENT.IdentAluno.Columns.OutroDocIdent & ", '') OutroDocIdentX",
                                    DALIDENT.IdentAluno.Columns.NumeroProcesso, DALIDENT.IdentAluno.Columns.Nome, DALIDENT.IdentAluno.Columns.NFiscal).
            From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(idsMatriculas).ExecuteTypedList(Of Identificacao)()


        Dim client = New RestClient(SharedFunctions.GetUrlCentral)


        Dim request = New RestRequest("api/candidaturas/GetAlunosParaFora/", Method.POST)
        ' Each prefix ends in a space, which CheckId later splits on to recover the bare document.
        Dim tiposIdentificacao = New Dictionary(Of Integer, String) From {
            {1, "BI "}, {3, "PA "}, {4, "AR "}, {5, "CC "}
           }

        Dim prepData = New ObjPost() With {.anoLetivo = SharedFunctions.GetAnoLetivoCentral(),
                                            .codigoAgrupamento = SharedFunctions.GetCodAgrupamento,
                                            .anoCurricular = idAno, .lNifs = New List(Of String)}

        For Each ident In identificacoes
            ' Types 1 and 5 send the 8-character value, e.g. type 5 with "12345678ZZ4" posts "CC
            ' 12345678". Other types send the full value, with no prefix when the type is not in
            ' the map.
            If ident.Id_TipoDocIdent.IsIn({1, 5}) Then
                prepData.lNifs.Add(tiposIdentificacao(ident.Id_TipoDocIdent) & ident.OutroDocIdent)
            Else
                prepData.lNifs.Add(tiposIdentificacao.Try(ident.Id_TipoDocIdent, "") & ident.OutroDocIdentX)
            End If
        Next

        request.AddJsonBody(prepData)
        request.AddHeader("apikey", SharedFunctions.GetApiKeyCentral.ToString)
        request.AddHeader("codigoagrupamento", SharedFunctions.GetCodAgrupamento.ToString)
        request.AddHeader("codigomunicipio", SharedFunctions.GetCodMunicipio.ToString)

        Dim cabCentral As List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab)

        Dim response = client.Execute(request)
        ' A null or empty reply, or JSON that parses to Nothing, becomes an empty list, so no
        ' student matches and an empty result is returned.
        If response Is Nothing OrElse String.IsNullOrEmpty(response.Content) Then
            cabCentral = New List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab)
        Else
            cabCentral = ServiceStack.StringExtensions.FromJson(Of List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab))(response.Content)
            If cabCentral Is Nothing Then
                cabCentral = New List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab)
            End If
        End If

        Dim noCentral = cabCentral.Select(Function(x) x.NumeroDeIdentificacao).Distinct.ToList
        ' Process numbers count only from entries whose identifier starts with "CI" in any case
        ' and whose process is positive.
        Dim prCentral = cabCentral.Where(Function(x) x.NumeroDeIdentificacao.ToUpper.StartsWith("CI") And x.Processo > 0).Select(Function(x) x.Processo).Distinct.ToList

        Dim alunosQueSai = identificacoes.Where(Function(x) noCentral.Any(Function(n) Me.CheckId(n, x.OutroDocIdentX, x.OutroDocIdent))).Select(Function(x) x.Pk_IdentAluno).ToList
        ' A student matched both by document and by process appears twice here, which only repeats
        ' an id in the IN filter below.
        alunosQueSai.AddRange(identificacoes.Where(Function(x) prCentral.Contains(x.NumeroProcesso)).Select(Function(x) x.Pk_IdentAluno).ToList)


        If Not alunosQueSai.Any Then Return ret

        ''matriculas por tratar
        Dim matrsAt = dtAlunosNoAno.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " IN (" & alunosQueSai.ToCsv & ")")

        Dim escolasAlunosSai = matrsAt.Distinct(DALENSINOBASICO.Turma.Columns.Fk_Escola)

        Dim escAgrs = New DALIDENT.EscolasAgrupamentoCollection().Where(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, SubSonic.Comparison.In, escolasAlunosSai).Load
        Dim dcEscs = escAgrs.ToDictionary(Function(x) x.Pk_EscolaAgrupamento, Function(f) f.NomeEscola)

        ' One result is added per matching enrollment row. The student is always found because
        ' these ids were taken from identificacoes.
        For Each dr In matrsAt
            Dim idAluno = DataRows.Try(dr, DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)
            Dim anoAluno = DataRows.Try(dr, DALENSINOBASICO.Turma.Columns.Fk_Ano, 0)
            Dim desTurma = DataRows.Try(dr, DALENSINOBASICO.Turma.Columns.Designacao)
            Dim idEsc = DataRows.Try(dr, DALENSINOBASICO.Turma.Columns.Fk_Escola, 0)

            Dim aluno = identificacoes.Find(Function(x) x.Pk_IdentAluno = idAluno)


            ' The header is chosen by the same two rules used for selection. The school name falls
            ' back to an empty string when the id is not among the loaded schools.
            ret.Add(New AlunoQueSai With {
                    .processo = aluno.NumeroProcesso,
                    .nif = aluno.NFiscal,
                    .nome = aluno.Nome,
                    .cabecalhoCentral = cabCentral.FirstOrDefault(Function(x) Me.CheckId(x.NumeroDeIdentificacao, aluno.OutroDocIdentX, aluno.OutroDocIdent) OrElse (x.NumeroDeIdentificacao.ToUpper.StartsWith("CI") And x.Processo > 0 And x.Processo = aluno.NumeroProcesso)),
                    .turma = InovarServices.NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(anoAluno) & " " & desTurma,
                    .escola = dcEscs.Try(idEsc, "")
                                 })
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Uses the token after the first space when there is one, else the whole string, then compares
    ''' it with the full or the 8-character document. For example, "CC 12345678" yields "12345678",
    ''' which matches an outroDoc8 of "12345678".
    ''' </summary>
    Private Function CheckId(doPortal As String, outroDoc As String, outroDoc8 As String) As Boolean
        Dim partsDoc = doPortal.Split(" "c)

        Dim idDoc = doPortal
        If partsDoc.Length > 1 Then
            idDoc = partsDoc(1)
        End If
        Return idDoc = outroDoc OrElse idDoc = outroDoc8
    End Function
End Class
