' Holds the process-wide connection settings for the central enrolment service and the helpers
' that talk to it. Settings load lazily from the school record: each getter returns the cached
' field once a full load has succeeded, and otherwise reloads first, so an unconfigured school is
' re-queried on every call. CentralPermiteEdicao and CentralPermiteEnvio build a GET request with
' the shared headers plus year headers and pass it to ComunicaComCentral. DTAlunosDoNivel reads
' enrolments from the year before the central one that lead into a given level, using a different
' rule for each group of levels.
Imports RestSharp
Imports InovarDal
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarServices
Imports System.Configuration

Public Class SharedFunctions
    ''' <summary>
    ''' These values are shared across the whole process and are filled together by
    ''' TryFillSharedInfo. JaPreencheuDados is True only after a full fill.
    ''' </summary>
    Private Shared UrlCentral As String
    Private Shared ApiKeyCentral As String
    Private Shared CodMunicipio As Integer
    Private Shared CodAgrupamento As Integer
    Private Shared AnoLetivoCentral As Integer
    Private Shared NomeMunicipio As String
    Private Shared JaPreencheuDados As Boolean

    ''' <summary>
    ''' Process-wide set of NIFs whose process is to be hidden; both the add and the lookup lock on
    ''' the list itself, so they do not interleave.
    ''' </summary>
    Private Shared NIFsAOcultarProcesso As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Builds a new list from a fixed array on each call, so a caller that edits the result does
    ''' not change what later calls receive.
    ''' </summary>
    Public Shared Function ListaAgrupamentos() As List(Of Integer)
        Return {121617, 170161, 170264, 170677, 170689, 170690, 170707, 170719, 170732, 170744, 170756, 170768, 171232, 171244, 171451, 171463, 171475, 171487, 171669, 171803, 171815, 171827, 171979,
                                    171980, 172110, 172182, 172250, 172261, 172273, 172303, 172376, 172431, 172443, 402606, 1105158, 170173, 170215, 170227, 170926, 170938, 170940, 170951, 171839, 172194, 172200, 172212, 172327,
                172406, 401602, 401729}.ToList()
    End Function

    ''' <summary>
    ''' The check and the add happen under one lock, so repeated or concurrent calls leave a single
    ''' entry per NIF.
    ''' </summary>
    Public Shared Sub OcultarProcessoAoNIF(ByVal nif As String)
        SyncLock NIFsAOcultarProcesso
            If NOT NIFsAOcultarProcesso.Contains(nif) Then
                NIFsAOcultarProcesso.Add(nif)
            End If
        End SyncLock
    End Sub

    Public Shared Function ProcessoOculto(ByVal nif As String) As Boolean
        SyncLock NIFsAOcultarProcesso
            Return NIFsAOcultarProcesso.Contains(nif)
        End SyncLock
    End Function
    ''' <summary>
    ''' True when no usable base URL exists; before a successful load it tries one first, so an
    ''' endpoint configured since the last attempt is picked up.
    ''' </summary>
    Public Shared Function CentralNaoConfigurada() As Boolean

        If JaPreencheuDados Then
            Return String.IsNullOrWhiteSpace(UrlCentral)
        End If

        TryFillSharedInfo()
        Return String.IsNullOrWhiteSpace(UrlCentral)
    End Function

    ''' <summary>
    ''' Pattern shared by every getter here: return the cached value after a full load, otherwise
    ''' reload and return whatever the field then holds, which can be Nothing or 0.
    ''' </summary>
    Public Shared Function GetUrlCentral() As String

        If JaPreencheuDados Then
            Return UrlCentral
        End If

        TryFillSharedInfo()
        Return UrlCentral
    End Function
    Public Shared Function GetApiKeyCentral() As String

        If JaPreencheuDados Then
            Return ApiKeyCentral
        End If

        TryFillSharedInfo()
        Return ApiKeyCentral
    End Function
    Public Shared Function GetCodMunicipio() As Integer

        If JaPreencheuDados Then
            Return CodMunicipio
        End If

        TryFillSharedInfo()
        Return CodMunicipio
    End Function

    Public Shared Function GetNomeMunicipio() As String
        If JaPreencheuDados Then
            Return NomeMunicipio
        End If

        TryFillSharedInfo()
        Return NomeMunicipio
    End Function
    Public Shared Function GetCodAgrupamento() As Integer

        If JaPreencheuDados Then
            Return CodAgrupamento
        End If

        TryFillSharedInfo()
        Return CodAgrupamento
    End Function

    Public Shared Function GetAnoLetivoCentral() As Integer
        If JaPreencheuDados Then
            Return AnoLetivoCentral
        End If

        TryFillSharedInfo()
        Return AnoLetivoCentral
    End Function

    ''' <summary>
    ''' Reloads even when JaPreencheuDados is already True, unlike the getters.
    ''' </summary>
    Public Shared Sub ForceRefresh()
        TryFillSharedInfo()
    End Sub

    Private Shared Sub TryFillSharedInfo()
        ' Cleared first, so a load that finds no endpoint leaves it False and the next getter call
        ' tries again.
        JaPreencheuDados = False
        Dim escolaService As New GLOBAL_.EscolaService()
        Dim escola = escolaService.Get_DadosEscola(1)

        ' With no endpoint nothing is assigned, so the fields keep whatever an earlier load
        ' stored.
        If Not String.IsNullOrEmpty(escola.EndpointCentralMatriculas) Then

            ' Trailing slashes are removed because most endpoint paths start with one; a base
            ' ending in a slash would otherwise give a double slash.
            UrlCentral = escola.EndpointCentralMatriculas.TrimEnd("/"c)
            ApiKeyCentral = escola.AppKey
            ' A non-numeric code makes TryParse store 0, and the load still counts as complete.
            Integer.TryParse(escola.CodigoMunicipio, CodMunicipio)
            Integer.TryParse(escola.CodigoEscola, CodAgrupamento)

            ' Filled before the flag is set; the municipality name comes from the Concelhos_Misi
            ' record matched on the parsed CodMunicipio.
            AnoLetivoCentral = GetAnoLetivo()
            NomeMunicipio = New DALMISI.Concelhos_Misi(DALMISI.Concelhos_Misi.Columns.IDWinga, CodMunicipio).Concelho
            JaPreencheuDados = True
        End If
    End Sub

    ''' <summary>
    ''' A numeric forcarAnoCentral app setting overrides the calendar year, e.g. "2023" returns 2023
    ''' whatever today's date is.
    ''' </summary>
    Private Shared Function GetAnoLetivo() As Integer
        Try
            Dim anoTeste = ConfigurationManager.AppSettings("forcarAnoCentral")
            If Not String.IsNullOrEmpty(anoTeste) AndAlso IsNumeric(anoTeste) Then
                ' The string converts to Integer inside the Try, so a numeric value too large for
                ' Integer throws, is caught and falls through to the current year.
                Return anoTeste
            End If
        Catch ex As Exception
            'Movemos a chamada original para fora
        End Try
        Return Now.Year
    End Function

    Public Shared Function AcceptAllCertifications(ByVal sender As Object, ByVal certification As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        ' Accepts a server certificate only when the SSL policy reports no errors; a name mismatch
        ' or a chain problem returns False.
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

    Public Shared Function CentralPermiteEdicao(anoCurricular As Integer) As Boolean
        ' Years below 1 are refused locally without any request, e.g. 0 returns False.
        If anoCurricular < 1 Then
            Return False
        End If
        Dim restRequest As New RestRequest(Method.GET)
        AddCentralHeaders(restRequest)
        restRequest.AddHeader("AnoLetivo", GetAnoLetivoCentral().ToString())
        restRequest.AddHeader("AnoCurricular", anoCurricular.ToString())

        Return ComunicaComCentral(restRequest, EndPointsCMHelper.Candidaturas_EdicaoCandidaturas)
    End Function
    Public Shared Function CentralPermiteEnvio(anoCurricular As Integer) As Boolean

        If anoCurricular < 1 Then
            Return False
        End If
        Dim restRequest As New RestRequest(Method.GET)
        AddCentralHeaders(restRequest)
        restRequest.AddHeader("AnoLetivo", GetAnoLetivoCentral().ToString())
        restRequest.AddHeader("AnoCurricular", anoCurricular.ToString())

        Return ComunicaComCentral(restRequest, EndPointsCMHelper.Candidaturas_EnvioDeCandidaturas)
    End Function

    Public Shared Function ComunicaComCentral(restRequest As RestRequest, urlEndPoint As String) As Boolean
        If CentralNaoConfigurada() Then
            Return False
        End If

        Dim restClient As New RestClient(GetUrlCentral() & urlEndPoint)
        Dim response As IRestResponse = restClient.Execute(restRequest)
        ' Only 400 and 404 count as a refusal; any other status, server errors included, returns
        ' True, while an unconfigured central already returned False before any request.
        If response.StatusCode = Net.HttpStatusCode.BadRequest OrElse response.StatusCode = Net.HttpStatusCode.NotFound Then
            Return False
        End If
        Return True
    End Function

    Public Shared Function DTAlunosDoNivel(ByVal idAno As Integer) As DataTable
        Dim DT As New DataTable
        ' Levels 14 to 16 take the level and the one below it, e.g. 15 matches nivel 15 and 14,
        ' with no pass filter; the left join adds no selected columns.
        If idAno.IsIn({14, 15, 16}) Then
            Dim queryStr As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, DALENSINOBASICO.Turma.Columns.Fk_Ano, DALENSINOBASICO.Turma.Columns.Designacao, DALENSINOBASICO.Turma.Columns.Fk_Escola).From(DALENSINOBASICO.Turma.Schema).InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).BuildSqlStatement() & " left join " & _
                                    DALENSINOBASICO.Tables.AvaliacaoMatriculaTurma & " on " & DALENSINOBASICO.Turma.Pk_TurmaColumn.QualifiedName & " = " & DALENSINOBASICO.AvaliacaoMatriculaTurma.Fk_TurmaColumn.QualifiedName & " and " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & DALENSINOBASICO.AvaliacaoMatriculaTurma.Fk_MatriculaColumn.QualifiedName
            ' Every branch excludes situation 3 and reads classes from the year before the central
            ' one, e.g. a central year of 2024 selects AnoLectivo 2023.
            queryStr &= " Where " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " <> 3  And " & DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " in (" & idAno & ", " & (idAno - 1) & ") And " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = " & (SharedFunctions.GetAnoLetivoCentral() - 1)
            DT = SQL.Q(SQL.Base.InovarSisoDal, queryStr)
        ElseIf idAno = 5 Then
            Dim sqlSel As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, DALENSINOBASICO.Turma.Columns.Fk_Ano, DALENSINOBASICO.Turma.Columns.Designacao, DALENSINOBASICO.Turma.Columns.Fk_Escola).From(DALENSINOBASICO.Turma.Schema).InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).BuildSqlStatement()
            Dim queryStr As String = sqlSel & " Where " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " <> 3  And " & DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " < " & idAno & " And " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = " & (SharedFunctions.GetAnoLetivoCentral() - 1)
            DT = SQL.Q(SQL.Base.InovarSisoDal, queryStr)
            queryStr = sqlSel & " Where " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " <> 3  And " & DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " = " & idAno & " And " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = " & (SharedFunctions.GetAnoLetivoCentral() - 1) & " AND UPPER(" & DALENSINOBASICO.Matricula.Columns.TransitaExtenso & ") NOT IN ('TRANSITA', 'APROVADO', 'CONCLUIU')"
            ' The table has no primary key, so Merge appends the second result after the first.
            DT.Merge(SQL.Q(SQL.Base.InovarSisoDal, queryStr))
        ElseIf {1, 2, 3, 4}.Contains(idAno) Then
            Dim sqlSel As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, DALENSINOBASICO.Turma.Columns.Fk_Ano, DALENSINOBASICO.Turma.Columns.Designacao, DALENSINOBASICO.Turma.Columns.Fk_Escola).From(DALENSINOBASICO.Turma.Schema).InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).BuildSqlStatement()

            '1º / 2º/ 3º / 4º = 1º ao 4º 
            Dim queryStr As String = sqlSel & " Where " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " not in (3, 2)  And " & DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " IN (1, 2, 3, 4)  And " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = " & (SharedFunctions.GetAnoLetivoCentral() - 1)
            DT = SQL.Q(SQL.Base.InovarSisoDal, queryStr)
        Else
            Dim sqlSel As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, DALENSINOBASICO.Turma.Columns.Fk_Ano, DALENSINOBASICO.Turma.Columns.Designacao, DALENSINOBASICO.Turma.Columns.Fk_Escola).From(DALENSINOBASICO.Turma.Schema).InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).BuildSqlStatement()
            ' ano anterior
            Dim queryStr As String = sqlSel & " Where " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " <> 3  And " & DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " = " & idAno - 1 & " And " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = " & (SharedFunctions.GetAnoLetivoCentral() - 1) & " AND UPPER(" & DALENSINOBASICO.Matricula.Columns.TransitaExtenso & ") IN ('TRANSITA', 'APROVADO', 'CONCLUIU')"
            DT = SQL.Q(SQL.Base.InovarSisoDal, queryStr)
            ' + alunos que já estão no ano
            queryStr = sqlSel & " Where " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " <> 3  And " & DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " = " & idAno & " And " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = " & (SharedFunctions.GetAnoLetivoCentral() - 1) & " AND UPPER(" & DALENSINOBASICO.Matricula.Columns.TransitaExtenso & ") NOT IN ('TRANSITA', 'APROVADO', 'CONCLUIU')"
            DT.Merge(SQL.Q(SQL.Base.InovarSisoDal, queryStr))
        End If
        Return DT
    End Function
End Class
