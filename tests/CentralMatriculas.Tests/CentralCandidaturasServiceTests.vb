Imports CentralMatriculas.Tests.Escolaridade
Imports InovarSisoDal.CentralCandidaturas

' CentralCandidaturasService against the database, with rows each test inserts: the names and lists of
' groups and schools (MISI), and the renewal applications built from last year's enrolments.
Public Class CentralCandidaturasServiceTests

    ''' <summary>
    ''' Group code shared by the renewal tests: EscolasDoAgrupamento registers its schools under it,
    ''' and Renovacoes asks for the renewals of this group.
    ''' </summary>
    Private Const Agrupamento = 930300

    ''' <summary>
    ''' Inserts a MISI group; the expectations below put a group inside or outside a municipality by
    ''' its concelho value (930201 with "9302" is in 9302's list, 930299 with "9399" is outside it).
    ''' </summary>
    Private Shared Sub Agrupamento_(cod As Integer, nome As String, concelho As String)
        Db.Insert("insert into agrupamentos_misi (cod_agrupamento, nome_agrupamento, concelho) values (@v0, @v1, @v2)", cod, nome, concelho)
    End Sub

    ''' <summary>
    ''' Private schools keep their code as text, while the service hands it back as an integer
    ''' (9302001 in DaAgrupamentos).
    ''' </summary>
    Private Shared Sub Privada(codigo As String, nome As String)
        Db.Insert("insert into escolasprivado_misi (codigo, designacao) values (@v0, @v1)", codigo, nome)
    End Sub

    ''' <summary>
    ''' The name lookup goes group first, then public school, then private school, each winning over
    ''' the next when codes collide; a code found nowhere gives an empty string, not Nothing.
    ''' </summary>
    <Fact>
    Public Sub DaNomeAgrupamentoOuEscola_GrupoDepoisEscolaDepoisPrivada()
        Agrupamento_(930101, "Agrupamento Um", "9301")
        ' Same code as the group above, so getting "Agrupamento Um" back shows the group row beats
        ' the school.
        Escola(930101, "Escola com o código do grupo")
        Escola(930102, "Escola Dois")
        Privada("930102", "Privada com o código da escola")
        Privada("930103", "Colégio Três")
        Assert.Equal("Agrupamento Um", CentralCandidaturasService.DaNomeAgrupamentoOuEscola(930101))
        Assert.Equal("Escola Dois", CentralCandidaturasService.DaNomeAgrupamentoOuEscola(930102))
        Assert.Equal("Colégio Três", CentralCandidaturasService.DaNomeAgrupamentoOuEscola(930103))
        ' 930104 is inserted in no table here.
        Assert.Equal("", CentralCandidaturasService.DaNomeAgrupamentoOuEscola(930104))
    End Sub

    ''' <summary>
    ''' For municipality 9302 the list opens with a blank code-0 entry, then mixes groups, private
    ''' schools and ungrouped schools; a school inside a group (930212) appears only through its
    ''' group.
    ''' </summary>
    <Fact>
    Public Sub DaAgrupamentos_VazioGruposEscolasSemGrupoEPrivadasDoConcelho()
        Agrupamento_(930201, "Agrupamento Beta", "9302")
        Agrupamento_(930299, "Agrupamento de fora", "9399")
        ' Ungrouped school tied to 9302 only by its parish "930205", whose first four characters
        ' are the municipality.
        Escola(930211, "Escola Alfa", freguesia:="930205")
        Escola(930212, "Escola do agrupamento", 930201, "930205")
        Escola(939911, "Escola sem grupo de fora", freguesia:="939901")
        ' Private school tied to 9302 only by the first four characters of its code.
        Privada("9302001", "Colégio Gama")
        Privada("9399001", "Colégio de fora")

        Dim lista = CentralCandidaturasService.DaAgrupamentos(9302)
        ' After the blank entry the order follows the names ("Agrupamento Beta", "Colégio Gama",
        ' "Escola Alfa"), not the codes, which would put 930211 before 9302001.
        Assert.Equal({0, 930201, 9302001, 930211}, lista.Select(Function(a) a.Cod_Agrupamento))
        Assert.Equal({"", "Agrupamento Beta", "Colégio Gama", "Escola Alfa"}, lista.Select(Function(a) a.Nome_Agrupamento))
        ' The private school's entry carries -1 in place of a group-table key.
        Assert.Equal(-1, lista(2).Pk_AgrupamentoMISI)
        ' DaAgrupamentosConcelho opens with a 999999 entry where DaAgrupamentos has 0.
        Assert.Equal(999999, CentralCandidaturasService.DaAgrupamentosConcelho(9302)(0).Cod_Agrupamento)

        ' Other tests leave rows outside 9302 too, so the outside list only has to include the
        ' three outside codes, and each kind of 9302 row, the grouped school included, must be
        ' absent.
        Dim fora = CentralCandidaturasService.DaAgrupamentosForaDoConcelho(9302).Select(Function(a) a.Cod_Agrupamento).ToList()
        Assert.Subset(fora.ToHashSet(), {930299, 939911, 9399001}.ToHashSet())
        Assert.DoesNotContain(930201, fora)
        Assert.DoesNotContain(930211, fora)
        Assert.DoesNotContain(9302001, fora)
        Assert.DoesNotContain(930212, fora)
    End Sub

    ''' <summary>
    ''' DaEscolaAgrupamento accepts a group code, an ungrouped school's code or a private school's
    ''' code.
    ''' </summary>
    <Fact>
    Public Sub DaEscolaAgrupamentoEProveniencia_GrupoEscolaSemGrupoPrivada()
        ' Both schools of 930400 share a parish, and no agrupamentos_misi row exists for 930400 in
        ' this test.
        Escola(930401, "EB Um do grupo", 930400, "930401")
        Escola(930402, "EB Dois do grupo", 930400, "930401")
        Escola(930411, "EB sem grupo", freguesia:="930411")
        Privada("9304001", "Colégio Delta")
        ' Projects each result to (Cod_Escola, Agrup_Id) so whole lists compare in order.
        Dim escolas = Function(cod As Integer) CentralCandidaturasService.DaEscolaAgrupamento(cod).Select(Function(e) (e.Cod_Escola, e.Agrup_Id))
        ' A blank entry first, then by name: the group's schools, the ungrouped school itself, the private school as its own group.
        Assert.Equal({(0, 0), (930402, 930400), (930401, 930400)}, escolas(930400))
        ' An ungrouped school lists only itself, with group 0.
        Assert.Equal({(0, 0), (930411, 0)}, escolas(930411))
        ' A private school is its own group: both fields hold its code.
        Assert.Equal({(0, 0), (9304001, 9304001)}, escolas(9304001))
        ' 999999 comes back as itself although this test inserts no row with that code.
        Assert.Equal({(0, 0), (999999, 999999)}, escolas(999999))

        ' Public or private, in the municipality or outside it (first four characters of parish or code).
        Dim proveniencia = Function(municipio As Integer, cod As Integer) CentralCandidaturasService.Proveniencia()(CentralCandidaturasService.DaCodigoProveniencia(municipio, cod)).Item2
        ' Traced: 930400 in 9304 is public of the municipality through its schools' parish
        ' "930401"; 930411 through its own parish; 9304001 is private and its code starts with
        ' 9304; 930499 matches no row inserted here, so "Sem proveniência". Proveniencia() is
        ' indexed by DaCodigoProveniencia's result and Item2 is the text.
        Assert.Equal({"Escola pública do concelho", "Escola pública do concelho", "Escola pública fora do concelho", "Escola privada do concelho", "Escola privada fora do concelho", "Sem proveniência"},
                     {proveniencia(9304, 930400), proveniencia(9304, 930411), proveniencia(9399, 930400), proveniencia(9304, 9304001), proveniencia(9399, 9304001), proveniencia(9304, 930499)})
    End Sub

    ' ---- Renewal applications (DaCandidaturasAlunosReprovados → TrataAlunosParaRenovacoes) ----

    ''' <summary>The group's school 930301 (MISI record of its own) and one registered by the group code, whose seat is 930302.</summary>
    Private Shared Function EscolasDoAgrupamento() As Integer()
        Dim propria = Escola(930301, "EB Teste", Agrupamento, "930301")
        ' Rows left by an earlier test are removed first, so each call leaves exactly one school
        ' 930302 and one group-code entry for the renewals to resolve.
        Db.Exec("delete from escolas_misi where cod_escola = 930302")
        Db.Exec("delete from i_escolasagrupamento where codigoescolamisi = @v0", Agrupamento.ToString())
        ' sede = 'S' marks 930302 as the group's seat, the school Rui's application is expected to
        ' name.
        Db.Insert("insert into escolas_misi (cod_escola, nome, agrup_id, freguesia, sede) values (930302, 'EB Sede', @v0, '930301', 'S')", Agrupamento)
        ' Returns Db.Insert's result for the group-code entry; Rui's enrolment is made against it.
        Dim pelaSede = Db.Insert("insert into i_escolasagrupamento (codigoescolamisi, nomeescola) values (@v0, 'Escola pelo grupo')", Agrupamento.ToString())
        Return {propria, pelaSede}
    End Function

    ''' <summary>
    ''' Creates a discipline under its full name and links it to the enrolment with the option code;
    ''' DisciplinasDesejadas is expected to be built from these.
    ''' </summary>
    Private Shared Sub Disciplina(matricula As Integer, opcao As String, nome As String)
        Dim pk = Db.Insert("insert into c_disciplina (nomeextenso) values (@v0)", nome)
        Db.Insert("insert into m_disciplinamatricula (fk_matricula, fk_disciplina, opcao) values (@v0, @v1, @v2)", matricula, pk, opcao)
    End Sub

    ''' <summary>
    ''' Results are keyed by IdExterno, and the tests look them up with the keys Aluno returned.
    ''' </summary>
    Private Shared Function Renovacoes(ano As Integer, idAno As Integer) As Dictionary(Of Integer, Tuple(Of Boolean, String, CandidaturaCab))
        Return CentralCandidaturasService.DaCandidaturasAlunosReprovados(ano, Agrupamento, idAno).ToDictionary(Function(t) t.Item3.IdExterno)
    End Function

    ''' <summary>
    ''' Three year-10 pupils: Ana transits, Rui does not, and Eva's enrolment is given no transita
    ''' value.
    ''' </summary>
    <Fact>
    Public Sub Renovacao_Basico_DadosDoAlunoEEEPromocaoEDisciplinas()
        Const ano = 2081
        Dim escolas = EscolasDoAgrupamento()
        ' One postal-code row serves both Ana and her guardian.
        Dim cp = Db.Insert("insert into t_codigos_postais (codigo, cp3, localidade) values ('2750', '123', 'Cascais')")
        Dim ee = Db.Insert("insert into d_encarregadoeducacao (nome, residencia, fk_codigopostal) values ('Mãe da Ana', 'Rua EE', @v0)", cp)

        ' The document "1234 5678 9ZZ1" is expected back as "CC 12345678": its first eight digits
        ' with the space removed.
        Dim ana = Aluno("Ana", 5001, 5, "1234 5678 9ZZ1", #2070-05-01#, cp)
        ' cei and reduzTurma are expected as NeeCei and NeeReduzTurma.
        Dim mAna = Matricula(ana, ano, 10, escolas(0), 276, "Transita", ee:=ee, cei:=True, reduzTurma:=1)
        ' Postal code and locality come in one string, "4700-123 Braga", and are expected split
        ' into "4700-123" and "Braga".
        Db.Insert("insert into m_matriculadadosencedu (fk_aluno, anolectivo, morada, codpostal) values (@v0, @v1, 'Rua Nova', '4700-123 Braga')", ana, ano)
        ' Only the EMR and LEII entries are expected among the wishes; EMR comes back without "
        ' Católica", and LEI (Inglês) is left out.
        Disciplina(mAna, "EMR", "Educação Moral e Religiosa Católica")
        Disciplina(mAna, "LEI", "Inglês")
        Disciplina(mAna, "LEII", "Alemão")

        Dim rui = Aluno("Rui", 5002, 3, "P123")
        ' Enrolled at the group-code entry, not transiting.
        Disciplina(Matricula(rui, ano, 10, escolas(1), 276, "Não transita"), "LEI", "Inglês")
        Dim eva = Aluno("Eva", 5003)
        ' No transita argument: Eva's case is expected to be flagged as having no averbamento.
        Matricula(eva, ano, 10, escolas(0), 276)

        Dim r = Renovacoes(ano, 10)

        Dim c = r(ana).Item3
        Assert.True(r(ana).Item1)
        Assert.Equal({"CC 12345678", "Ana", "2750-123", "Cascais", "Mãe da Ana"}, {c.NumeroDeIdentificacao, c.NomeAluno, c.CodigoPostalAluno, c.LocalidadeAluno, c.NomeEncEduc})
        ' The questionnaire's address wins over the guardian record's.
        Assert.Equal({"Rua Nova", "4700-123", "Braga"}, {c.MoaradaResidenciaEncEduc, c.CodigoPostalResidenciaEncEduc, c.LocalidadeResidenciaEncEduc})
        Assert.Equal({ano + 1, 5001, 10, 930301, Agrupamento}, {c.AnoLetivo, c.Processo, c.CodAnoAnterior, c.CodigoEscolaAnoAnterior, c.CodigoAgrupamentoAnoAnterior})
        Assert.True(c.NeeCei AndAlso c.NeeReduzTurma AndAlso Not c.Repetente)
        Dim l = c.LinhasCandidatura.Single()
        ' A pupil who passes moves from year 10 to 11 and from course 276 to 277, at the previous
        ' school and group, for ano + 1.
        Assert.Equal({1, 11, 277, 930301, Agrupamento, ano + 1}, {l.OrdemPreferencia, l.AnoCurricular, l.CodigoCurso, l.CodigoEscola, l.CodigoAgrupamento, l.AnoLetivo})
        Assert.Equal("EB Teste", l.NomeEscola)
        Assert.Equal({"Educação Moral e Religiosa", "Alemão"}, l.DisciplinasDesejadas)

        ' Not passed: same year and course; a school registered by the group code is its seat school.
        c = r(rui).Item3
        Assert.Equal("PA P123", c.NumeroDeIdentificacao)
        Assert.True(c.Repetente)
        Assert.Equal(930302, c.CodigoEscolaAnoAnterior)
        Assert.Equal({10, 276}, {c.LinhasCandidatura(0).AnoCurricular, c.LinhasCandidatura(0).CodigoCurso})
        ' With only LEI enrolled, the wish list holds one empty string rather than being empty.
        Assert.Equal({""}, c.LinhasCandidatura(0).DisciplinasDesejadas)

        ' No averbamento: the application is built but flagged.
        Assert.Equal(Tuple.Create(False, "Aluno sem averbamento na matricula"), Tuple.Create(r(eva).Item1, r(eva).Item2))
        ' A missing averbamento still builds the application, treated as a repeat.
        Assert.True(r(eva).Item3.Repetente)
    End Sub

    <Fact>
    Public Sub Renovacao_Secundario_PrecedenciaDoCurso()
        Const ano = 2082
        Dim escola = EscolasDoAgrupamento()(0)
        ' on conflict do nothing lets every run insert the two evaluation types even if another
        ' test already added them.
        Db.Exec("insert into c_tipoavaliacaosecundario values (9301, 'Aprovado'), (9302, 'Não aprovado') on conflict do nothing")
        ' Each pupil gets a year-14 enrolment in course 200 and an evaluation on that enrolment's
        ' own class, copied from m_matricula.
        Dim aluno_ = Function(nome As String, avaliacao As Integer)
                         Dim pk = Aluno(nome)
                         Dim m = Matricula(pk, ano, 14, escola, 200)
                         Db.Exec("insert into m_avaliacaomatriculaturma (fk_turma, fk_matricula, fk_avaliacaomatricula) select fk_turma, pk_matricula, @v1 from m_matricula where pk_matricula = @v0", m, avaliacao)
                         Return (pk, m)
                     End Function
        Dim habilitacao = Sub(a As Integer, curso As Integer, activo As Boolean) Db.Insert("insert into i_habilitacoessecundario (fk_aluno, codigointernocurso, activo) values (@v0, @v1, @v2)", a, curso, activo)

        Dim renovou = aluno_("Renovou", 9301)
        habilitacao(renovou.pk, 202, True)
        ' The renewal points at a c_curso key; that course's internal code 201 is expected as 279.
        Dim cursoRenovacao = Db.Insert("insert into c_curso (codigo_interno) values (201)")
        Db.Insert("insert into m_renovacaomatricula10ano (fk_matricula, id_curso) values (@v0, @v1)", renovou.m, cursoRenovacao)
        Dim habilitado = aluno_("Habilitado", 9301)
        habilitacao(habilitado.pk, 203, True)
        Dim inactiva = aluno_("Inactiva", 9301)
        habilitacao(inactiva.pk, 202, False)
        Dim retido = aluno_("Retido", 9302)

        Dim r = Renovacoes(ano, 14)
        Dim linha = Function(a As Integer) r(a).Item3.LinhasCandidatura.Single()
        ' The 10.º ano renewal's course, then an active qualification's, then the enrolment's (internal codes folded onto 278-281).
        Assert.Equal({15, 279}, {linha(renovou.pk).AnoCurricular, linha(renovou.pk).CodigoCurso})
        ' The active qualification 203 is expected as 281, with no renewal present.
        Assert.Equal({15, 281}, {linha(habilitado.pk).AnoCurricular, linha(habilitado.pk).CodigoCurso})
        ' The inactive qualification is ignored, so the enrolment's course 200 gives 278.
        Assert.Equal({15, 278}, {linha(inactiva.pk).AnoCurricular, linha(inactiva.pk).CodigoCurso})
        ' Not approved (9302): stays in year 14 with course 278.
        Assert.Equal({14, 278}, {linha(retido.pk).AnoCurricular, linha(retido.pk).CodigoCurso})
        Assert.Equal("Ensino Secundário, Ciências e Tecnologias", linha(retido.pk).NomeCurso)
        Assert.True(r(retido.pk).Item3.Repetente)
    End Sub

    ''' <summary>
    ''' The expected ages fit 15 September of ano + 1, the year applied for: a January 2078 birth is
    ''' six by then, a December 2078 birth only five.
    ''' </summary>
    <Fact>
    Public Sub Renovacao_PreEscolarE1Ano_PelaIdadeEm15DeSetembro()
        Const ano = 2083
        Dim escola = EscolasDoAgrupamento()(0)
        Dim seis = Aluno("Pré seis anos", nascimento:=#2078-01-10#)
        ' Year 4 of course 480, six by the date: expected in 1.º ano (5, course 521).
        Matricula(seis, ano, 4, escola, 480)
        Dim quatro = Aluno("Pré quatro anos", nascimento:=#2080-06-01#)
        ' Year 3, four by the date: expected at year 1, keeping course 480.
        Matricula(quatro, ano, 3, escola, 480)
        Dim cinco = Aluno("1.º ano cinco anos", nascimento:=#2078-12-01#)
        Matricula(cinco, ano, 5, escola, 521, "Transita")
        Dim sete = Aluno("1.º ano sete anos", nascimento:=#2077-01-01#)
        Matricula(sete, ano, 5, escola, 521, "Transita")

        ' Pre-school (levels 1-4): six at 15 September goes to 1.º ano; no averbamento is asked for.
        Dim r = Renovacoes(ano, 1)
        Assert.Equal({5, 521}, {r(seis).Item3.LinhasCandidatura(0).AnoCurricular, r(seis).Item3.LinhasCandidatura(0).CodigoCurso})
        Assert.Equal({1, 480}, {r(quatro).Item3.LinhasCandidatura(0).AnoCurricular, r(quatro).Item3.LinhasCandidatura(0).CodigoCurso})
        Assert.True(r(seis).Item1 AndAlso r(quatro).Item1)

        ' 1.º ano: a pupil under six at 15 September gets no application.
        r = Renovacoes(ano, 5)
        ' Five by the date: left out of the result entirely rather than flagged.
        Assert.False(r.ContainsKey(cinco))
        ' Seven by the date: a transit from year 5 to 6, keeping course 521.
        Assert.Equal({6, 521}, {r(sete).Item3.LinhasCandidatura(0).AnoCurricular, r(sete).Item3.LinhasCandidatura(0).CodigoCurso})
    End Sub
End Class
