' Builds the lists, codes and application records that a school group sends to a municipal central
' applications server, and talks to that server over REST. Lookup helpers read agrupamentos,
' public schools and private schools from the MISI tables and put them into one list shape for
' pickers, while fixed tables map curricular years, courses and optional subjects. The renewal
' path reads last year's enrolments with DevolveMatriculasBasico or DevolveMatriculasSecundario,
' turns each row into a CandidaturaCab in TrataAlunosParaRenovacoes, and builds its preference
' line in CriaEscolaParaAlunoInterno. The remaining methods post applications, attachments and
' updates to the central server, and most of them first check that the central URL is configured.
Imports InovarDal
Imports InovarDal.DALMISI
Imports InovarDal.DALENSINOBASICO
Imports InovarSisoDal.CentralCandidaturas
Imports InovarServices.GLOBAL_.MISI
Imports InovarServices.MatriculaQuestionarios
Imports SubSonic
Imports InovarServices.EnsinoBasico
Imports System.Text.RegularExpressions
Imports ServiceStack.Text
Imports RestSharp
Imports InovarSisoDal.CentralCandidaturas.MunicipioSISOService
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Model
Imports InovarMais.Core.Web
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports TaskBar
Imports InovarServices.InovarMobile
Imports InovarAlunos.Commons.MatriculasExtra


''' <summary>
''' Every member is Shared and the class holds no fields, so callers need no instance; each method
''' runs its own queries or creates its own RestClient.
''' </summary>
Public Class CentralCandidaturasService


    ''' <summary>
    ''' Resolves a MISI code to a display name by trying three tables in turn: agrupamentos, then
    ''' public schools, then private schools. The first table that holds the code wins, so a code
    ''' present in two tables yields the agrupamento or public-school name. A code found nowhere
    ''' gives an empty string, not Nothing.
    ''' </summary>
    Public Shared Function DaNomeAgrupamentoOuEscola(cod As Integer) As String

        ' The SubSonic constructor that takes a column and a value loads the matching row; IsNew
        ' stays True when no row matched, and that is what each check below tests.
        Dim agr = New Agrupamentos_Misi(Agrupamentos_Misi.Columns.Cod_Agrupamento, cod)

        ' Se for nulo
        If agr.IsNew Then
            Dim escl = New Escolas_Misi(Escolas_Misi.Columns.Cod_Escola, cod)
            ' Se for nulo
            If escl.IsNew Then
                Dim esclPriv = New EscolasPrivado_Misi(EscolasPrivado_Misi.Columns.Codigo, cod)

                ' Se for nulo
                If esclPriv.IsNew Then
                    Return ""

                Else
                    Return esclPriv.Designacao


                End If

            Else
                Return escl.Nome
            End If


        Else
            Return agr.Nome_Agrupamento

        End If

    End Function

    ''' <summary>
    ''' Wraps DaAgrupamentos with a leading sentinel entry for an unknown previous agrupamento. The
    ''' sentinel is added before the sorted list and is not sorted again, so it stays first,
    ''' followed by the blank code-0 entry of DaAgrupamentos and then the alphabetical rest.
    ''' </summary>
    Public Shared Function DaAgrupamentosConcelho(codConcelho As Integer) As List(Of InovarDal.DALMISI.Agrupamentos_Misi)
        Dim result = New List(Of Agrupamentos_Misi)

        ' Adiciona agrupamento default
        Dim agr As New Agrupamentos_Misi
        ' 999999 is the code DaEscolaAgrupamento recognises to offer the matching unknown-school
        ' entry, and the Concelho text repeats it. Pk_AgrupamentoMISI -1 is the same marker
        ' DaAgrupamentos gives to private schools.
        agr.Cod_Agrupamento = 999999
        agr.Nome_Agrupamento = "<Agrupamento anterior desconhecido>"
        agr.Concelho = "999999"
        agr.Pk_AgrupamentoMISI = -1

        result.Add(agr)

        result.AddRange(DaAgrupamentos(codConcelho))

        Return result
    End Function


    ''' <summary>
    ''' Merges three sources for one municipality into a single Agrupamentos_Misi list: real
    ''' agrupamentos whose Concelho equals the code, public schools with no agrupamento whose
    ''' freguesia code starts with the municipality code, and private schools whose own code starts
    ''' with it. Schools are wrapped as pseudo-agrupamentos with Cod_Agrupamento set to the school
    ''' code, which is why DaEscolaAgrupamento and RetornaProveniencia also try the chosen id as a
    ''' school code. A blank entry with code 0 is included.
    ''' </summary>
    Public Shared Function DaAgrupamentos(codConcelho As Integer) As List(Of InovarDal.DALMISI.Agrupamentos_Misi)

        Dim result = New List(Of InovarDal.DALMISI.Agrupamentos_Misi)


        Dim agr As New Agrupamentos_Misi
        agr.Cod_Agrupamento = 0
        agr.Nome_Agrupamento = ""
        agr.Concelho = codConcelho.ToString
        result.Add(agr)

        ' escolas simples
        result.AddRange(New InovarDal.DALMISI.Agrupamentos_MisiCollection() _
                   .Where(Agrupamentos_Misi.Columns.Concelho, codConcelho) _
                   .Load.ToList())

        ' Escolas não agrupadas
        Dim qEscolas = SQL.Q(BdItem.MISI, InovarDal.DALENSINOBASICO.DB.Select() _
                                     .From(Escolas_Misi.Schema) _
                                     .BuildSqlStatement() _
                               & "WHERE SubString(" & Escolas_Misi.Columns.Freguesia & ", 0,5)=@codConcelho  AND " & Escolas_Misi.Columns.Agrup_Id & " is NULL ",
                                     SQL.Parameter("codConcelho", codConcelho))

        ' The query above matches when T-SQL SUBSTRING(Freguesia, 0, 5) equals the municipality.
        ' Starting at position 0 with length 5 yields the first four characters, the same
        ' four-character prefix that RetornaProveniencia and RetornaMunicipioDaEscola read with
        ' Substring(0, 4). The municipality code is bound as a parameter, not concatenated into
        ' the text.
        For Each rw As DataRow In qEscolas.Rows
            Dim aux As New Agrupamentos_Misi
            ' Each ungrouped public school becomes a pseudo-agrupamento whose Cod_Agrupamento is
            ' the school code. Pk_AgrupamentoMISI is left at its default, unlike the private
            ' schools below, which get -1.
            aux.Cod_Agrupamento = DataRows.Try(rw, Escolas_Misi.Columns.Cod_Escola, 0)
            aux.Nome_Agrupamento = DataRows.Try(Of String)(rw, Escolas_Misi.Columns.Nome, "")
            aux.Concelho = codConcelho.ToString
            result.Add(aux)
        Next

        ' Escolas Privadas
        Dim qEscolasPrivadas = SQL.Q(BdItem.MISI, InovarDal.DALENSINOBASICO.DB.Select() _
                                     .From(EscolasPrivado_Misi.Schema) _
                                     .BuildSqlStatement() _
                              & "WHERE SubString(" & EscolasPrivado_Misi.Columns.Codigo & ", 0,5)=@codConcelho ",
                                    SQL.Parameter("codConcelho", codConcelho))
        ' Private schools are matched on the leading characters of their own code, because their
        ' query filters SUBSTRING(Codigo, 0, 5) rather than a freguesia column. A
        ' Pk_AgrupamentoMISI of -1 sets them apart from the public entries.
        For Each rw As DataRow In qEscolasPrivadas.Rows
            Dim aux As New Agrupamentos_Misi
            aux.Cod_Agrupamento = DataRows.Try(rw, EscolasPrivado_Misi.Columns.Codigo, 0)
            aux.Nome_Agrupamento = DataRows.Try(Of String)(rw, EscolasPrivado_Misi.Columns.Designacao, "")
            aux.Concelho = codConcelho.ToString
            aux.Pk_AgrupamentoMISI = -1
            result.Add(aux)
        Next


        ' Sorting runs after all three sources are merged, so agrupamentos, public schools and
        ' private schools interleave alphabetically. The code-0 placeholder, with its empty name,
        ' sorts first.
        Return result.OrderBy(Function(x) x.Nome_Agrupamento).ToList

    End Function

    ''' <summary>
    ''' Mirror of DaAgrupamentos for every source outside the municipality, using NotEquals and
    ''' &lt;&gt; on the same prefixes. It adds no blank or sentinel entry. Each wrapped school's
    ''' Concelho holds the requested municipality code, not the school's own code.
    ''' </summary>
    Public Shared Function DaAgrupamentosForaDoConcelho(codConcelho As Integer) As List(Of InovarDal.DALMISI.Agrupamentos_Misi)

        Dim result = New List(Of InovarDal.DALMISI.Agrupamentos_Misi)


        ' escolas simples
        result.AddRange(New InovarDal.DALMISI.Agrupamentos_MisiCollection() _
                   .Where(Agrupamentos_Misi.Columns.Concelho, SubSonic.Comparison.NotEquals, codConcelho) _
                   .Load.ToList())


        ' Escolas não agrupadas
        Dim qEscolas = SQL.Q(BdItem.MISI, InovarDal.DALENSINOBASICO.DB.Select() _
                                               .From(Escolas_Misi.Schema) _
                                               .BuildSqlStatement() _
                                         & "WHERE SubString(" & Escolas_Misi.Columns.Freguesia & ", 0,5) <> @codConcelho  AND " & Escolas_Misi.Columns.Agrup_Id & " is NULL ",
                                               SQL.Parameter("codConcelho", codConcelho))

        ' As in DaAgrupamentos, an ungrouped public school is listed under its own school code so
        ' that DaEscolaAgrupamento can find it again by Cod_Escola.
        For Each rw As DataRow In qEscolas.Rows
            Dim aux As New Agrupamentos_Misi
            aux.Cod_Agrupamento = DataRows.Try(rw, Escolas_Misi.Columns.Cod_Escola, 0)
            aux.Nome_Agrupamento = DataRows.Try(Of String)(rw, Escolas_Misi.Columns.Nome, "")
            aux.Concelho = codConcelho.ToString
            result.Add(aux)
        Next


        ' Escolas Privadas
        Dim qEscolasPrivadas = SQL.Q(BdItem.MISI, InovarDal.DALENSINOBASICO.DB.Select() _
                                                      .From(EscolasPrivado_Misi.Schema) _
                                                      .BuildSqlStatement() _
                                             & "WHERE SubString(" & EscolasPrivado_Misi.Columns.Codigo & ", 0,5) <> @codConcelho ",
                                                      SQL.Parameter("codConcelho", codConcelho))
        ' Private schools outside the municipality get the same -1 marker as those inside it.
        For Each rw As DataRow In qEscolasPrivadas.Rows
            Dim aux As New Agrupamentos_Misi
            aux.Cod_Agrupamento = DataRows.Try(rw, EscolasPrivado_Misi.Columns.Codigo, 0)
            aux.Nome_Agrupamento = DataRows.Try(Of String)(rw, EscolasPrivado_Misi.Columns.Designacao, "")
            aux.Concelho = codConcelho.ToString
            aux.Pk_AgrupamentoMISI = -1
            result.Add(aux)
        Next


        ' Names decide the order across all three sources, as in DaAgrupamentos.
        Return result.OrderBy(Function(x) x.Nome_Agrupamento).ToList
    End Function

    ''' <summary>
    ''' Builds a school picker for a list of MISI codes: a placeholder with code 0, every public
    ''' school whose Cod_Escola is in the list, and every private school whose Codigo is in it.
    ''' Private schools are copied into Escolas_Misi objects with both Cod_Escola and Agrup_Id set
    ''' to their own code, so each one acts as its own agrupamento in the returned list.
    ''' </summary>
    Public Shared Function DaEscolas(lCodEscolas As List(Of Integer)) As List(Of InovarDal.DALMISI.Escolas_Misi)
        Dim result = New List(Of InovarDal.DALMISI.Escolas_Misi)

        ' Adiciona escola default
        Dim escl As New Escolas_Misi
        escl.Cod_Escola = 0
        escl.Agrup_Id = 0
        escl.Nome = "<Escolas do agrupamento>"
        result.Add(escl)

        result.AddRange(New InovarDal.DALMISI.Escolas_MisiCollection() _
           .Where(Escolas_Misi.Columns.Cod_Escola, SubSonic.Comparison.In, lCodEscolas) _
           .Load.ToList())

        Dim escolasPrivadas As List(Of InovarDal.DALMISI.EscolasPrivado_Misi) = New EscolasPrivado_MisiCollection _
            () _
            .Where(EscolasPrivado_Misi.Columns.Codigo, SubSonic.Comparison.In, lCodEscolas) _
            .Load _
            .ToList()

        For Each escola As InovarDal.DALMISI.EscolasPrivado_Misi In escolasPrivadas

            Dim aux = New InovarDal.DALMISI.Escolas_Misi
            aux.Cod_Escola = escola.Codigo
            aux.Agrup_Id = escola.Codigo
            aux.Nome = escola.Designacao
            result.Add(aux)
        Next


        ' The sort covers the whole merged list, so the placeholder's position depends on how its
        ' text compares with the school names.
        Return result.OrderBy(Function(x) x.Nome).ToList
    End Function

    ''' <summary>
    ''' Lists the schools a pupil can pick once an id from DaAgrupamentos is chosen. Because that
    ''' list mixes real agrupamentos with ungrouped public schools and private schools, the id is
    ''' tried three ways: schools whose Agrup_Id equals it, the public school whose own code equals
    ''' it, and the private school whose code equals it. A blank entry with code 0 and an empty name
    ''' comes first.
    ''' </summary>
    Public Shared Function DaEscolaAgrupamento(AgrupamentoID As Integer) As List(Of InovarDal.DALMISI.Escolas_Misi)

        Dim result = New List(Of InovarDal.DALMISI.Escolas_Misi)

        ' Adiciona escola default
        Dim escl As New Escolas_Misi
        escl.Cod_Escola = 0
        escl.Agrup_Id = 0
        escl.Nome = ""
        result.Add(escl)

        ' 999999 is the sentinel that DaAgrupamentosConcelho puts first; choosing it adds an
        ' unknown-school entry that carries the same code in both fields.
        If AgrupamentoID = 999999 Then
            Dim e As Escolas_Misi
            e = New InovarDal.DALMISI.Escolas_Misi()

            e.Cod_Escola = 999999
            e.Agrup_Id = 999999
            e.Nome = "<Escola anterior desconhecida>"
            result.Add(e)

        End If

        result.AddRange(New InovarDal.DALMISI.Escolas_MisiCollection() _
           .Where(Escolas_Misi.Columns.Agrup_Id, AgrupamentoID) _
           .Load.ToList())


        ' Covers a school that DaAgrupamentos listed as its own pseudo-agrupamento, where
        ' Cod_Agrupamento is the school's Cod_Escola.
        result.AddRange(New InovarDal.DALMISI.Escolas_MisiCollection() _
           .Where(Escolas_Misi.Columns.Cod_Escola, AgrupamentoID) _
           .Load.ToList())


        Dim escolasPrivadas As List(Of InovarDal.DALMISI.EscolasPrivado_Misi) = New EscolasPrivado_MisiCollection _
            () _
            .Where(EscolasPrivado_Misi.Columns.Codigo, AgrupamentoID) _
            .Load _
            .ToList()

        ' Private schools get Agrup_Id equal to their own code, as in DaEscolas.
        For Each escola As InovarDal.DALMISI.EscolasPrivado_Misi In escolasPrivadas

            Dim aux = New InovarDal.DALMISI.Escolas_Misi
            aux.Cod_Escola = escola.Codigo
            aux.Agrup_Id = escola.Codigo
            aux.Nome = escola.Designacao
            result.Add(aux)
        Next

        ' The blank placeholder has an empty Nome and so sorts first. The unknown-school entry,
        ' when present, is ordered by its text among the rest.
        Return result.OrderBy(Function(x) x.Nome).ToList
    End Function

    ''' <summary>
    ''' Merges duplicate application records for each pupil in one school year. For each pupil the
    ''' lowest Id is kept, and the highest Id is merged into it and then deleted. Only one pair is
    ''' handled per pupil per call: with ids 10, 12 and 15, record 10 receives the lines of 15,
    ''' record 15 is deleted and record 12 is left untouched.
    ''' </summary>
    Private Shared Sub RemoveCandidaturasDuplicadas(anoletivo As Integer)
        Dim lCodAlunos As List(Of Integer) = GetAlunosComCandidaturasEmDuplicado(anoletivo)
        For Each codAluno As Integer In lCodAlunos
            Dim lCandidaturas As List(Of InovarSisoDal.CentralCandidaturas.Candidatura) = GetRegistosAlunos(anoletivo, codAluno)
            If lCandidaturas.Count > 1 Then

                Dim lIds As List(Of Integer) = lCandidaturas.Select(Function(x) x.Id).ToList()
                Dim id2Del As Integer = lIds.Max()
                Dim id2Manter As Integer = lIds.Min()

                ' Muda as linhas da candidatura a eliminar para a candidatura a manter
                Dim cand2Manter As Candidatura = lCandidaturas.FirstOrDefault(Function(x) x.Id = id2Manter)
                Dim cand2Del As Candidatura = lCandidaturas.FirstOrDefault(Function(x) x.Id = id2Del)

                ' Clear followed by AddRange replaces the lines rather than appending to them, so
                ' the kept record ends up with exactly the lines of the newer record and loses its
                ' own.
                cand2Manter.Linhas.Clear()
                cand2Manter.Linhas.AddRange(cand2Del.Linhas)

                ' guarda a candidatura a manter e apaga a a eliminar
                MunicipioSISOService.Save(cand2Manter)
                MunicipioSISOService.Delete(cand2Del)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Turns a table of last year's enrolments into renewal applications for the next year, one
    ''' tuple per kept row: a ready flag, an observation text and the CandidaturaCab. It loads
    ''' identity data, guardian rows, questionnaire data and active secondary qualifications for all
    ''' pupils at once, then fills each application in a single pass and hands the school, course
    ''' and year to CriaEscolaParaAlunoInterno for its preference line. Rows whose school is not in
    ''' escolasAgrupamento, and level-5 rows for pupils still under six, produce no tuple.
    ''' </summary>
    Private Shared Function TrataAlunosParaRenovacoes(qMatAlunos As DataTable,
                                                      Repetente As Boolean,
                                                      anoLetivo As Integer,
                                                      codAgrupamento As Integer,
                                                      codAno As Integer,
                                                      escolasAgrupamento As Dictionary(Of Integer, Escolas_Misi)) _
        As List(Of Tuple(Of Boolean, String, InovarSisoDal.CentralCandidaturas.CandidaturaCab))

        ' Level 2 is handled as 1 from here on. CriaEscolaParaAlunoInterno folds it into
        ' pre-school anyway, and the missing-averbamento check below skips level 1.
        If codAno = 2 Then
            codAno = 1
        End If

        ' One loader instance serves every postal-code lookup in the loop, for pupils and
        ' guardians alike.
        Dim loader As New InovarServices.GLOBAL_.MISI.CodigoPostalService.CachedLoader
        Dim result As New List(Of Tuple(Of Boolean, String, InovarSisoDal.CentralCandidaturas.CandidaturaCab))

        ' An empty enrolment table returns an empty list before any of the batch queries run.
        If qMatAlunos.Rows.Count = 0 Then
            Return result
        End If


        ' Adding -1 keeps the IN list below from ever being empty.
        Dim lCodAlunos = qMatAlunos.Distinct(Matricula.Columns.Fk_Aluno)
        lCodAlunos.Add(-1)
        ' Nascimento is converted in SQL with style 120, which gives text in the form yyyy-mm-dd
        ' hh:mi:ss that the loop reads back as a DateTime. The loop reads every column by name, so
        ' aliases such as Nascimento must match the names used there.
        Dim qAlunos = InovarDal.DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno,
                                                   DALIDENT.IdentAluno.Columns.Nome,
                                                   DALIDENT.IdentAluno.Columns.Residencia,
                                                   DALIDENT.IdentAluno.Columns.Id_Codigo_Postal,
                                                   "Convert(varchar," & DALIDENT.IdentAluno.Columns.Nascimento & ", 120) Nascimento",
                                                   DALIDENT.IdentAluno.Columns.Id_TipoDocIdent,
                                                   DALIDENT.IdentAluno.Columns.OutroDocIdent & " BI",
                                                   DALIDENT.IdentAluno.Columns.NFiscal & " NIF",
                                                   DALIDENT.IdentAluno.Columns.NumeroProcesso,
                                                   DALIDENT.IdentAluno.Columns.OutroDocIdent,
                                                   DALIDENT.IdentAluno.Columns.Id_TipoDocIdent) _
                      .From(DALIDENT.IdentAluno.Schema) _
                      .Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(lCodAlunos) _
                      .ExecuteDataSet().Tables(0)


        ' obter os dados dos encarregados de educação dos alunos
        Dim dadosFamiliaresAlunos As Dictionary(Of Integer, MatriculaDadosEncEdu) =
       MatriculasDadosExtra_Service.GetRegistoDadosEE(lCodAlunos, anoLetivo)

        ' Only active qualification records are kept. For levels 14 to 16, the first active record
        ' of a pupil overrides the course taken from the enrolment.
        Dim lHabilitacoesAlunos As List(Of DALIDENT.HabilitacoesSecundario) = New DALIDENT.HabilitacoesSecundarioCollection() _
                    .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno, SubSonic.Comparison.In, lCodAlunos) _
                    .Load().GetList()
        lHabilitacoesAlunos.RemoveAll(Function(x) (Not x.Activo))


        ' Guardian rows are loaded once for every guardian referenced by the enrolments, again
        ' padded with -1, and each row is later matched by primary key with DataTable.Select.
        Dim lCodEE = qMatAlunos.Distinct(Matricula.Columns.Fk_EncarregadoEducacao)
        lCodEE.Add(-1)
        Dim qEE = InovarDal.DALIDENT.DB.Select(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao,
                                               DALIDENT.EncarregadoEducacao.Columns.Nome & " NomeEE",
                                               DALIDENT.EncarregadoEducacao.Columns.Residencia & " MoradaEER",
                                               DALIDENT.EncarregadoEducacao.Columns.Fk_CodigoPostal & " CodPostalEER") _
                    .From(DALIDENT.EncarregadoEducacao.Schema) _
                    .Where(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(lCodEE) _
                    .ExecuteDataSet().Tables(0)

        If qMatAlunos.Rows.Count > 0 Then
            Dim dr As DataRow

            ' Construir datas para renovações de Secundario

            Dim qRenovSecundario = New DataTable

            ' The 10th-year renewal records are loaded only for levels 14 and 15, and they are
            ' read only under the same condition further down. For other levels qRenovSecundario
            ' stays an empty table, so the two conditions must stay in step.
            If codAno.IsIn(14, 15) Then

                Dim lCodMatricula = qMatAlunos.Distinct(Matricula.Columns.Pk_Matricula)
                lCodMatricula.Add(-1)
                qRenovSecundario = InovarDal.DALENSINOBASICO.DB.Select(DALENSINOBASICO.RenovacaoMatricula10ano.Columns.Fk_Matricula,
                                                                       DALENSINOBASICO.Curso.Columns.Codigo_Interno) _
                                    .From(DALENSINOBASICO.RenovacaoMatricula10ano.Schema) _
                                    .InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.RenovacaoMatricula10ano.Id_CursoColumn) _
                                    .Where(DALENSINOBASICO.RenovacaoMatricula10ano.Columns.Fk_Matricula).In(lCodMatricula) _
                                    .ExecuteDataSet().Tables(0)
            End If

            ' Each row is one enrolment. fk_aluno links it to the pupil's identity row, and
            ' Fk_EncarregadoEducacao links it to the guardian row.
            For Each dr In qMatAlunos.Rows
                Dim fk_Aluno As Integer = DataRows.Try(dr, "fk_aluno", 0)
                ' Select filters the preloaded identity table in memory, so no extra query runs
                ' per pupil. The first matching row supplies the birth date for the age check
                ' below.
                Dim lDadosIdent = qAlunos.Select("Pk_IdentAluno=" & fk_Aluno)

                Dim nasc = DataRows.Try(Of DateTime)(lDadosIdent(0), "Nascimento", DateTime.Now)
                Dim idAnoCurricular As Integer = DataRows.Try(dr, "Fk_Nivel", 0)

                ' Level-5 pupils (1.º Ano) who would still be under six on 15 September after the
                ' enrolment year are skipped and get no tuple. With anoLetivo Y the reference date
                ' is 15 September of Y+1, the same date CriaEscolaParaAlunoInterno reaches later
                ' through AnoLetivo - 1.
                If Not (codAno = 5 And IdadeEm15DeSetembro(nasc, anoLetivo) < 6) Then


                    Dim idEscola As Integer = DataRows.Try(dr, "PKESCOLA", 0)
                    ' RetornaEscolasMisiDoAgrupamento leaves out portal schools whose MISI code
                    ' resolves to nothing; their pupils get no application.
                    If Not escolasAgrupamento.ContainsKey(idEscola) Then Continue For
                    Dim escolaMisi As Escolas_Misi = escolasAgrupamento(idEscola)

                    Dim novaCandidatura = New CandidaturaCab

                    ' The sending agrupamento and the previous-year agrupamento are both
                    ' codAgrupamento, since these renewals come from pupils enrolled in this
                    ' group.
                    novaCandidatura.CodigoAgrupamentoMISIEnvio = codAgrupamento
                    novaCandidatura.ImportadaDoPortal = False
                    ' NeeReduzTurma is True only when ReduzTurma equals 1; any other value counts
                    ' as False.
                    novaCandidatura.NeeCei = DataRows.Try(Of Boolean)(dr, "CEI", False)
                    novaCandidatura.NeeReduzTurma = DataRows.Try(dr, "ReduzTurma", 0) = 1
                    ' The application is for the year after the enrolment being renewed.
                    ' CriaEscolaParaAlunoInterno receives this +1 value and subtracts 1 again for
                    ' its age checks.
                    novaCandidatura.AnoLetivo = anoLetivo + 1
                    ' The previous school is the MISI school mapped from the portal school of the
                    ' enrolment's class, through the dictionary built by
                    ' RetornaEscolasMisiDoAgrupamento.
                    novaCandidatura.CodigoEscolaAnoAnterior = escolaMisi.Cod_Escola
                    novaCandidatura.CodigoAgrupamentoAnoAnterior = codAgrupamento
                    ' IdExterno is the pupil key; the retry logic in EnviaCandidaturasV2 deals
                    ' with duplicate applications that share this value.
                    novaCandidatura.IdExterno = DataRows.Try(dr, "fk_aluno", 0)

                    ' Maps Id_TipoDocIdent to the three-character prefix of the identification
                    ' number sent to the central server; the trailing space separates the prefix
                    ' from the number.
                    Dim dic As New Dictionary(Of Integer, String)
                    dic(0) = "OU " 'OUTRO,
                    dic(1) = "BI "  ' BI,
                    dic(2) = "CP " ' CARTAO_CIDADAO,
                    dic(3) = "PA " 'PASSAPORTE,
                    dic(4) = "AR " 'TITULO_RESIDENCIA,
                    dic(5) = "CC " 'CARTAO_CIDADAO

                    If lDadosIdent.Count > 0 Then
                        Dim tpDoc As Integer = DataRows.Try(lDadosIdent(0), DALIDENT.IdentAluno.Columns.Id_TipoDocIdent, 0)
                        Dim docId As String = DataRows.Try(lDadosIdent(0), DALIDENT.IdentAluno.Columns.OutroDocIdent)

                        ' For types 1 and 5, the stored number loses its spaces and is cut to
                        ' eight characters before the prefix is added. For example, type 5 with
                        ' '12345678 9ZZ1' gives 'CC 12345678'. Any other type keeps the stored
                        ' text as it is after its prefix.
                        If tpDoc.IsIn(1, 5) Then
                            docId = dic.Try(tpDoc) & Left(docId.Replace(" ", ""), 8)

                        Else
                            docId = dic.Try(tpDoc) & docId

                        End If


                        ' Pupil identity fields are filled only when an identity row exists;
                        ' otherwise the application keeps its defaults for name, address, birth
                        ' date and document.
                        novaCandidatura.NomeAluno = DataRows.Try(Of String)(lDadosIdent(0), "Nome", "")
                        novaCandidatura.MoaradaAluno = DataRows.Try(Of String)(lDadosIdent(0), "Residencia", "")

                        ' The postal code is rebuilt as four digits, a dash and three digits from
                        ' the loader's record, and the locality comes from the same record.
                        Dim cp = loader.GetCodigoPostal(DataRows.Try(lDadosIdent(0), "Id_Codigo_Postal", 0))
                        novaCandidatura.CodigoPostalAluno = cp.Codigo4Dig & "-" & cp.Codigo3Dig
                        novaCandidatura.LocalidadeAluno = cp.Localidade
                        novaCandidatura.DataNascimento = DataRows.Try(Of DateTime)(lDadosIdent(0), "Nascimento", Date.Now)
                        novaCandidatura.Processo = DataRows.Try(lDadosIdent(0), "NumeroProcesso", 0)

                        novaCandidatura.NumeroDeIdentificacao = docId
                    End If

                    ' Procurar os dados do EE

                    Dim lEE = qEE.Select("Pk_EncarregadoEducacao=" & DataRows.Try(dr, "Fk_EncarregadoEducacao", 0))

                    ' Guardian name and residence are first taken from the guardian table. The
                    ' questionnaire data below replaces the residence address, postal code and
                    ' locality when it has non-blank values.
                    If (lEE.Count > 0) Then
                        novaCandidatura.NomeEncEduc = DataRows.Try(Of String)(lEE(0), "nomeEE", "")
                        novaCandidatura.MoaradaResidenciaEncEduc = DataRows.Try(Of String)(lEE(0), "MoradaEER", "")

                        Dim cp2 = loader.GetCodigoPostal(DataRows.Try(lEE(0), "CodPostalEER", 0))
                        novaCandidatura.CodigoPostalResidenciaEncEduc = cp2.Codigo4Dig & "-" & cp2.Codigo3Dig
                        novaCandidatura.LocalidadeResidenciaEncEduc = cp2.Localidade


                    End If

                    ' Questionnaire data is keyed by pupil id, and it is the only source of the
                    ' guardian's work address and work postal code.
                    Dim dadosEE As InovarServices.MatriculaQuestionarios.MatriculaDadosEncEdu = dadosFamiliaresAlunos.Try(
                        fk_Aluno)
                    If dadosEE IsNot Nothing Then
                        ' DaCodigoPostal pulls a NNNN-NNN code out of free text, and the locality
                        ' is whatever text remains once that code is removed. For '1234-567
                        ' Localidade' the code is 1234-567 and the locality is Localidade. For
                        ' '1234 Localidade' the code becomes 1234-000, which does not occur in the
                        ' text, so the locality keeps the whole input.
                        Dim aux As String = DaCodigoPostal(dadosEE.CodPostalTrabalho)
                        If Not String.IsNullOrWhiteSpace(aux) Then
                            novaCandidatura.CodigoPostalTrabalhoEncEduc = aux
                        End If

                        If Not String.IsNullOrWhiteSpace(aux) Then
                            novaCandidatura.LocalidadeTrabalhoEncEduc = dadosEE.CodPostalTrabalho.Replace(aux, "").Trim()
                        End If

                        If Not String.IsNullOrWhiteSpace(dadosEE.MoradaTrabalho) Then
                            novaCandidatura.MoaradaTrabalhoEncEduc = dadosEE.MoradaTrabalho
                        End If

                        ' Residence values follow the same rule as the work values, and they
                        ' replace those copied from the guardian table only when a code was found.
                        aux = DaCodigoPostal(dadosEE.CodPostal)
                        If Not String.IsNullOrWhiteSpace(aux) Then
                            novaCandidatura.CodigoPostalResidenciaEncEduc = aux
                        End If

                        If Not String.IsNullOrWhiteSpace(aux) Then
                            novaCandidatura.LocalidadeResidenciaEncEduc = dadosEE.CodPostal.Replace(aux, "").Trim()
                        End If

                        ' A non-blank questionnaire address replaces the guardian-table address
                        ' whether or not a postal code was found.
                        If Not String.IsNullOrWhiteSpace(dadosEE.Morada) Then
                            novaCandidatura.MoaradaResidenciaEncEduc = dadosEE.Morada
                        End If

                    End If


                    ' Averb is the alias both enrolment queries give to the outcome text:
                    ' TransitaExtenso for basic education, and the secondary evaluation
                    ' description for secondary.
                    Dim pKMatricula = DataRows.Try(dr, "PK_Matricula", 0)
                    Dim averbamento = DataRows.Try(dr, "Averb")

                    ' CodAnoAnterior keeps the enrolment's level, while the line built below
                    ' carries the level being applied for.
                    novaCandidatura.CodAnoAnterior = idAnoCurricular

                    ' Any outcome other than the three passing ones, including an empty
                    ' averbamento, marks the pupil as repeating. This decides promotion in
                    ' CriaEscolaParaAlunoInterno.
                    novaCandidatura.Repetente = (Not averbamento.IsIn("Progride", "Aprovado", "Transita"))
                    ' Removes any line at preference 1 before the line from
                    ' CriaEscolaParaAlunoInterno is added, so the application has one
                    ' first-preference line.
                    novaCandidatura.LinhasCandidatura.RemoveAll(Function(l) l.OrdemPreferencia = 1)


                    ' The course code is chosen in up to three steps, and later steps win: first
                    ' the enrolment's Codigo_Interno, then for levels 14 to 16 the pupil's first
                    ' active qualification record, then for levels 14 and 15 the course on this
                    ' enrolment's 10th-year renewal record.
                    Dim idCurso As Integer = DataRows.Try(dr, "Codigo_Interno", 0)
                    If codAno.IsIn(14, 15, 16) Then

                        If lHabilitacoesAlunos.Any(Function(x) x.Fk_Aluno = fk_Aluno) Then
                            idCurso = lHabilitacoesAlunos.FirstOrDefault(Function(x) x.Fk_Aluno = fk_Aluno).CodigoInternoCurso

                        End If

                    End If

                    If codAno.IsIn(14, 15) Then

                        Dim lLinhas = qRenovSecundario.Select(RenovacaoMatricula10ano.Columns.Fk_Matricula & "=" & pKMatricula)
                        If (lLinhas.Length > 0) Then
                            ' Integer.TryParse sets idCurso to 0 when the text is not a number,
                            ' which overwrites any earlier choice.
                            Integer.TryParse(lLinhas(0)(Curso.Columns.Codigo_Interno).ToString, idCurso)
                        End If

                    End If


                    ' Passes the next school year (AnoLetivo already holds +1) and the derived
                    ' Repetente value; the returned line is added as preference 1.
                    Dim nl = CriaEscolaParaAlunoInterno(codAno, novaCandidatura.Repetente, escolaMisi, codAgrupamento, pKMatricula, novaCandidatura.DataNascimento, novaCandidatura.AnoLetivo, idCurso)

                    novaCandidatura.LinhasCandidatura.Add(nl)

                    ' Every level except pre-school needs an averbamento. Without one, the tuple
                    ' is flagged as not ready and given an explanatory observation, but it is
                    ' still returned with its application.
                    Dim apt As Boolean = True
                    Dim obs As String = ""
                    If (codAno <> 1) Then
                        If String.IsNullOrEmpty(averbamento) Then
                            apt = False
                            obs = "Aluno sem averbamento na matricula"
                        End If
                    End If


                    result.Add(Tuple.Create(apt, obs, novaCandidatura))
                End If
            Next


        End If

        Return result

    End Function

    ''' <summary>
    ''' Maps each portal school key (Pk_EscolaAgrupamento) to its MISI school record. The stored
    ''' MISI code is first looked up as a school. When no school has that code and the code is
    ''' positive, the code is treated as an agrupamento and its seat school (Sede = 'S') is used.
    ''' Portal schools that resolve to neither are left out, and TrataAlunosParaRenovacoes relies on
    ''' that to skip their pupils.
    ''' </summary>
    Public Shared Function RetornaEscolasMisiDoAgrupamento() As Dictionary(Of Integer, Escolas_Misi)
        Dim result As New Dictionary(Of Integer, Escolas_Misi)
        Dim qEscolasAgrupamento = InovarDal.DALIDENT.DB.Select(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento,
                                                               DALIDENT.EscolasAgrupamento.Columns.CodigoEscolaMISI) _
                                  .From(DALIDENT.EscolasAgrupamento.Schema) _
                                  .ExecuteDataSet().Tables(0)

        ' Determina as Escolas

        Dim lCodEscolasPortal = qEscolasAgrupamento.Distinct(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento)

        ' The MISI codes are read as strings and de-duplicated, so a single IN query loads every
        ' school that matches directly.
        Dim lCodEscolasMisi As IEnumerable(Of String) = qEscolasAgrupamento.AsEnumerable().[Select](Function(escola) _
                                                                                                   escola _
                                                                                                       .Field _
                                                                                                       (Of String) _
                                                                                                       (DALIDENT.EscolasAgrupamento _
                                                                                                            .Columns _
                                                                                                            .CodigoEscolaMISI _
                                                                                                       )).Distinct()

        Dim lEscolasMisi As List(Of Escolas_Misi) = InovarDal.DALMISI.DB.Select() _
                                                    .From(Escolas_Misi.Schema) _
                                                    .Where(Escolas_Misi.Columns.Cod_Escola).In(lCodEscolasMisi) _
                                                    .ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()

        ' DataTable.Select finds the row for this portal key, and that row's MISI code decides the
        ' mapping.
        For Each codEscolaagrupApoio As Integer In lCodEscolasPortal
            Dim lr As DataRow()

            lr = qEscolasAgrupamento.Select(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento & "=" &
                                                codEscolaagrupApoio)
            Dim escolaMisi As Escolas_Misi = Nothing
            If lr.Length > 0 Then

                Dim codEscolaMisi = DataRows.Try(lr(0), DALIDENT.EscolasAgrupamento.Columns.CodigoEscolaMISI, 0)
                escolaMisi = lEscolasMisi.Find(Function(x) x.Cod_Escola = codEscolaMisi)
                If (escolaMisi Is Nothing) Then
                    If codEscolaMisi > 0 Then


                        ' Both a Nothing result and a result without a positive Pk_EscolaMISI
                        ' count as no seat school found.
                        Dim e = InovarDal.DALMISI.DB.Select() _
                                .From(Escolas_Misi.Schema) _
                                .Where(Escolas_Misi.Columns.Agrup_Id).IsEqualTo(codEscolaMisi) _
                                .And(Escolas_Misi.Columns.Sede).IsEqualTo("S") _
                                .ExecuteSingle(Of Escolas_Misi)()

                        If e IsNot Nothing AndAlso e.Pk_EscolaMISI > 0 Then
                            escolaMisi = e

                        End If
                    End If
                End If

                If escolaMisi IsNot Nothing Then
                    result.Add(codEscolaagrupApoio, escolaMisi)

                End If

            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Ordered list of curricular-year ids and labels, with 0 as a placeholder. Ids 2 to 4 are
    ''' absent: pre-school is the single id 1, and ids 5 to 16 run through the twelve school years,
    ''' so adding 1 to an id gives the next year. For example, 8 (4.º Ano) + 1 = 9 (5.º Ano). A
    ''' lookup of 17 finds nothing, which is how promotion stops at 12.º Ano.
    ''' </summary>
    Public Shared Function AnosCurriculares() As List(Of Tuple(Of Integer, String))

        Return New List(Of Tuple(Of Integer, String)) From
            {Tuple.Create(Of Integer, String)(0, "<Ano curricular>"),
            Tuple.Create(Of Integer, String)(1, "Ensino Pré-Escolar"),
             Tuple.Create(Of Integer, String)(5, "1.º Ano, Ensino Básico"),
             Tuple.Create(Of Integer, String)(6, "2.º Ano, Ensino Básico"),
             Tuple.Create(Of Integer, String)(7, "3.º Ano, Ensino Básico"),
             Tuple.Create(Of Integer, String)(8, "4.º Ano, Ensino Básico"),
             Tuple.Create(Of Integer, String)(9, "5.º Ano, Ensino Básico"),
             Tuple.Create(Of Integer, String)(10, "6.º Ano, Ensino Básico"),
             Tuple.Create(Of Integer, String)(11, "7.º Ano, Ensino Básico"),
             Tuple.Create(Of Integer, String)(12, "8.º Ano, Ensino Básico"),
             Tuple.Create(Of Integer, String)(13, "9.º Ano, Ensino Básico"),
             Tuple.Create(Of Integer, String)(14, "10.º Ano, Ensino Secundário"),
             Tuple.Create(Of Integer, String)(15, "11.º Ano, Ensino Secundário"),
             Tuple.Create(Of Integer, String)(16, "12.º Ano, Ensino Secundário")
             }
    End Function


    ''' <summary>
    ''' Origin categories keyed by code. DaCodigoProveniencia finds a code by comparing its label
    ''' with the text returned by RetornaProveniencia, so these labels and the strings returned
    ''' there must match character for character. RetornaProveniencia only returns the labels for
    ''' codes 2 to 6.
    ''' </summary>
    Public Shared Function Proveniencia() As List(Of Tuple(Of Integer, String))

        Return New List(Of Tuple(Of Integer, String)) From
            {Tuple.Create(Of Integer, String)(0, "Proveniência desconhecida"),
             Tuple.Create(Of Integer, String)(1, "Fora do concelho"),
             Tuple.Create(Of Integer, String)(2, "Escola privada do concelho"),
             Tuple.Create(Of Integer, String)(3, "Escola pública do concelho"),
             Tuple.Create(Of Integer, String)(4, "Escola pública fora do concelho"),
             Tuple.Create(Of Integer, String)(5, "Escola privada fora do concelho"),
             Tuple.Create(Of Integer, String)(6, "Sem proveniência")
             }
    End Function

    ''' <summary>
    ''' Converts the text classification into its numeric code. First throws
    ''' InvalidOperationException when the label is not in the list.
    ''' </summary>
    Public Shared Function DaCodigoProveniencia(codigoMunicipio As Integer, codigoEscola As Integer) As Integer

        Dim prov = RetornaProveniencia(codigoMunicipio, codigoEscola)

        Return Proveniencia.Where(Function(p) p.Item2 = prov).First.Item1
    End Function

    ''' <summary>
    ''' Course codes and names used for application lines. Codes 278 to 281 share names with 635 to
    ''' 638, and 340 to 347 share names with 639 to 646. Codes above 5000 are the Técnico-type
    ''' courses that CursosPorAno and DaOpcoes pick out by that threshold.
    ''' CriaEscolaParaAlunoInterno reads the first entry for a code after ConverteCodigoInternoCurso
    ''' has folded alternative codes onto these keys.
    ''' </summary>
    Public Shared Function Cursos() As List(Of Tuple(Of Integer, String))

        Return New List(Of Tuple(Of Integer, String)) From
            {
             Tuple.Create(Of Integer, String)(480, "Ensino Pré-Escolar"),
             Tuple.Create(Of Integer, String)(521, "1.º Ciclo do Ensino Básico"),
             Tuple.Create(Of Integer, String)(276, "2.º Ciclo do Ensino Básico"),
             Tuple.Create(Of Integer, String)(277, "3.º Ciclo do Ensino Básico"),
             Tuple.Create(Of Integer, String)(278, "Ensino Secundário, Ciências e Tecnologias"),
             Tuple.Create(Of Integer, String)(279, "Ensino Secundário, Ciências Socioeconómicas"),
             Tuple.Create(Of Integer, String)(280, "Ensino Secundário, Línguas e Humanidades"),
             Tuple.Create(Of Integer, String)(281, "Ensino Secundário, Artes Visuais"),
             Tuple.Create(Of Integer, String)(635, "Ensino Secundário, Ciências e Tecnologias"),
            Tuple.Create(Of Integer, String)(636, "Ensino Secundário, Ciências Socioeconómicas"),
            Tuple.Create(Of Integer, String)(637, "Ensino Secundário, Línguas e Humanidades"),
            Tuple.Create(Of Integer, String)(638, "Ensino Secundário, Artes Visuais"),
             Tuple.Create(Of Integer, String)(340, "Curso de Design de Comunicação"),
            Tuple.Create(Of Integer, String)(341, "Curso de Design de Produto"),
            Tuple.Create(Of Integer, String)(342, "Curso de Produção Artistica"),
            Tuple.Create(Of Integer, String)(343, "Curso de Comunicação Audio-Visual"),
            Tuple.Create(Of Integer, String)(344, "Curso Secundário de Dança"),
            Tuple.Create(Of Integer, String)(345, "Curso Secundário de Música"),
            Tuple.Create(Of Integer, String)(346, "Curso Secundário de Canto"),
            Tuple.Create(Of Integer, String)(347, "Curso Secundário de Canto Gregoriano"),
            Tuple.Create(Of Integer, String)(639, "Curso de Design de Comunicação"),
            Tuple.Create(Of Integer, String)(640, "Curso de Design de Produto"),
            Tuple.Create(Of Integer, String)(641, "Curso de Produção Artistica"),
            Tuple.Create(Of Integer, String)(642, "Curso de Comunicação Audio-Visual"),
            Tuple.Create(Of Integer, String)(643, "Curso Secundário de Dança"),
            Tuple.Create(Of Integer, String)(644, "Curso Secundário de Música"),
            Tuple.Create(Of Integer, String)(645, "Curso Secundário de Canto"),
            Tuple.Create(Of Integer, String)(646, "Curso Secundário de Canto Gregoriano"),
             Tuple.Create(Of Integer, String)(5452, "Acompanhante de Turismo Equestre"),
             Tuple.Create(Of Integer, String)(5212, "Animador Sociocultural"),
             Tuple.Create(Of Integer, String)(5213, "Assistente de Arqueólogo"),
             Tuple.Create(Of Integer, String)(5215, "Assistente de Conservação e Restauro - Azulejo, Pedra, Pintura Mural, Metais e Madeiras"),
             Tuple.Create(Of Integer, String)(5214, "Assistente de Conservação e Restauro - Conservação do Património Cultural"),
             Tuple.Create(Of Integer, String)(5216, "Assistente de Conservação e Restauro - Conservação e Restauro de Pintura"),
             Tuple.Create(Of Integer, String)(5193, "Contramestre (Marinha Mercante)"),
             Tuple.Create(Of Integer, String)(5416, "Esteticista"),
             Tuple.Create(Of Integer, String)(5359, "Modelista de Vestuário"),
             Tuple.Create(Of Integer, String)(5333, "Técnico Auxiliar de Saúde"),
             Tuple.Create(Of Integer, String)(5418, "Técnico de Animação de Turismo"),
             Tuple.Create(Of Integer, String)(5341, "Técnico de Administração Naval"),
             Tuple.Create(Of Integer, String)(5160, "Técnico de Análise Laboratorial"),
             Tuple.Create(Of Integer, String)(5221, "Técnico de Animação 2D e 3D"),
             Tuple.Create(Of Integer, String)(5334, "Técnico de Apoio à Gestão Desportiva"),
             Tuple.Create(Of Integer, String)(5222, "Técnico de Apoio à Infância"),
             Tuple.Create(Of Integer, String)(5223, "Técnico de Apoio Psicossocial"),
             Tuple.Create(Of Integer, String)(5228, "Técnico de Artes Gráficas"),
             Tuple.Create(Of Integer, String)(5229, "Técnico de Audiovisuais"),
             Tuple.Create(Of Integer, String)(5233, "Técnico de Auxiliar Protésico - Auditiva"),
             Tuple.Create(Of Integer, String)(5232, "Técnico de Auxiliar Protésico - Orbitocraneal"),
             Tuple.Create(Of Integer, String)(5234, "Técnico de Auxiliar Protésico - Ortopédica"),
             Tuple.Create(Of Integer, String)(5230, "Técnico de Auxiliar Protésico - Prótese Dentária"),
             Tuple.Create(Of Integer, String)(5231, "Técnico de Auxiliar Protésico - Prótese Maxilo-Facial"),
             Tuple.Create(Of Integer, String)(5343, "Técnico de Banca e Seguros"),
             Tuple.Create(Of Integer, String)(5235, "Técnico de Biblioteca, Arquivo e Documentação"),
             Tuple.Create(Of Integer, String)(5338, "Técnico de Cantaria Artística"),
             Tuple.Create(Of Integer, String)(5237, "Técnico de Cartografia"),
             Tuple.Create(Of Integer, String)(5206, "Técnico de Cerâmica Artística"),
             Tuple.Create(Of Integer, String)(5337, "Técnico de Comércio"),
             Tuple.Create(Of Integer, String)(5238, "Técnico de Comunicação, Marketing, Relações Públicas e Publicidade"),
             Tuple.Create(Of Integer, String)(5330, "Técnico de Construção Civil / Desenho de Construção Civil"),
             Tuple.Create(Of Integer, String)(5178, "Técnico de Construção Civil / Organização e Preparação de Obra - Construção Civil"),
             Tuple.Create(Of Integer, String)(5180, "Técnico de Construção Civil / Organização e Preparação de Obra - Medições e Orçamentos"),
             Tuple.Create(Of Integer, String)(5179, "Técnico de Construção Civil / Organização e Preparação de Obra - Topografia"),
             Tuple.Create(Of Integer, String)(5176, "Técnico de Construção Civil / Técnico de Obra - Construção Tradicional Ecoambiental"),
             Tuple.Create(Of Integer, String)(5175, "Técnico de Construção Civil / Técnico de Obra - Edifícios"),
             Tuple.Create(Of Integer, String)(5177, "Técnico de Construção Civil / Técnico de Obra - Infra-estrutura Urbanas"),
             Tuple.Create(Of Integer, String)(5194, "Técnico de Construção Naval / Embarcações de Recreio"),
             Tuple.Create(Of Integer, String)(5346, "Técnico de Contabilidade"),
             Tuple.Create(Of Integer, String)(5239, "Técnico de Coordenação de Produção de Moda"),
             Tuple.Create(Of Integer, String)(5275, "Técnico de Desenho Digital 3D"),
             Tuple.Create(Of Integer, String)(5356, "Técnico de Desenho de Calçado e Marroquinaria"),
             Tuple.Create(Of Integer, String)(5196, "Técnico de Desenho de Construções Mecânicas - Modelação Gráfica de Moldes"),
             Tuple.Create(Of Integer, String)(5195, "Técnico de Desenho de Construções Mecânicas - Moldes"),
             Tuple.Create(Of Integer, String)(5419, "Técnico de Desenho Gráfico"),
             Tuple.Create(Of Integer, String)(5245, "Técnico de Design Gráfico"),
             Tuple.Create(Of Integer, String)(5408, "Técnico de Desporto"),
             Tuple.Create(Of Integer, String)(5186, "Técnico de Electrónica e Telecomunicações"),
             Tuple.Create(Of Integer, String)(5182, "Técnico de Electrónica, Áudio, Vídeo e TV"),
             Tuple.Create(Of Integer, String)(5183, "Técnico de Electrónica, Automação e Comando"),
             Tuple.Create(Of Integer, String)(5185, "Técnico de Electrónica, Automação e Instrumentação"),
             Tuple.Create(Of Integer, String)(5181, "Técnico de Electricidade Naval"),
             Tuple.Create(Of Integer, String)(5187, "Técnico de Electrotecnia"),
             Tuple.Create(Of Integer, String)(5352, "Técnico de Eletrónica, Automação e Computadores"),
             Tuple.Create(Of Integer, String)(5198, "Técnico de Energias Renováveis - Sistemas Eólicos"),
             Tuple.Create(Of Integer, String)(5197, "Técnico de Energias Renováveis - Sistemas Solares"),
             Tuple.Create(Of Integer, String)(5199, "Técnico de Energias Renováveis - Sistemas de Bioenergia"),
             Tuple.Create(Of Integer, String)(5247, "Técnico de Fotografia"),
             Tuple.Create(Of Integer, String)(5200, "Técnico de Frio e Climatização"),
             Tuple.Create(Of Integer, String)(5201, "Técnico de Gás"),
             Tuple.Create(Of Integer, String)(5156, "Técnico de Gestão Cinegética"),
             Tuple.Create(Of Integer, String)(5348, "Técnico de Gestão Desportiva"),
             Tuple.Create(Of Integer, String)(5340, "Técnico de Gestão Equina"),
             Tuple.Create(Of Integer, String)(5191, "Técnico de Gestão de Equipamentos Informáticos"),
             Tuple.Create(Of Integer, String)(5208, "Técnico de Gestão de Produção Têxtil e Vestuário"),
             Tuple.Create(Of Integer, String)(5204, "Técnico de Gestão do Ambiente"),
             Tuple.Create(Of Integer, String)(5192, "Técnico de Gestão e Programação de Sistemas Informáticos"),
             Tuple.Create(Of Integer, String)(5332, "Técnico de Gestão"),
             Tuple.Create(Of Integer, String)(5205, "Técnico de Higiene e Segurança do Trabalho"),
             Tuple.Create(Of Integer, String)(5345, "Técnico de Informática de Gestão"),
             Tuple.Create(Of Integer, String)(5188, "Técnico de Instalações Eléctricas"),
             Tuple.Create(Of Integer, String)(5151, "Técnico de Jardinagem e Espaços Verdes"),
             Tuple.Create(Of Integer, String)(5354, "Técnico de Joalharia/Cravador"),
             Tuple.Create(Of Integer, String)(5358, "Técnico de Logística"),
             Tuple.Create(Of Integer, String)(5252, "Técnico de Manutenção Industrial - Aeronaves"),
             Tuple.Create(Of Integer, String)(5249, "Técnico de Manutenção Industrial - Electromecânica"),
             Tuple.Create(Of Integer, String)(5251, "Técnico de Manutenção Industrial - Mecatrónica Automóvel"),
             Tuple.Create(Of Integer, String)(5250, "Técnico de Manutenção Industrial - Mecatrónica"),
             Tuple.Create(Of Integer, String)(5202, "Técnico de Manutenção Industrial / Electromecânica"),
             Tuple.Create(Of Integer, String)(5344, "Técnico de Marketing"),
             Tuple.Create(Of Integer, String)(5203, "Técnico de Mecânica Naval"),
             Tuple.Create(Of Integer, String)(5158, "Técnico de Mecânica/Manutenção Industrial"),
             Tuple.Create(Of Integer, String)(5409, "Técnico de Mecatrónica Automóvel"),
             Tuple.Create(Of Integer, String)(5189, "Técnico de Mecatrónica"),
             Tuple.Create(Of Integer, String)(5254, "Técnico de Multimédia"),
             Tuple.Create(Of Integer, String)(5355, "Técnico de Museografia e Gestão do Património"),
             Tuple.Create(Of Integer, String)(5326, "Técnico de Organização de Eventos"),
             Tuple.Create(Of Integer, String)(5347, "Técnico de Ótica Ocular"),
             Tuple.Create(Of Integer, String)(5257, "Técnico de Pedreiras"),
             Tuple.Create(Of Integer, String)(5325, "Técnico de Processamento e Controlo de Qualidade Alimentar"),
             Tuple.Create(Of Integer, String)(5152, "Técnico de Produção Agrária - Produção Animal"),
             Tuple.Create(Of Integer, String)(5161, "Técnico de Produção Agrária - Produção Vegetal"),
             Tuple.Create(Of Integer, String)(5162, "Técnico de Produção Agrária - Transformação"),
             Tuple.Create(Of Integer, String)(5259, "Técnico de Produção em Metalomecânica - Controle da Qualidade"),
             Tuple.Create(Of Integer, String)(5258, "Técnico de Produção em Metalomecânica - Programação e Maquinação"),
             Tuple.Create(Of Integer, String)(5331, "Técnico de Protecção Civil"),
             Tuple.Create(Of Integer, String)(5327, "Técnico de Química Industrial"),
             Tuple.Create(Of Integer, String)(5261, "Técnico de Qualidade / Calçado e Marroquinaria"),
             Tuple.Create(Of Integer, String)(5339, "Técnico de Recepção"),
             Tuple.Create(Of Integer, String)(5262, "Técnico de Recuperação do Património Edificado"),
             Tuple.Create(Of Integer, String)(5166, "Técnico de Recursos Florestais e Ambientais"),
             Tuple.Create(Of Integer, String)(5263, "Técnico de Restauração - Cozinha - Pastelaria"),
             Tuple.Create(Of Integer, String)(5264, "Técnico de Restauração - Restaurante - Bar"),
             Tuple.Create(Of Integer, String)(5342, "Técnico de Secretariado"),
             Tuple.Create(Of Integer, String)(5265, "Técnico de Segurança e Salvamento em Meio Aquático"),
             Tuple.Create(Of Integer, String)(5266, "Técnico de Serviços Jurídicos"),
             Tuple.Create(Of Integer, String)(5267, "Técnico de Sistemas de Informação Geográfica"),
             Tuple.Create(Of Integer, String)(5268, "Técnico de Som"),
             Tuple.Create(Of Integer, String)(5210, "Técnico de Termalismo"),
             Tuple.Create(Of Integer, String)(5209, "Técnico de Tinturaria, Estamparia e Acabamentos"),
             Tuple.Create(Of Integer, String)(5271, "Técnico de Transformação de Plásticos"),
             Tuple.Create(Of Integer, String)(5272, "Técnico de Transportes"),
             Tuple.Create(Of Integer, String)(5336, "Técnico de Turismo Ambiental e Rural"),
             Tuple.Create(Of Integer, String)(5269, "Técnico de Turismo"),
             Tuple.Create(Of Integer, String)(5273, "Técnico de Vídeo"),
             Tuple.Create(Of Integer, String)(5173, "Técnico de Vendas"),
             Tuple.Create(Of Integer, String)(5207, "Técnico de Vidro Artístico"),
             Tuple.Create(Of Integer, String)(5167, "Técnico de Viticultura e Enologia"),
             Tuple.Create(Of Integer, String)(5174, "Técnico de Vitrinismo"),
             Tuple.Create(Of Integer, String)(5274, "Topógrafo-Geómetra"),
             Tuple.Create(Of Integer, String)(5454, "Técnico de Refrigeração e Climatização"),
             Tuple.Create(Of Integer, String)(5414, "Técnico Administrativo"),
             Tuple.Create(Of Integer, String)(5445, "Técnico de Ação Educativa"),
             Tuple.Create(Of Integer, String)(5425, "Técnico de Informática - Instalação e Gestão de Redes"),
             Tuple.Create(Of Integer, String)(5386, "Técnico de Design de Moda"),
             Tuple.Create(Of Integer, String)(5406, "Técnico de Geriatria"),
             Tuple.Create(Of Integer, String)(5432, "Técnico de Informática - Sistemas"),
             Tuple.Create(Of Integer, String)(5435, "Programador de Informática")
             }
    End Function


    ''' <summary>
    ''' Returns every entry for one course code, which may be none; callers that index (0) need the
    ''' code to be present.
    ''' </summary>
    Public Shared Function CursosPorCodigo(codCurso As Integer) As List(Of Tuple(Of Integer, String))
        Return Cursos.Where(Function(x) x.Item1 = codCurso).ToList()
    End Function

    ''' <summary>
    ''' Maps a curricular-year id to its course entries by fixed code. Ids 1 and 2 give pre-school
    ''' (480), 5 to 8 the 1st cycle (521), 9 and 10 the 2nd cycle (276), 11 to 13 the 3rd cycle
    ''' (277), and 14 to 16 the secondary codes 278 to 281 plus every code above 5000, with 278
    ''' first. Ids 0, 3, 4 and anything above 16 give an empty list.
    ''' </summary>
    Public Shared Function CursosPorAno(anoCurricular As Integer) As List(Of Tuple(Of Integer, String))

        Dim lCursos = Cursos()
        ' se tiver código < 5000 filtro pelas opções....

        If anoCurricular.IsIn(1, 2) Then
            Return lCursos.Where(Function(t) t.Item1 = 480).ToList()
        ElseIf anoCurricular.IsIn(5, 6, 7, 8) Then
            Return lCursos.Where(Function(t) t.Item1 = 521).ToList()
        ElseIf anoCurricular.IsIn(9, 10) Then
            Return lCursos.Where(Function(t) t.Item1 = 276).ToList()
        ElseIf anoCurricular.IsIn(11, 12, 13) Then
            Return lCursos.Where(Function(t) t.Item1 = 277).ToList()
        ElseIf anoCurricular.IsIn(14, 15, 16) Then
            ' VB evaluates AndAlso before Or, so this reads as (278 to 281) Or (above 5000); codes
            ' 340 to 347 and 635 to 646 are therefore not offered here.
            Return lCursos.Where(Function(t) t.Item1 > 277 AndAlso t.Item1 < 282 Or t.Item1 > 5000).ToList()
        Else
            Return New List(Of Tuple(Of Integer, String))
        End If

    End Function

    ' Função que define as opções para alunos novos e secundário
    Private Shared Function InitOpcoesPorCursoAno() _
        As List(Of Tuple(Of Integer, Integer, String))
        ' Each tuple is (course code, curricular-year id, subject name), and DaOpcoes filters on
        ' the first two values. Besides Cursos keys, the table uses codes 367 and 275 for the 1st
        ' cycle, and 200 to 203, whose subjects mirror 278 to 281 respectively, the same pairs
        ' that ConverteCodigoInternoCurso folds together. The list is rebuilt on every call.
        Dim result As New List(Of Tuple(Of Integer, Integer, String))

        result.Add(Tuple.Create(521, 5, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(521, 6, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(521, 7, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(521, 8, "Educação Moral e Religiosa"))


        result.Add(Tuple.Create(367, 5, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(367, 6, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(367, 7, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(367, 8, "Educação Moral e Religiosa"))

        result.Add(Tuple.Create(275, 5, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(275, 6, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(275, 7, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(275, 8, "Educação Moral e Religiosa"))


        ' 2.º Ciclo
        result.Add(Tuple.Create(276, 9, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(276, 10, "Educação Moral e Religiosa"))


        ' 3.º Ciclo 

        result.Add(Tuple.Create(277, 11, "Francês"))
        ' Year 11 (7.º Ano) is the only basic-education year with foreign-language choices; years
        ' 12 and 13 offer only EMR.
        result.Add(Tuple.Create(277, 11, "Espanhol"))
        result.Add(Tuple.Create(277, 11, "Alemão"))
        result.Add(Tuple.Create(277, 11, "Mandarim"))

        result.Add(Tuple.Create(277, 11, "Educação Moral e Religiosa"))

        result.Add(Tuple.Create(277, 12, "Educação Moral e Religiosa"))

        result.Add(Tuple.Create(277, 13, "Educação Moral e Religiosa"))

        ' Secundário
        '---------------------------------------------------------------------------------------------------------------------
        result.Add(Tuple.Create(278, 14, "Biologia e Geologia"))
        ' For each secondary course, year 14 lists its specific subjects, year 15 only EMR, and
        ' year 16 a long list of options.
        result.Add(Tuple.Create(278, 14, "Física e Química A"))
        result.Add(Tuple.Create(278, 14, "Geometria Descritiva A"))
        result.Add(Tuple.Create(278, 14, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(278, 15, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(278, 16, "Biologia"))
        result.Add(Tuple.Create(278, 16, "Física"))
        result.Add(Tuple.Create(278, 16, "Geologia"))
        result.Add(Tuple.Create(278, 16, "Química"))
        result.Add(Tuple.Create(278, 16, "Antropologia"))
        result.Add(Tuple.Create(278, 16, "Aplicações Informáticas B"))
        result.Add(Tuple.Create(278, 16, "Ciência Política"))
        result.Add(Tuple.Create(278, 16, "Clássicos da Literatura"))
        result.Add(Tuple.Create(278, 16, "Direito"))
        result.Add(Tuple.Create(278, 16, "Economia C"))
        result.Add(Tuple.Create(278, 16, "Filosofia A"))
        result.Add(Tuple.Create(278, 16, "Geografia C"))
        result.Add(Tuple.Create(278, 16, "Grego"))
        result.Add(Tuple.Create(278, 16, "Inglês"))
        result.Add(Tuple.Create(278, 16, "Francês"))
        result.Add(Tuple.Create(278, 16, "Espanhol"))
        result.Add(Tuple.Create(278, 16, "Mandarim"))
        result.Add(Tuple.Create(278, 16, "Alemão"))
        result.Add(Tuple.Create(278, 16, "Psicologia B"))
        result.Add(Tuple.Create(278, 16, "Educação Moral e Religiosa"))

        result.Add(Tuple.Create(200, 14, "Biologia e Geologia"))
        result.Add(Tuple.Create(200, 14, "Física e Química A"))
        result.Add(Tuple.Create(200, 14, "Geometria Descritiva A"))
        result.Add(Tuple.Create(200, 14, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(200, 15, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(200, 16, "Biologia"))
        result.Add(Tuple.Create(200, 16, "Física"))
        result.Add(Tuple.Create(200, 16, "Geologia"))
        result.Add(Tuple.Create(200, 16, "Química"))
        result.Add(Tuple.Create(200, 16, "Antropologia"))
        result.Add(Tuple.Create(200, 16, "Aplicações Informáticas B"))
        result.Add(Tuple.Create(200, 16, "Ciência Política"))
        result.Add(Tuple.Create(200, 16, "Clássicos da Literatura"))
        result.Add(Tuple.Create(200, 16, "Direito"))
        result.Add(Tuple.Create(200, 16, "Economia C"))
        result.Add(Tuple.Create(200, 16, "Filosofia A"))
        result.Add(Tuple.Create(200, 16, "Geografia C"))
        result.Add(Tuple.Create(200, 16, "Grego"))
        result.Add(Tuple.Create(200, 16, "Inglês"))
        result.Add(Tuple.Create(200, 16, "Francês"))
        result.Add(Tuple.Create(200, 16, "Espanhol"))
        result.Add(Tuple.Create(200, 16, "Alemão"))
        result.Add(Tuple.Create(200, 16, "Mandarim"))
        result.Add(Tuple.Create(200, 16, "Psicologia B"))
        result.Add(Tuple.Create(200, 16, "Educação Moral e Religiosa"))

        'Novos - nomes dos cursos agora diferentes...
        result.Add(Tuple.Create(200, 14, "Biologia e Geologia"))
        result.Add(Tuple.Create(200, 14, "Física e Química A"))
        result.Add(Tuple.Create(200, 14, "Geometria Descritiva A"))
        result.Add(Tuple.Create(200, 14, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(200, 15, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(200, 16, "Biologia"))
        result.Add(Tuple.Create(200, 16, "Física"))
        result.Add(Tuple.Create(200, 16, "Geologia"))
        result.Add(Tuple.Create(200, 16, "Química"))
        result.Add(Tuple.Create(200, 16, "Antropologia"))
        result.Add(Tuple.Create(200, 16, "Aplicações Informáticas B"))
        result.Add(Tuple.Create(200, 16, "Ciência Política"))
        result.Add(Tuple.Create(200, 16, "Clássicos da Literatura"))
        result.Add(Tuple.Create(200, 16, "Direito"))
        result.Add(Tuple.Create(200, 16, "Economia C"))
        result.Add(Tuple.Create(200, 16, "Filosofia A"))
        result.Add(Tuple.Create(200, 16, "Geografia C"))
        result.Add(Tuple.Create(200, 16, "Grego"))
        result.Add(Tuple.Create(200, 16, "Inglês"))
        result.Add(Tuple.Create(200, 16, "Francês"))
        result.Add(Tuple.Create(200, 16, "Espanhol"))
        result.Add(Tuple.Create(200, 16, "Alemão"))
        result.Add(Tuple.Create(200, 16, "Mandarim"))
        result.Add(Tuple.Create(200, 16, "Psicologia B"))
        result.Add(Tuple.Create(200, 16, "Educação Moral e Religiosa"))


        '---------------------------------------------------------------------------------------------------------------------
        result.Add(Tuple.Create(279, 14, "Economia A"))
        result.Add(Tuple.Create(279, 14, "Geografia A"))
        result.Add(Tuple.Create(279, 14, "História B"))
        result.Add(Tuple.Create(279, 14, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(279, 15, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(279, 16, "Economia C"))
        result.Add(Tuple.Create(279, 16, "Geografia C"))
        result.Add(Tuple.Create(279, 16, "Sociologia"))
        result.Add(Tuple.Create(279, 16, "Química"))
        result.Add(Tuple.Create(279, 16, "Antropologia"))
        result.Add(Tuple.Create(279, 16, "Aplicações Informáticas B"))
        result.Add(Tuple.Create(279, 16, "Ciência Política"))
        result.Add(Tuple.Create(279, 16, "Clássicos da Literatura"))
        result.Add(Tuple.Create(279, 16, "Direito"))
        result.Add(Tuple.Create(279, 16, "Filosofia A"))
        result.Add(Tuple.Create(279, 16, "Grego"))
        result.Add(Tuple.Create(279, 16, "Inglês"))
        result.Add(Tuple.Create(279, 16, "Francês"))
        result.Add(Tuple.Create(279, 16, "Espanhol"))
        result.Add(Tuple.Create(279, 16, "Alemão"))
        result.Add(Tuple.Create(279, 16, "Mandarim"))
        result.Add(Tuple.Create(279, 16, "Psicologia B"))
        result.Add(Tuple.Create(279, 16, "Educação Moral e Religiosa"))

        ' Novos
        '---------------------------------------------------------------------------------------------------------------------
        result.Add(Tuple.Create(201, 14, "Economia A"))
        result.Add(Tuple.Create(201, 14, "Geografia A"))
        result.Add(Tuple.Create(201, 14, "História B"))
        result.Add(Tuple.Create(201, 14, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(201, 15, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(201, 16, "Economia C"))
        result.Add(Tuple.Create(201, 16, "Geografia C"))
        result.Add(Tuple.Create(201, 16, "Sociologia"))
        result.Add(Tuple.Create(201, 16, "Química"))
        result.Add(Tuple.Create(201, 16, "Antropologia"))
        result.Add(Tuple.Create(201, 16, "Aplicações Informáticas B"))
        result.Add(Tuple.Create(201, 16, "Ciência Política"))
        result.Add(Tuple.Create(201, 16, "Clássicos da Literatura"))
        result.Add(Tuple.Create(201, 16, "Direito"))
        result.Add(Tuple.Create(201, 16, "Filosofia A"))
        result.Add(Tuple.Create(201, 16, "Grego"))
        result.Add(Tuple.Create(201, 16, "Inglês"))
        result.Add(Tuple.Create(201, 16, "Francês"))
        result.Add(Tuple.Create(201, 16, "Espanhol"))
        result.Add(Tuple.Create(201, 16, "Alemão"))
        result.Add(Tuple.Create(201, 16, "Mandarim"))
        result.Add(Tuple.Create(201, 16, "Psicologia B"))
        result.Add(Tuple.Create(201, 16, "Educação Moral e Religiosa"))


        '--------------------------------------------------------------------------------------------------------------------------
        result.Add(Tuple.Create(280, 14, "Geografia A"))
        result.Add(Tuple.Create(280, 14, "Latim A"))
        result.Add(Tuple.Create(280, 14, "Inglês"))
        result.Add(Tuple.Create(280, 14, "Francês"))
        result.Add(Tuple.Create(280, 14, "Espanhol"))
        result.Add(Tuple.Create(280, 14, "Alemão"))
        result.Add(Tuple.Create(280, 14, "Mandarim"))
        result.Add(Tuple.Create(280, 14, "Literatura Portuguesa"))
        result.Add(Tuple.Create(280, 14, "Matemática Aplicada às Ciências Sociais"))
        result.Add(Tuple.Create(280, 14, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(280, 15, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(280, 16, "Filosofia A"))
        result.Add(Tuple.Create(280, 16, "Geografia C"))
        result.Add(Tuple.Create(280, 16, "Latim B"))
        result.Add(Tuple.Create(280, 16, "Inglês"))
        result.Add(Tuple.Create(280, 16, "Francês"))
        result.Add(Tuple.Create(280, 16, "Espanhol"))
        result.Add(Tuple.Create(280, 16, "Alemão"))
        result.Add(Tuple.Create(280, 16, "Mandarim"))
        result.Add(Tuple.Create(280, 16, "Literatura de Língua Portuguesa"))
        result.Add(Tuple.Create(280, 16, "Psicologia B"))
        result.Add(Tuple.Create(280, 16, "Sociologia"))
        result.Add(Tuple.Create(280, 16, "Antropologia"))
        result.Add(Tuple.Create(280, 16, "Aplicações Informáticas B"))
        result.Add(Tuple.Create(280, 16, "Ciência Política"))
        result.Add(Tuple.Create(280, 16, "Clássicos da Literatura"))
        result.Add(Tuple.Create(280, 16, "Direito"))
        result.Add(Tuple.Create(280, 16, "Economia C"))
        result.Add(Tuple.Create(280, 16, "Grego"))
        result.Add(Tuple.Create(280, 16, "Educação Moral e Religiosa"))


        ' Novo

        result.Add(Tuple.Create(202, 14, "Geografia A"))
        result.Add(Tuple.Create(202, 14, "Latim A"))
        result.Add(Tuple.Create(202, 14, "Inglês"))
        result.Add(Tuple.Create(202, 14, "Francês"))
        result.Add(Tuple.Create(202, 14, "Espanhol"))
        result.Add(Tuple.Create(202, 14, "Alemão"))
        result.Add(Tuple.Create(202, 14, "Mandarim"))
        result.Add(Tuple.Create(202, 14, "Literatura Portuguesa"))
        result.Add(Tuple.Create(202, 14, "Matemática Aplicada às Ciências Sociais"))
        result.Add(Tuple.Create(202, 14, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(202, 15, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(202, 16, "Filosofia A"))
        result.Add(Tuple.Create(202, 16, "Geografia C"))
        result.Add(Tuple.Create(202, 16, "Latim B"))
        result.Add(Tuple.Create(202, 16, "Inglês"))
        result.Add(Tuple.Create(202, 16, "Francês"))
        result.Add(Tuple.Create(202, 16, "Espanhol"))
        result.Add(Tuple.Create(202, 16, "Alemão"))
        result.Add(Tuple.Create(202, 16, "Mandarim"))
        result.Add(Tuple.Create(202, 16, "Literatura de Língua Portuguesa"))
        result.Add(Tuple.Create(202, 16, "Psicologia B"))
        result.Add(Tuple.Create(202, 16, "Sociologia"))
        result.Add(Tuple.Create(202, 16, "Antropologia"))
        result.Add(Tuple.Create(202, 16, "Aplicações Informáticas B"))
        result.Add(Tuple.Create(202, 16, "Ciência Política"))
        result.Add(Tuple.Create(202, 16, "Clássicos da Literatura"))
        result.Add(Tuple.Create(202, 16, "Direito"))
        result.Add(Tuple.Create(202, 16, "Economia C"))
        result.Add(Tuple.Create(202, 16, "Grego"))
        result.Add(Tuple.Create(202, 16, "Educação Moral e Religiosa"))

        '------------------------------------------------------
        result.Add(Tuple.Create(281, 14, "Geometria Descritiva A"))
        result.Add(Tuple.Create(281, 14, "Matemática B"))
        result.Add(Tuple.Create(281, 14, "História da Cultura e das Artes"))
        result.Add(Tuple.Create(281, 14, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(281, 15, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(281, 16, "Oficina de Artes"))
        result.Add(Tuple.Create(281, 16, "Oficina de Multimédia B"))
        result.Add(Tuple.Create(281, 16, "Materiais e Tecnologias"))
        result.Add(Tuple.Create(281, 16, "Antropologia"))
        result.Add(Tuple.Create(281, 16, "Aplicações Informáticas B"))
        result.Add(Tuple.Create(281, 16, "Ciência Política"))
        result.Add(Tuple.Create(281, 16, "Clássicos da Literatura"))
        result.Add(Tuple.Create(281, 16, "Direito"))
        result.Add(Tuple.Create(281, 16, "Economia C"))
        result.Add(Tuple.Create(281, 16, "Filosofia A"))
        result.Add(Tuple.Create(281, 16, "Geografia C"))
        result.Add(Tuple.Create(281, 16, "Grego"))
        result.Add(Tuple.Create(281, 16, "Inglês"))
        result.Add(Tuple.Create(281, 16, "Francês"))
        result.Add(Tuple.Create(281, 16, "Espanhol"))
        result.Add(Tuple.Create(281, 16, "Alemão"))
        result.Add(Tuple.Create(281, 16, "Mandarim"))
        result.Add(Tuple.Create(281, 16, "Psicologia B"))
        result.Add(Tuple.Create(281, 16, "Educação Moral e Religiosa"))
        '-----------------------------------------------------------------------------------------------
        ' Novo
        result.Add(Tuple.Create(203, 14, "Geometria Descritiva A"))
        result.Add(Tuple.Create(203, 14, "Matemática B"))
        result.Add(Tuple.Create(203, 14, "História da Cultura e das Artes"))
        result.Add(Tuple.Create(203, 14, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(203, 15, "Educação Moral e Religiosa"))
        result.Add(Tuple.Create(203, 16, "Oficina de Artes"))
        result.Add(Tuple.Create(203, 16, "Oficina de Multimédia B"))
        result.Add(Tuple.Create(203, 16, "Materiais e Tecnologias"))
        result.Add(Tuple.Create(203, 16, "Antropologia"))
        result.Add(Tuple.Create(203, 16, "Aplicações Informáticas B"))
        result.Add(Tuple.Create(203, 16, "Ciência Política"))
        result.Add(Tuple.Create(203, 16, "Clássicos da Literatura"))
        result.Add(Tuple.Create(203, 16, "Direito"))
        result.Add(Tuple.Create(203, 16, "Economia C"))
        result.Add(Tuple.Create(203, 16, "Filosofia A"))
        result.Add(Tuple.Create(203, 16, "Geografia C"))
        result.Add(Tuple.Create(203, 16, "Grego"))
        result.Add(Tuple.Create(203, 16, "Inglês"))
        result.Add(Tuple.Create(203, 16, "Francês"))
        result.Add(Tuple.Create(203, 16, "Espanhol"))
        result.Add(Tuple.Create(203, 16, "Alemão"))
        result.Add(Tuple.Create(203, 16, "Mandarim"))
        result.Add(Tuple.Create(203, 16, "Psicologia B"))
        result.Add(Tuple.Create(203, 16, "Educação Moral e Religiosa"))


        '-----------------------------------------------------------------------------------------------
        ' Cursos artísticos

        For Each anoCurricular As Integer In {14, 15, 16}

            ' Artistic courses in both code ranges get only EMR as an option in each secondary
            ' year: 16 codes times 3 years adds 48 tuples.
            For Each curso As Integer In
                New Integer() {340, 341, 342, 343, 344, 345, 346, 347, 639, 640, 641, 642, 643, 644, 645, 646}
                result.Add(Tuple.Create(curso, anoCurricular, "Educação Moral e Religiosa"))
            Next

        Next


        Return result

    End Function


    ''' <summary>
    ''' Returns the optional subjects for a course and year. Codes above 5000 in secondary years
    ''' always get English and French, built on the fly. Every other pair filters the fixed table,
    ''' so an unlisted pair returns an empty list. For example, DaOpcoes(11, 277) gives Francês,
    ''' Espanhol, Alemão, Mandarim and EMR.
    ''' </summary>
    Public Shared Function DaOpcoes(
        codAno As Integer, codCurso As Integer) As List(Of Tuple(Of Integer, Integer, String))

        If codCurso > 5000 And codAno.IsIn(14, 15, 16) Then
            Return New List(Of Tuple(Of Integer, Integer, String)) From
           {
           Tuple.Create(codCurso, codAno, "Inglês"),
           Tuple.Create(codCurso, codAno, "Francês")}
        Else
            Return InitOpcoesPorCursoAno().
             Where(Function(t) t.Item1 = codCurso AndAlso t.Item2 = codAno).ToList
        End If

    End Function

    ''' <summary>
    ''' Age on 15 September of the year after anoLetivo; with anoLetivo Y the reference date is 15
    ''' September of Y+1. UtilService.CalculaIdade does the age arithmetic.
    ''' </summary>
    Public Shared Function IdadeEm15DeSetembro(dataNascimento As Date, anoLetivo As Integer) As Integer
        Dim dref As Date = New Date(anoLetivo + 1, 9, 15)

        Return (New InovarServices.GLOBAL_.UtilService()).CalculaIdade(dataNascimento, dref)

    End Function

    ''' <summary>
    ''' Same as IdadeEm15DeSetembro but measured on 31 December of anoletivo+1.
    ''' </summary>
    Public Shared Function IdadeEm31DeDezembro(dataNascimento As Date, anoletivo As Integer) As Integer
        Dim dref As Date = New Date(anoletivo + 1, 12, 31)

        Return (New InovarServices.GLOBAL_.UtilService()).CalculaIdade(dataNascimento, dref)
    End Function

    ''' <summary>
    ''' Extracts a four-plus-three-digit postal code from free text. The first NNNN-NNN match wins;
    ''' failing that, the first four digits are padded with -000; otherwise, and for Nothing, the
    ''' result is empty. For example, 'Rua 1234-567 Localidade' gives 1234-567, and '12345' gives
    ''' 1234-000.
    ''' </summary>
    Public Shared Function DaCodigoPostal(codPostal As String) As String
        Dim regexExactoCodigoPostal As New Regex("\d{4}(-\d{3})")
        Dim regexAproximoCodigoPostal As New Regex("\d{4}")

        If codPostal Is Nothing Then
            Return ""
        End If

        Dim matches = regexExactoCodigoPostal.Matches(codPostal)

        If matches.Count > 0 Then
            Return matches(0).Value
        Else
            matches = regexAproximoCodigoPostal.Matches(codPostal)
            If matches.Count > 0 Then
                Return matches(0).Value() & "-000"
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the preference-1 line of a renewal application: school, agrupamento, the curricular
    ''' year applied for, course and desired subjects. The enrolment level is folded (1 to 4 become
    ''' pre-school) and then kept or promoted by one, depending on level, age and Repetente, with
    ''' the course taken from Cursos. anoLetivo is the application year, so the age checks pass
    ''' anoLetivo - 1 to measure on 15 September of that year. The subject list is never left empty.
    ''' </summary>
    Public Shared Function CriaEscolaParaAlunoInterno(
                            FK_Ano As Integer, Repetente As Boolean, escolaMisi As Escolas_Misi, codigoAgrupamento As Integer,
                            pkMAtricula As Integer, dataNAscimento As Date, anoLetivo As Integer,
                            codigoInternoCurso As Integer) _
                            As CandidaturaLinha
        Dim lOpcoes As List(Of String) = New List(Of String)
        Dim result As New CandidaturaLinha

        ' ENSINO_PRE_ESCOLAR = 1,
        ' PRIMEIRO_CICLO_ENSINO_BASICO = 2,
        ' SEGUNDO_CICLO_ENSINO_BASICO = 3,
        ' TERCEIRO_CICLO_ENSINO_BASICO = 4,
        ' ENSINO_SECUNDARIO_DECLARACAO_CIENCIAS_E_TECNOLOGIAS = 5,
        ' ENSINO_SECUNDARIO_DECLARACAO_CIENCIAS_SOCIO_ECONOMICAS = 6,
        ' ENSINO_SECUNDARIO_DECLARACAO_LINGUAS_E_HUMANIDADES = 7,
        ' ENSINO_SECUNDARIO_DECLARACAO_ARTES_VISUAIS = 8
        Dim val As Integer = FK_Ano


        'CODIGOS DE CURSO
        'ENSINO_PRE_ESCOLAR = 480,
        'PRIMEIRO_CICLO_ENSINO_BASICO = 521,
        'SEGUNDO_CICLO_ENSINO_BASICO = 367,
        'TERCEIRO_CICLO_ENSINO_BASICO = 277,
        'ENSINO_SECUNDARIO_DECLARACAO_CIENCIAS_E_TECNOLOGIAS = 278,
        'ENSINO_SECUNDARIO_DECLARACAO_CIENCIAS_SOCIO_ECONOMICAS = 279,
        'ENSINO_SECUNDARIO_DECLARACAO_LINGUAS_E_HUMANIDADES = 280,
        'ENSINO_SECUNDARIO_DECLARACAO_ARTES_VISUAIS = 281

        If FK_Ano.IsIn(1, 2, 3, 4) Then 'ENSINO  PRE ESCOLAR -> 1º Ciclo
            ' Levels 1 to 4 all count as pre-school from here on, so the AnosCurriculares lookup
            ' below finds an entry for them.
            val = 1
        End If
        result.CodigoAgrupamento = codigoAgrupamento
        result.CodigoEscola = escolaMisi.Cod_Escola
        ' Only a school loaded from the database supplies NomeEscola; an object built in code
        ' leaves it unset and the line carries the code alone.
        If Not escolaMisi.IsNew Then
            result.NomeEscola = escolaMisi.Nome.ToString()
        End If
        ' This is always the first preference; TrataAlunosParaRenovacoes removes any other line
        ' with this order before adding it.
        result.OrdemPreferencia = 1

        ' aux starts as the entry for the folded level, and the branches below may move it to a
        ' promoted or first-year entry.
        Dim aux = AnosCurriculares.FirstOrDefault(Function(a) a.Item1 = val)
        result.AnoCurricular = aux.Item1
        result.AnoDescricao = aux.Item2
        result.Validada = False
        result.AnoLetivo = anoLetivo

        ' Secondary: the course comes from the internal code after ConverteCodigoInternoCurso, so
        ' 200 becomes 278 'Ensino Secundário, Ciências e Tecnologias'. A non-repeating pupil moves
        ' up a year, from 14 to 15 or from 15 to 16. At 16 the lookup of 17 finds nothing, so the
        ' line stays at 12.º Ano.
        If val >= 14 Then


            ' Determinar o curso
            Dim curso = CursosPorCodigo(ConverteCodigoInternoCurso(codigoInternoCurso))(0)
            result.NomeCurso = curso.Item2
            result.CodigoCurso = curso.Item1

            If Not Repetente Then
                val = val + 1
                aux = AnosCurriculares.FirstOrDefault(Function(a) a.Item1 = val)
                If aux IsNot Nothing Then
                    result.AnoCurricular = aux.Item1
                    result.AnoDescricao = aux.Item2
                End If
            End If

            ' INOVAR-745
        ElseIf val >= 1 And val <= 4 And IdadeEm15DeSetembro(dataNAscimento, anoLetivo - 1) >= 6 Then
            ' ano de transição a inscrição a candidatura passa para o 1º ano
            Dim primeiroAno As Tuple(Of Integer, String) = CursosPorAno(5)(0)
            ' Pre-school pupils who are six or older on 15 September of the application year are
            ' applied for in 1.º Ano (id 5) with course 521, whatever Repetente says. Younger
            ' pupils fall through to the last branch and stay in pre-school with course 480.
            aux = AnosCurriculares.FirstOrDefault(Function(x) x.Item1 = 5)
            If aux IsNot Nothing Then
                result.AnoCurricular = aux.Item1
                result.AnoDescricao = aux.Item2
            End If

            result.NomeCurso = primeiroAno.Item2
            result.CodigoCurso = primeiroAno.Item1
            ' INOVAR-745
        ElseIf val = 5 And IdadeEm15DeSetembro(dataNAscimento, anoLetivo - 1) >= 6 Then
            ' ano de transição a inscrição a candidatura passa para o 2º ano
            Dim primeiroAno As Tuple(Of Integer, String) = CursosPorAno(5)(0)
            ' Level-5 pupils aged six or older keep course 521; a repeating pupil stays in 1.º Ano
            ' (5) and any other pupil moves to 2.º Ano (6).
            aux = AnosCurriculares.FirstOrDefault(Function(x) x.Item1 = 5)
            If aux IsNot Nothing Then
                result.AnoCurricular = aux.Item1
                result.AnoDescricao = aux.Item2
            End If

            result.NomeCurso = primeiroAno.Item2
            result.CodigoCurso = primeiroAno.Item1

            ' Fim de INOVAR-745

            If Not Repetente Then
                'CASO NAO SEJA REPETENTE PROMOVER ANO 
                val = val + 1
                aux = AnosCurriculares.FirstOrDefault(Function(a) a.Item1 = val)
                If aux IsNot Nothing Then
                    result.AnoCurricular = aux.Item1
                    result.AnoDescricao = aux.Item2
                End If
            End If
        ElseIf val > 1 And val <= 4 Then
            Dim segundoAno As Tuple(Of Integer, String) = CursosPorAno(2)(0)

            result.NomeCurso = segundoAno.Item2
            result.CodigoCurso = segundoAno.Item1
        Else
            ' Every other level: a non-repeating pupil moves up one id, and the course is the
            ' first entry CursosPorAno gives for the new id. For example, level 13 (9.º Ano)
            ' becomes 14 with course 278, level 10 (6.º Ano) becomes 11 with course 277, and a
            ' repeating level 8 stays at 8 with course 521.
            If Not Repetente AndAlso val >= 5 Then
                'CASO NAO SEJA REPETENTE PROMOVER ANO 
                val = val + 1
                aux = AnosCurriculares.FirstOrDefault(Function(a) a.Item1 = val)
                If aux IsNot Nothing Then
                    result.AnoCurricular = aux.Item1
                    result.AnoDescricao = aux.Item2
                End If
            End If

            ' Indexing (0) requires CursosPorAno to return something for val; ids 1 and 5 to 16
            ' do.
            Dim cursoDoAno =
                    CursosPorAno(val) _
                        (0)

            result.CodigoCurso = cursoDoAno.Item1
            result.NomeCurso = cursoDoAno.Item2


        End If

        ' EMR is added under the same display name that InitOpcoesPorCursoAno uses.
        If New MatriculaService().VerificarMatriculaTemMoral(pkMAtricula) Then
            result.DisciplinasDesejadas.Add("Educação Moral e Religiosa")
        End If

        ' Atribuir Língua Estrangeira II
        Dim lLE As Dictionary(Of String, MatriculaService.LinguaEstrangeira) =
                (New MatriculaService()).GetLinguasEstrangeiras(pkMAtricula)
        ' A second foreign language is taken only when the enrolment has more than one foreign
        ' language, and it is then read under the key LEII.
        If lLE.Count > 1 Then
            Dim lei As MatriculaService.LinguaEstrangeira = lLE("LEII")
            result.DisciplinasDesejadas.Add(lei.Disciplina)
        End If

        ' Normalises the subject list so it holds at least one entry: a lone blank or Nothing
        ' entry becomes an empty string, and an empty list gets one empty string.
        If result.DisciplinasDesejadas.Count = 1 Then
            If String.IsNullOrWhiteSpace(result.DisciplinasDesejadas.First()) Then
                result.DisciplinasDesejadas(0) = ""
            End If
        End If
        If result.DisciplinasDesejadas.Count = 0 Then
            result.DisciplinasDesejadas.Add("")
        End If

        Return result
    End Function


    ''' <summary>
    ''' Turns up to three 'code#text' strings into a comma-separated list of subject names. The part
    ''' before the first # is the Pk_Disciplina; a non-numeric part gives 0, which is skipped. All
    ''' three codes are fetched in one query. For example, '12#x', '' and '34#y' give the names of
    ''' subjects 12 and 34 joined by a comma.
    ''' </summary>
    Private Shared Function RetornaDisciplinas(disc1 As String, disc2 As String, disc3 As String) As String

        Dim nomesDisciplinas As String = ""


        ' determinar as disciplinas

        Dim codD1a As String() = disc1.SplitOnFirst("#")
        Dim codD1 As Integer = 0
        If codD1a.Length > 0 AndAlso IsNumeric(codD1a(0)) Then
            codD1 = CInt(codD1a(0))
        End If

        Dim codD2a As String() = disc2.SplitOnFirst("#")
        Dim codD2 As Integer = 0
        If codD2a.Length > 0 AndAlso IsNumeric(codD2a(0)) Then
            codD2 = CInt(codD2a(0))
        End If

        Dim codD3a As String() = disc3.SplitOnFirst("#")
        Dim codD3 As Integer = 0
        If codD3a.Length > 0 AndAlso IsNumeric(codD3a(0)) Then
            codD3 = CInt(codD3a(0))
        End If

        ' Zero codes are part of the In list, but only positive codes are looked up in the result
        ' below.
        Dim ldiscs As List(Of Disciplina) = InovarDal.DALENSINOBASICO.DB.Select(Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso) _
                            .From(Disciplina.Schema) _
                            .Where(Disciplina.Columns.Pk_Disciplina).In(codD1, codD2, codD3) _
                            .ExecuteAsCollection(Of DisciplinaCollection)().ToList()


        If codD1 > 0 Then
            nomesDisciplinas = ldiscs.FirstOrDefault(Function(d) d.Pk_Disciplina = codD1).NomeExtenso
        End If


        If codD2 > 0 Then
            nomesDisciplinas = nomesDisciplinas & "," & ldiscs.FirstOrDefault(Function(d) d.Pk_Disciplina = codD2).NomeExtenso
        End If


        If codD3 > 0 Then
            nomesDisciplinas = nomesDisciplinas & "," & ldiscs.FirstOrDefault(Function(d) d.Pk_Disciplina = codD3).NomeExtenso
        End If
        Return nomesDisciplinas

    End Function

    ''' <summary>
    ''' Folds alternative course codes onto the keys of Cursos. The groups 200–203, 613–616 and
    ''' 697–700 each map onto 278–281, though not in the same order. 639–646 map onto 340–347. Any
    ''' other code passes through unchanged and must already be in Cursos for
    ''' CriaEscolaParaAlunoInterno.
    ''' </summary>
    Private Shared Function ConverteCodigoInternoCurso(codInterno As Integer) As Integer

        ' For example, 614 returns 281 and 700 returns 279, while 201 returns 279.
        If codInterno = 200 Then
            Return 278
        ElseIf codInterno = 203 Then
            Return 281
        ElseIf codInterno = 202 Then
            Return 280
        ElseIf codInterno = 201 Then
            Return 279

        ElseIf codInterno = 613 Then
            Return 278
        ElseIf codInterno = 614 Then
            Return 281
        ElseIf codInterno = 615 Then
            Return 280
        ElseIf codInterno = 616 Then
            Return 279

        ElseIf codInterno = 697 Then
            Return 278
        ElseIf codInterno = 698 Then
            Return 281
        ElseIf codInterno = 699 Then
            Return 280
        ElseIf codInterno = 700 Then
            Return 279


        ElseIf codInterno = 639 Then
            Return 340
        ElseIf codInterno = 640 Then
            Return 341
        ElseIf codInterno = 641 Then
            Return 342
        ElseIf codInterno = 642 Then
            Return 343
        ElseIf codInterno = 643 Then
            Return 344
        ElseIf codInterno = 644 Then
            Return 345
        ElseIf codInterno = 645 Then
            Return 346
        ElseIf codInterno = 646 Then
            Return 347
        Else
            Return codInterno
        End If


    End Function

    ''' <summary>
    ''' Classifies where a school or agrupamento code comes from relative to a municipality,
    ''' returning one of the Proveniencia labels. Public schools are tried first, by agrupamento and
    ''' then by school code, and their municipality is the first four characters of Freguesia.
    ''' Private schools are tried next, using the first four characters of their code. A non-numeric
    ''' prefix, or a code found nowhere, ends in 'Sem proveniência'.
    ''' </summary>
    Public Shared Function RetornaProveniencia(codigoMunicipio As Integer, codigoAgrupamentoMisi As Integer) As String

        Dim lEscolasM As List(Of Escolas_Misi) = InovarDal.DALENSINOBASICO.DB.Select() _
                    .From(Escolas_Misi.Schema) _
                    .Where(Escolas_Misi.Columns.Agrup_Id).IsEqualTo(codigoAgrupamentoMisi) _
                    .ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()

        ' Se não for agrupado
        If Not lEscolasM.Any() Then
            lEscolasM = InovarDal.DALENSINOBASICO.DB.Select() _
                    .From(Escolas_Misi.Schema) _
                    .Where(Escolas_Misi.Columns.Cod_Escola).IsEqualTo(codigoAgrupamentoMisi) _
                    .ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()
        End If


        Dim lEscolasPrivadas As List(Of EscolasPrivado_Misi) = InovarDal.DALENSINOBASICO.DB.Select() _
                           .From(EscolasPrivado_Misi.Schema) _
                           .Where(EscolasPrivado_Misi.Columns.Codigo).IsEqualTo(codigoAgrupamentoMisi) _
                           .ExecuteAsCollection(Of EscolasPrivado_MisiCollection)().ToList()
        ' Verifica se é escola dele
        If lEscolasM.Count > 0 Then
            ' Determina se a escola é do concelho ou de fora....

            Dim escMunicipio As String = lEscolasM(0).Freguesia.Substring(0, 4)
            ' Only the first school's freguesia decides for the whole agrupamento; for example,
            ' freguesia '123456' with municipality 1234 gives the public in-municipality label. A
            ' non-numeric prefix falls through to the private-school check.
            If IsNumeric(escMunicipio) Then
                If CInt(escMunicipio) = codigoMunicipio Then
                    Return "Escola pública do concelho"

                ElseIf CInt(escMunicipio) <> codigoMunicipio Then
                    Return "Escola pública fora do concelho"

                End If

            End If
        End If

        ' Reached when no public school matched or when its prefix was not numeric.
        If lEscolasPrivadas.Count > 0 Then
            Dim escMunicipio As String = lEscolasPrivadas(0).Codigo.Substring(0, 4)
            If IsNumeric(escMunicipio) Then
                If CInt(escMunicipio) = codigoMunicipio Then
                    Return "Escola privada do concelho"

                ElseIf CInt(escMunicipio) <> codigoMunicipio Then
                    Return "Escola privada fora do concelho"

                End If

            End If

        End If

        Return "Sem proveniência"


    End Function

    ''' <summary>
    ''' Returns the four-character municipality prefix for a school code: from Freguesia for a
    ''' public school, from the code itself for a private school, and '0' when neither table matches
    ''' or the private prefix is not numeric.
    ''' </summary>
    Public Shared Function RetornaMunicipioDaEscola(codigoEscolaMisi As Integer) As String

        Dim lEscolasM As List(Of Escolas_Misi) = InovarDal.DALENSINOBASICO.DB.Select() _
                  .From(Escolas_Misi.Schema) _
                  .Where(Escolas_Misi.Columns.Cod_Escola).IsEqualTo(codigoEscolaMisi) _
                  .ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()


        Dim lEscolasPrivadas As List(Of EscolasPrivado_Misi) = InovarDal.DALENSINOBASICO.DB.Select() _
                           .From(EscolasPrivado_Misi.Schema) _
                           .Where(EscolasPrivado_Misi.Columns.Codigo).IsEqualTo(codigoEscolaMisi) _
                           .ExecuteAsCollection(Of EscolasPrivado_MisiCollection)().ToList()

        ' Verifica se é escola dele
        If lEscolasM.Count > 0 Then
            ' Devolve o código da freguesia...
            Return lEscolasM(0).Freguesia.Substring(0, 4).ToString()

        ElseIf lEscolasPrivadas.Count > 0 Then
            Dim escMunicipio As String = lEscolasPrivadas(0).Codigo.Substring(0, 4)
            If IsNumeric(escMunicipio) Then
                Return escMunicipio.ToString

            End If

        End If

        Return "0"


    End Function

    ''' <summary>
    ''' Sends each application separately to NovaCandidatura and collects the server's messages
    ''' keyed by identification number. A reply containing 'supérflua' is not recorded. Any other
    ''' reply that mentions neither 'sucesso' nor 'gravadas' triggers one more send, and that second
    ''' reply is recorded unless it is also 'supérflua'. When identification numbers repeat, only
    ''' the first message for each is kept.
    ''' </summary>
    Public Shared Function EnviaCandidaturasV2(codigoMunicipio As Integer, codigoAgrupamento As Integer,
                    lCandidaturas As List(Of CandidaturaCab), anoLetivo As Integer, userName As String,
                                                    PBar As ProgrBar
                                                    ) As Dictionary(Of String, String)

        Dim result = New Dictionary(Of String, String)

        Dim numCands As Integer = lCandidaturas.Count
        ' stepB is the percentage each application adds: 4 applications give 25, reported as 25,
        ' 50, 75 and 100 %. With no applications, 100.0 / 0 is Infinity in floating point rather
        ' than an error, and the loop never runs.
        Dim stepB As Double = 100.0 / numCands

        ' The bar runs from 1 to the count plus 1; a single application gets a maximum of 2 so
        ' that the minimum and maximum differ.
        If PBar IsNot Nothing Then _
            PBar.SetMinMaxProgressBar(1, If(numCands = 1, 2, numCands + 1))
        ' count is the progress position and starts at 1 to match the bar minimum.
        Dim count As Integer = 1
        Dim acum As Double = 0

        For Each cand In lCandidaturas

            acum = acum + stepB
            If PBar IsNot Nothing Then _
                PBar.ReportProgress(count, "",
                    "A processar " & Math.Round(acum, 2) & "% ...")
            count = count + 1


            ' Each application is posted on its own through EnviaCandidaturas, and the reply text
            ' is what the checks below search.
            Dim aux = CentralCandidaturasService.EnviaCandidaturas(Of CandidaturaCab)(
                            codigoMunicipio, anoLetivo, codigoAgrupamento,
                            cand,
                            "/api/candidaturas/NovaCandidatura",
                            userName
                            )


            ' Caso ainda não esteja no Server Central tenta gravar mais uma vez
            ' Resolve o erro de sincro que provoca duplicação de candidaturas com o mesmo idExterno
            If Not aux.Mensagem.Contains("supérflua") Then


                ' The success checks ignore case, while the 'supérflua' checks are case-sensitive.
                If Not aux.Mensagem.ToLower().Contains("sucesso") AndAlso Not aux.Mensagem.ToLower().Contains("gravadas") Then

                    aux = CentralCandidaturasService.EnviaCandidaturas(Of CandidaturaCab)(
                            codigoMunicipio, anoLetivo, codigoAgrupamento,
                            cand,
                            "/api/candidaturas/NovaCandidatura",
                            userName
                            )

                    ' A 'supérflua' reply to the second send skips the result entry, as it does
                    ' for the first send.
                    If aux.Mensagem.Contains("supérflua") Then Continue For


                End If

                If Not result.ContainsKey(cand.NumeroDeIdentificacao) Then
                    result(cand.NumeroDeIdentificacao) = aux.Mensagem
                End If
            End If
        Next

        Return result

    End Function

    ''' <summary>
    ''' Downloads a file from the central server and returns its name, read from the response header
    ''' called 'Name', together with the raw bytes.
    ''' </summary>
    Public Shared Function GetFile(url As String) As Tuple(Of String, Byte())

        Dim client = New RestClient(SharedFunctions.GetUrlCentral)


        Dim request As RestRequest = New RestRequest(url, Method.GET)
        ' Every request in this class gets the central headers from AddCentralHeaders before it is
        ' executed.
        CentralExt.AddCentralHeaders(request)
        Dim response = client.Execute(request)

        Return New Tuple(Of String, Byte())(response.Headers.FirstOrDefault(Function(x) x.Name = "Name").Value _
            .ToString(), response.RawBytes)

    End Function


    ''' <summary>
    ''' Uploads an attachment for one application as a multipart file part named RTP, with the
    ''' application id and file name also sent in custom headers. Nothing from the response is
    ''' returned to the caller.
    ''' </summary>
    Public Shared Sub EnviaAnexoRTP(idCand As Integer, file() As Byte, fileName As String, url As String)
        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("central de matricula não configurada.")

        Dim client = New RestClient(SharedFunctions.GetUrlCentral)
        Dim request As RestRequest = New RestRequest(url, Method.POST)

        CentralExt.AddCentralHeaders(request)
        request.AddHeader("MyIdCandidaturaCab", idCand.ToString())
        request.AddHeader("MyFileName", fileName)
        request.AddFileBytes("RTP", file, fileName, "application/x-gzip")
        client.Execute(request)

    End Sub


    ''' <summary>
    ''' Posts to the given url with only the central headers and no body, so the url alone
    ''' identifies what is deleted.
    ''' </summary>
    Public Shared Sub DeleteAnexoRTP(url As String)
        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("central de matricula não configurada.")

        Dim client = New RestClient(SharedFunctions.GetUrlCentral)
        Dim request As RestRequest = New RestRequest(url, Method.POST)

        CentralExt.AddCentralHeaders(request)
        client.Execute(request)

    End Sub


    ''' <summary>
    ''' Posts any object as JSON to a central endpoint, with the school year and the Inovar login in
    ''' headers, and wraps the status code and text in a MyResponse. The text is the response body
    ''' or, when the body is empty, the status description; EnviaCandidaturasV2 searches this text
    ''' for its keywords.
    ''' </summary>
    Public Shared Function EnviaCandidaturas(Of T)(codMunicipio As Integer, anoLetivo As Integer,
                                                   CodigoAgrupamento As Integer, jSONCandidaturas As T,
                                                   APIUrl As String, Optional username As String = "") As MyResponse

        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("central de matricula não configurada.")

        Dim client = New RestClient(SharedFunctions.GetUrlCentral)
        Dim request As RestRequest = New RestRequest(APIUrl, Method.POST)

        CentralExt.AddCentralHeaders(request)
        request.AddHeader("AnoLetivo", anoLetivo.ToString)
        request.AddHeader("loginInovar", username)
        request.AddJsonBody(jSONCandidaturas)

        Dim response = client.Execute(request)
        Dim msg = response.Content
        If String.IsNullOrEmpty(response.Content) Then
            msg = response.StatusDescription
        End If

        Return New MyResponse With {
            .Status = response.StatusCode,
            .Mensagem = msg
        }

    End Function

    ''' <summary>
    ''' Asks the central server to delete a continuation application identified by number, school
    ''' year, curricular year and agrupamento. The full endpoint is the client base URL and the
    ''' request has no resource path. The body is serialised with ServiceStack's ToJson, and only
    ''' the status description is returned.
    ''' </summary>
    Public Shared Function ApagaCandidaturaDeContinuacao(numeroIdent As String, anoLetivo As Integer,
        codigoAgrupamento As Integer, codigoMunicipio As Integer, anoCurricular As Integer, loginInovar As String) As String

        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("Central de Matricula não configurada.")

        Dim pedidoApagar As New ApagaCandidatura With {
                                        .AnoCurricular = anoCurricular,
                                        .AnoLetivo = anoLetivo,
                                        .CodigoAgrupamento = codigoAgrupamento,
                                        .NumeroIdentificacao = numeroIdent,
                                        .LoginInovar = loginInovar
                                        }

        Dim client = New RestClient(SharedFunctions.GetUrlCentral & "/api/candidaturas/ApagaCandidaturaDaEscola")


        Dim request = New RestRequest(Method.POST)
        Dim strData As String = pedidoApagar.ToJson
        CentralExt.AddCentralHeaders(request)
        request.AddHeader("accept", "application/json")
        request.AddParameter("application/json", strData, ParameterType.RequestBody)

        Return client.Execute(request).StatusDescription

    End Function

    ''' <summary>
    ''' Posts an already-serialised JSON comparison request and returns the raw response body
    ''' without parsing it.
    ''' </summary>
    Public Shared Function EnviaPedidoComparador(codMunicipio As Integer, anoLetivo As Integer, CodigoAgrupamento As Integer,
                                                 jSONPedido As String) As String

        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("Central de Matricula não configurada.")

        Dim client = New RestClient(SharedFunctions.GetUrlCentral & "/api/comparador/")


        Dim request = New RestRequest(Method.POST)

        CentralExt.AddCentralHeaders(request)
        request.AddHeader("accept", "application/json")
        request.AddParameter("application/json", jSONPedido, ParameterType.RequestBody)

        Return client.Execute(request).Content

    End Function

    ''' <summary>
    ''' Asks the central server to postpone entry for one application, with the id in the URL path
    ''' and no body.
    ''' </summary>
    Public Shared Sub EnviaAdiarIngresso(idCandidatura As Integer)

        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("Central de Matricula não configurada.")

        Dim client = New RestClient(SharedFunctions.GetUrlCentral & String.Format("/api/candidaturas/adiaringresso/{0}", idCandidatura))


        Dim request = New RestRequest(Method.POST)

        CentralExt.AddCentralHeaders(request)
        client.Execute(request)

    End Sub

    ''' <summary>
    ''' Sends the new annotation text for one application as an UpdatePropCandidatura JSON body.
    ''' </summary>
    Public Shared Sub EnviaAnotacao(idCandidaturaCab As Integer, anotacao As String)

        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("Central de Matricula não configurada.")

        Dim client = New RestClient(SharedFunctions.GetUrlCentral & "/api/candidaturas/UpdateAnotacoes")


        Dim request = New RestRequest(Method.POST)


        Dim strData As String = (New UpdatePropCandidatura() With {.IdCandidatura = idCandidaturaCab, .Propvalue = anotacao}).
            ToJson()
        CentralExt.AddCentralHeaders(request)
        request.AddParameter("application/json", strData, ParameterType.RequestBody)
        client.Execute(request)

    End Sub

    ''' <summary>
    ''' Asks the central server to create a conditional application line and returns it
    ''' deserialised, or Nothing when no response body came back.
    ''' </summary>
    Public Shared Function CriaLinhaCondicional(idCandidatura As Integer, Optional username As String = "") _
        As CandidaturaLinha

        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("central de matricula não configurada.")

        Dim client = New RestClient(SharedFunctions.GetUrlCentral)

        Dim request As RestRequest = New RestRequest(
            String.Format("/api/candidaturas/NovaLinhaCandidaturaCondicional/{0}",
                          idCandidatura
                          ), Method.POST
            )

        CentralExt.AddCentralHeaders(request)
        Dim response = client.Execute(request)
        If response Is Nothing OrElse String.IsNullOrEmpty(response.Content) Then
            Return Nothing
        Else
            Return response.Content.FromJson(Of CandidaturaLinha)

        End If

    End Function

    ''' <summary>
    ''' Entry point for the renewal lists of one curricular year. It loads the portal-to-MISI school
    ''' map once, reads enrolments with the secondary query for ids 14 to 16 and with the basic
    ''' query otherwise, and converts them. Each application's Repetente value is derived from its
    ''' averbamento inside TrataAlunosParaRenovacoes.
    ''' </summary>
    Public Shared Function DaCandidaturasAlunosReprovados(anoLetivo As Integer, codAgrupamento As Integer,
                                                              idAno As Integer) _
        As List(Of Tuple(Of Boolean, String, InovarSisoDal.CentralCandidaturas.CandidaturaCab))

        Dim res As New List(Of Tuple(Of Boolean, String, InovarSisoDal.CentralCandidaturas.CandidaturaCab))


        Dim escolasAgrupamento As Dictionary(Of Integer, Escolas_Misi) = RetornaEscolasMisiDoAgrupamento()
        If idAno.IsIn(14, 15, 16) Then
            ' determina os alunos do secundário
            res.AddRange(TrataAlunosParaRenovacoes(DevolveMatriculasSecundario(anoLetivo, idAno), True, anoLetivo,
                                               codAgrupamento, idAno, escolasAgrupamento))

        Else
            res.AddRange(
                TrataAlunosParaRenovacoes(
                    DevolveMatriculasBasico(anoLetivo, idAno
                                            ), True, anoLetivo, codAgrupamento, idAno, escolasAgrupamento))

        End If

        Return res

    End Function

    ''' <summary>
    ''' Reads one school year's basic-education enrolments for a level; id 1 stands for pre-school
    ''' and widens the level filter to 1, 2, 3 and 4. The SubSonic select only builds the column
    ''' list and joins, and the WHERE clause is appended as text. PKESCOLA, Averb, Codigo_Interno
    ''' and Fk_EncarregadoEducacao are the names TrataAlunosParaRenovacoes reads, so they must keep
    ''' these names.
    ''' </summary>
    Private Shared Function DevolveMatriculasBasico(anoLetivo As Integer, codAno As Integer) As DataTable

        Dim niveis = {codAno}.ToList()
        If codAno = 1 Then
            niveis = {1, 2, 3, 4}.ToList()
        End If


        Dim nquery As String = InovarDal.DALENSINOBASICO.DB.Select(
            "distinct " & Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_Turma,
             Matricula.Columns.Fk_Nivel, Matricula.Columns.Cei, Matricula.Columns.ReduzTurma, Curso.Columns.Codigo_Interno,
            Turma.Fk_EscolaColumn.QualifiedName & " PKESCOLA", Matricula.Columns.Fk_EncarregadoEducacao,
            Matricula.Columns.TransitaExtenso & " Averb"
            ) _
                .From(Matricula.Schema) _
                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .BuildSqlStatement()

        ' anoLetivo and the levels are integers formatted into the text, so the appended clause
        ' holds only digits, commas and fixed keywords.
        nquery = nquery & String.Format(" where AnoLectivo = {0} and Fk_SituacaoDaMatricula in (1, 4, 6) ", anoLetivo)

        If codAno = 1 Then
            nquery = nquery & String.Format(" and Fk_Nivel in ({0})", niveis.ToCsv())
        Else
            nquery = nquery & String.Format(" and Fk_Nivel = {0}", codAno)
        End If


        Return SQL.Q(BdItem.ENSINOBASICO, nquery)
    End Function


    ''' <summary>
    ''' Reads one school year's secondary enrolments for a level, using the same column names as
    ''' DevolveMatriculasBasico. The outcome text comes from the secondary evaluation type of the
    ''' enrolment in its class. Because that join is an inner join, an enrolment with no evaluation
    ''' row for that class is not returned.
    ''' </summary>
    Private Shared Function DevolveMatriculasSecundario(anoLetivo As Integer, idAno As Integer) As DataTable

        Return SQL.Q(BdItem.ENSINOBASICO,
String.Format("Select distinct Pk_Matricula, Fk_Aluno, m.Fk_Turma, Fk_Nivel, Cei, ReduzTurma,  
	Codigo_Interno, M_Turma.Fk_Escola PKESCOLA,	Fk_EncarregadoEducacao,	c_TipoAvaliacaoSecundario.Descricao Averb 
From M_Matricula m 
	Join M_Turma on m.fk_turma = pk_turma  
	Join M_OfertaCurricular oc on pk_turma = oc.fk_turma 
    Join C_MatrizCurricular on oc.fk_matrizcurricular = pk_matrizcurricular 
    Join c_Curso On fk_curso = pk_curso 
    Join M_AvaliacaoMatriculaTurma AV on PK_Matricula =  AV.FK_Matricula and pk_turma = AV.FK_Turma 
    Join c_TipoAvaliacaoSecundario On FK_AvaliacaoMatricula = Pk_TipoAvaliacaoSecundario 
Where AnoLectivo = {0} and Fk_SituacaoDaMatricula In (1, 4, 6) and Fk_Nivel = {1}",
              anoLetivo, idAno) _
    )
    End Function


    ''' <summary>
    ''' Uploads a zip file of documents for one curricular year, which is passed in the
    ''' AnoCurricular header.
    ''' </summary>
    Public Shared Sub EnviaFicheiro(anoCurricular As Integer, ficheirosZip() As Byte)

        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("central de matricula não configurada.")

        Dim client = New RestClient(SharedFunctions.GetUrlCentral)
        Dim request As RestRequest = New RestRequest("/api/candidaturas/SendFiles", Method.POST)

        CentralExt.AddCentralHeaders(request)
        request.AddHeader("AnoCurricular", anoCurricular.ToString())
        request.AddFileBytes("zipper.zip", ficheirosZip, "zipper.zip", "application/x-gzip")
        client.Execute(request)

    End Sub


    ''' <summary>
    ''' Asks the central server for the stored hashes of the given enrolments. Each id is wrapped in
    ''' a MatriculaHash with only IdMatricula set, and the server's reply fills Hash and HashLinhas.
    ''' An empty reply gives an empty list instead of Nothing.
    ''' </summary>
    Public Shared Function GetHashes(lIdMatriculas As List(Of String)) As List(Of MatriculaHash)

        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("central de matricula não configurada.")


        Dim client = New RestClient(SharedFunctions.GetUrlCentral)
        Dim request As RestRequest = New RestRequest("/api/candidaturas/GetHashesFor", Method.POST)

        CentralExt.AddCentralHeaders(request)

        Dim matriculas = New List(Of MatriculaHash)

        lIdMatriculas.ForEach(Sub(x) matriculas.Add(New MatriculaHash With {.IdMatricula = x}))

        request.AddJsonBody(matriculas)
        Dim response = client.Execute(request)
        If String.IsNullOrEmpty(response.Content) Then
            Return New List(Of MatriculaHash)

        Else
            Return response.Content.FromJson(Of List(Of MatriculaHash))
        End If

    End Function


    ''' <summary>
    ''' Asks the central server whether a postal code lies in the municipality's influence areas.
    ''' The code goes into the URL path as given, and the Boolean is read from the deserialised
    ''' response.
    ''' </summary>
    Public Shared Function CodigoPostalValidoNoMunicipio(cp As String) As Boolean
        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("central de matricula não configurada.")

        Dim client = New RestClient(SharedFunctions.GetUrlCentral)


        Dim request As RestRequest = New RestRequest($"/api/areasinfluencia/ValidaCP/{cp}", Method.GET)


        CentralExt.AddCentralHeaders(request)
        Dim response = client.Execute(Of Boolean)(request)
        Return response.Data

    End Function

    ''' <summary>
    ''' Posts sibling information for an application and returns status and text in the same way as
    ''' EnviaCandidaturas.
    ''' </summary>
    Public Shared Function UpdateIrmaos(ByVal info As UpdateIrmaosAnos) As MyResponse

        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("central de matricula não configurada.")
        Dim client = New RestClient(SharedFunctions.GetUrlCentral)
        Dim request As RestRequest = New RestRequest("/api/candidaturas/UpdateIrmaosCandidatura", Method.POST)
        CentralExt.AddCentralHeaders(request)
        request.AddJsonBody(info)
        Dim response = client.Execute(request)
        Dim msg = response.Content
        If String.IsNullOrEmpty(response.Content) Then
            msg = response.StatusDescription
        End If

        Return New MyResponse With {
            .Status = response.StatusCode,
            .Mensagem = msg
        }
    End Function


    ''' <summary>
    ''' Deletes the central records for a portal id. An empty or Nothing id returns before the
    ''' configuration check, so nothing is sent.
    ''' </summary>
    Public Shared Sub DeleteByIdPortal(ByVal idPortal As String)
        If String.IsNullOrEmpty(idPortal) Then Exit Sub
        If SharedFunctions.CentralNaoConfigurada() Then _
            Throw New Exception("central de matricula não configurada.")
        Dim client = New RestClient(SharedFunctions.GetUrlCentral)
        Dim request As RestRequest = New RestRequest(String.Format("/api/candidaturas/ByIdPortal/{0}", idPortal),
                                                     Method.DELETE)
        CentralExt.AddCentralHeaders(request)
        client.Execute(request)
    End Sub

    ''' <summary>
    ''' Payload and result of GetHashes: IdMatricula is sent, and Hash and HashLinhas are filled
    ''' from the server's reply.
    ''' </summary>
    Public Class MatriculaHash
        Public Property IdMatricula As String
        Public Property Hash As String
        Public Property HashLinhas As List(Of Oferta)

        ''' <summary>
        ''' Hash of one preference line, identified by its order.
        ''' </summary>
        Public Class Oferta
            Public Property Ordem As Integer
            Public Property Hash As String
        End Class

    End Class

    ''' <summary>
    ''' Sends a school list to the central server; an empty list returns before the configuration
    ''' check.
    ''' </summary>
    Public Shared Sub UpdateSchools(ByVal lEscolas As List(Of School))

        If lEscolas.Any = False Then Exit Sub

        If SharedFunctions.CentralNaoConfigurada() Then _
      Throw New Exception("central de matricula não configurada.")
        Dim client = New RestClient(SharedFunctions.GetUrlCentral)
        Dim request As RestRequest = New RestRequest("/api/candidaturas/UpdateSchools", Method.POST)
        CentralExt.AddCentralHeaders(request)
        request.AddJsonBody(lEscolas)
        client.Execute(request)
    End Sub


    ''' <summary>
    ''' Code and name pair serialised into the UpdateSchools request body.
    ''' </summary>
    Public Class School

        Public Property codigo As Integer
        Public Property nome As String

    End Class


End Class
