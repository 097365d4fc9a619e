Imports CentralMatriculas.Tests.Escolaridade
Imports System.Reflection
Imports InovarDal.DALMISI
Imports InovarSisoDal.CentralCandidaturas
Imports ServiceStack

' The given SQL of CandidaturasController, ImportadorXLSX and AlunosQueSaemController, each run through the
' file's own code on rows the test inserts (and applications it gives the central replacement).
Public Class ControladoresTests

    ''' <summary>The central holds only these applications, for the central's school year, each with one line.</summary>
    Private Shared Sub CentralCom(ParamArray candidaturas As (doc As String, agrupamento As Integer, anoCurricular As Integer)())
        Dim ano = SharedFunctions.GetAnoLetivoCentral()
        Dim cabs = candidaturas.Select(Function(c, i) New CandidaturaCab With {
            .Id = i + 1, .NumeroDeIdentificacao = c.doc, .AnoLetivo = ano, .CodigoMunicipio = 1105, .CodigoAgrupamentoMISIEnvio = c.agrupamento,
            .LinhasCandidatura = New List(Of CandidaturaLinha) From {New CandidaturaLinha With {
                .Id = i + 1, .Fk_CandidaturaCab = i + 1, .OrdemPreferencia = 1, .AnoLetivo = ano, .CodigoAgrupamento = c.agrupamento,
                .CodigoEscola = c.agrupamento, .AnoCurricular = c.anoCurricular, .DisciplinasDesejadas = New List(Of String)}}}).ToList()
        IO.File.WriteAllText(IO.Path.Combine(Central.Pasta, "dados.json"),
                             New With {.UltimoIdCandidatura = cabs.Count, .UltimoIdLinha = cabs.Count, .Candidaturas = cabs}.ToJson())
    End Sub

    <Fact>
    Public Sub CandidaturasController_getCandidaturas_CasaComAMatriculaDoAnoAnterior()
        Dim eb = Escola(931101, "EB da Central")
        Matricula(Aluno("Aluno da Central", 7101, 5, "712345670ZZ1"), SharedFunctions.GetAnoLetivoCentral() - 1, 10, eb, transita:="Transita")
        Dim agr = SharedFunctions.GetCodAgrupamento()
        CentralCom(("CC 71234567", agr, 11), ("CC 79999998", agr, 11), ("CI 123", agr, 11))

        Dim lista = New CandidaturasController().getCandidaturas(11).ToDictionary(Function(c) c.NumeroDeIdentificacao)
        ' The first eight characters of the CC match last year's enrolment: process and school come from it.
        Assert.Equal({7101, 931101}, {lista("CC 71234567").Processo, lista("CC 71234567").CodigoEscolaAnoAnterior})
        Assert.False(SharedFunctions.ProcessoOculto("CC 71234567"))
        ' Unmatched documents and "CI" identifiers have their process hidden.
        Assert.True(SharedFunctions.ProcessoOculto("CC 79999998"))
        Assert.True(SharedFunctions.ProcessoOculto("CI 123"))
        ' A line of a curricular year the list does not know is named "".
        CentralCom(("CC 71234567", agr, 3))
        Assert.Equal("", New CandidaturasController().getCandidaturaByID(1).LinhasCandidatura.Single().AnoDescricao)
    End Sub

    <Fact>
    Public Sub AlunosQueSaemController_AlunoComCandidaturaNoutroAgrupamento()
        Dim eb = Escola(931301, "EB de Saída")
        Db.Exec("insert into d_nomeanoescolar values (10, '6.º ano', '6') on conflict do nothing")
        Matricula(Aluno("Aluno que sai", 7201, 5, "72345678 1ZZ2"), SharedFunctions.GetAnoLetivoCentral() - 1, 10, eb, transita:="Transita")
        CentralCom(("CC 72345678", 999001, 11))

        Dim sai = New AlunosQueSaemController().GetAlunosQueSaem(11).Single(Function(a) a.processo = 7201)
        Assert.Equal({"Aluno que sai", "EB de Saída"}, {sai.nome, sai.escola})
        Assert.NotNull(sai.cabecalhoCentral)
        Assert.EndsWith(" A", sai.turma)
    End Sub

    ''' <summary>A private member of ImportadorXLSX (LoadCandidaturas runs them on a spreadsheet).</summary>
    Private Shared Function Privado(nome As String, ParamArray args As Object()) As Object
        Return GetType(ImportadorXLSX).GetMethod(nome, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New ImportadorXLSX, args)
    End Function

    <Fact>
    Public Sub ImportadorXLSX_AlunoPeloDocumentoMunicipioEMatricula()
        Dim a = Aluno("Aluno importado", 8101, 5, "81234567ZZ1")
        Dim b = Aluno("Aluno pelo prefixo", 8102, 1, "82345678 9YY0")
        ' Exact documents first, then the first eight characters.
        Dim ids = ImportadorXLSX.TryToLoadIdsAlunos({"81234567ZZ1", "82345678"}.Select(Function(d) New ImportadorXLSX.NIFeBi With {.BI = d}).ToList())
        Assert.Equal(("81234567ZZ1", a, 8101), (ids(0).BI, ids(0).IdAluno, ids(0).Processo))
        Assert.Contains(ids, Function(x) x.BI = "82345678" AndAlso x.IdAluno = b AndAlso x.Processo = 8102)

        ' The municipality of a school: its group's, else the first four characters of its parish.
        Db.Insert("insert into agrupamentos_misi (cod_agrupamento, nome_agrupamento, concelho) values (931200, 'Agrupamento', '0312')")
        Dim eb = Escola(931201, "EB do agrupamento", 931200, "931201")
        Escola(931202, "EB sem agrupamento", freguesia:="931299")
        Dim municipios As DataTable = Privado("RetornaMunicipio")
        Assert.Equal({"0312", "9312"}, {931201, 931202}.Select(Function(e) municipios.Select("Cod_escola=" & e)(0)(1).ToString()))

        ' This year's enrolment: school and group, the ASE tier when there is no family allowance, the evaluation.
        Dim m = Matricula(a, SharedFunctions.GetAnoLetivoCentral(), 14, eb)
        Db.Exec("update m_matricula set escalaoase = '1A' where pk_matricula = @v0", m)
        Db.Exec("insert into m_avaliacaomatriculaturma (fk_turma, fk_matricula, fk_avaliacaomatricula) select fk_turma, pk_matricula, 3 from m_matricula where pk_matricula = @v0", m)
        Dim publicas = New Escolas_MisiCollection().Where(Escolas_Misi.Columns.Cod_Escola, 931201).Load().ToList()
        Dim info = CType(Privado("GetMatriculaInfoIfExists", New List(Of Tuple(Of String, String, Integer, Integer)) From {Tuple.Create("81234567ZZ1", "", 0, 0)},
                                 publicas, New List(Of EscolasPrivado_Misi)), IList)(0)
        Assert.Equal({8101, 931201, 931200, 1}, New Integer() {info.processo, info.codigoEscolaAnterior, info.codigoAgrupamentoAnterior, info.abonoFamilia})
        Assert.False(info.reprovado)
    End Sub
End Class
