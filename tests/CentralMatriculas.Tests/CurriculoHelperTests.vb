Imports InovarMais.Core

' CurriculoHelper.GetUltimoCursoDoAluno against the database, with rows each test inserts.
Public Class CurriculoHelperTests

    ''' <summary>A pupil with the process number, enrolled in a class of the course on each date given.</summary>
    Private Shared Sub Aluno(processo As Integer, ParamArray matriculas As (curso As Integer, data As Date)())
        ' Removes any earlier pupil with this process, so the lookup finds only the new one.
        Db.Exec("delete from i_identaluno where numeroprocesso = @v0", processo)
        Dim pkAluno = Insert("insert into i_identaluno (numeroprocesso, nome) values (@v0, 'Aluno')", processo)
        ' Each enrolment gets its own course, matrix, class and curricular offer, so the chain
        ' from enrolment to course leads to exactly that course.
        For Each m In matriculas
            Dim pkCurso = Insert("insert into c_curso (codigo_interno) values (@v0)", m.curso)
            Dim pkMatriz = Insert("insert into c_matrizcurricular (fk_curso) values (@v0)", pkCurso)
            ' The class's school year is the year of the enrolment date.
            Dim pkTurma = Insert("insert into m_turma (anolectivo, designacao) values (@v0, 'T')", m.data.Year)
            Insert("insert into m_ofertacurricular (fk_turma, fk_matrizcurricular) values (@v0, @v1)", pkTurma, pkMatriz)
            Insert("insert into m_matricula (fk_aluno, fk_turma, datamatricula) values (@v0, @v1, @v2)", pkAluno, pkTurma, m.data)
        Next
    End Sub

    <Fact>
    Public Sub UltimoCurso_EDoCursoDaMatriculaMaisRecente()
        ' Dates are given out of order: 5102 wins as the latest date, not 5103 as the last
        ' inserted.
        Aluno(990001, (5101, #2024-09-10#), (5102, #2025-09-08#), (5103, #2023-09-12#))
        Assert.Equal(5102, CurriculoHelper.GetUltimoCursoDoAluno(990001))
    End Sub

    ''' <summary>
    ''' A known pupil with no enrolment gives 0; a process with no pupil row throws.
    ''' </summary>
    <Fact>
    Public Sub UltimoCurso_SemMatriculaDaZeroEProcessoDesconhecidoFalha()
        Aluno(990002)
        Assert.Equal(0, CurriculoHelper.GetUltimoCursoDoAluno(990002))
        Db.Exec("delete from i_identaluno where numeroprocesso = @v0", 990003)
        Assert.ThrowsAny(Of Exception)(Function() CurriculoHelper.GetUltimoCursoDoAluno(990003))
    End Sub
End Class
