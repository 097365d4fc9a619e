Imports CentralMatriculas.Tests.Escolaridade
' PesquisaIrmaosService against the database: the surname search over the year's regular and vocational
' enrolments (school year 2084, which only these tests use), and the look-up of one pupil.
Public Class PesquisaIrmaosServiceTests

    Private Const Ano = 2084

    Private Shared Function Inscrito(nome As String, processo As Integer, fkAno As Integer, Optional nomeEE As String = Nothing,
                                     Optional ano_ As Integer = Ano, Optional situacao As Integer = 1) As Integer
        Db.Exec("insert into d_nomeanoescolar values (@v0, @v1, @v1) on conflict do nothing", fkAno, fkAno.ToString())
        Dim ee = If(nomeEE Is Nothing, 0, Db.Insert("insert into d_encarregadoeducacao (nome) values (@v0)", nomeEE))
        Dim pk = Aluno(nome, processo)
        Matricula(pk, ano_, fkAno, situacao:=situacao, ee:=ee)
        Return pk
    End Function

    ''' <summary>A pupil enrolled in the vocational database (class, offer, shift, enrolment line).</summary>
    Private Shared Sub InscritoProfissional(nome As String, processo As Integer, fkAno As Integer)
        Db.Exec("insert into d_nomeanoescolar values (@v0, @v1, @v1) on conflict do nothing", fkAno, fkAno.ToString())
        Dim turma = Db.Insert("insert into profissional.m_turma (anolectivo, fk_ano, designacao) values (@v0, @v1, 'P')", Ano, fkAno)
        Dim oferta = Db.Insert("insert into profissional.m_ofertacurricular (fk_turma) values (@v0)", turma)
        Dim turno = Db.Insert("insert into profissional.m_ofertaturno (fk_ofertacurricular) values (@v0)", oferta)
        Dim m = Db.Insert("insert into profissional.m_matricula (fk_aluno, fk_situacaomatricula) values (@v0, 1)", Aluno(nome, processo))
        Db.Insert("insert into profissional.m_linhamatricula (fk_ofertaturno, fk_matricula) values (@v0, @v1)", turno, m)
    End Sub

    Private Shared Sub LimpaProfissional()
        Db.Exec("truncate profissional.m_turma, profissional.m_ofertacurricular, profissional.m_ofertaturno, profissional.m_matricula, profissional.m_linhamatricula")
    End Sub

    Private Shared Function Processos(apelidos As String(), apelidosEE As String()) As Integer()
        Return PesquisaIrmaosService.SearchForStudent(Ano, 0, apelidos.ToList(), apelidosEE.ToList()).Select(Function(i) i.Processo).ToArray()
    End Function

    <Fact>
    Public Sub SearchForStudent_ApelidosSemAcentosNemCaixaDoAlunoOuDoEE()
        Inscrito("João Gonçalves Simões", 6001, 10, "Maria Simões")
        Inscrito("Ana GONCALVES Simoes", 6002, 11)
        Inscrito("Rui Simões Pereira", 6003, 11)
        Inscrito("Pedro Marques", 6004, 10, "Helena da Costa")
        Inscrito("Tiago Ferreira", 6005, 10, "Paula Lima")
        Inscrito("Luís Simões", 6006, 13)
        Inscrito("Sofia Simões", 6008, 10, ano_:=Ano - 1)
        Inscrito("Carla Simões", 6009, 10, situacao:=3)
        LimpaProfissional()
        Try
            ' Any surname of either list in the pupil's name, or all the guardian's in the guardian's; each pupil once.
            ' With no year from 10.º up (max below 14), pupils of year id 13 are left out.
            Assert.Equal({6001, 6002, 6003, 6004}, Processos({"Gonçalves", "Simões"}, {"Costa"}).OrderBy(Function(p) p))

            ' A vocational 11.º ano raises the maximum: year id 13 is kept.
            InscritoProfissional("Marta Simões", 6007, 15)
            Assert.Equal({6001, 6002, 6003, 6006, 6007}, Processos({"simoes"}, {}).OrderBy(Function(p) p))
            ' The guardian's surnames alone.
            Assert.Equal({6005}, Processos({}, {"Lima"}))
        Finally
            LimpaProfissional()
        End Try
    End Sub

    <Fact>
    Public Sub GetStudent_RegularDepoisProfissionalSenaoNothing()
        Dim pk = Inscrito("Inês Teixeira", 6101, 10, "Rosa Teixeira")
        LimpaProfissional()
        Try
            InscritoProfissional("Duarte Neves", 6102, 15)
            Dim irmao = PesquisaIrmaosService.GetStudent(6101, Ano)
            Assert.Equal({"Inês Teixeira", "Rosa Teixeira"}, {irmao.Nome, irmao.EE})
            Assert.Equal({pk, 10}, {irmao.IdAluno, irmao.IdAno})
            Assert.Equal(15, PesquisaIrmaosService.GetStudent(6102, Ano).IdAno)
            Assert.Null(PesquisaIrmaosService.GetStudent(6101, Ano - 1))
            Assert.Equal({6101, 10}, {PesquisaIrmaosService.GetStudentByFKAluno(pk, Ano).Processo, PesquisaIrmaosService.GetStudentByFKAluno(pk, Ano).IdAno})
        Finally
            LimpaProfissional()
        End Try
    End Sub
End Class
