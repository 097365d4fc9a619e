Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    Public Class MatriculasNovoLayoutService

        ''' <summary>
        ''' The pupil's latest enrolment in that school year with its class; Nothing when there is none.
        ''' Enrolments annulled or excluded (situations 2 and 3) count only with incluirAnuladas.
        ''' </summary>
        Public Function DaMatriculaETurma(pkAluno As Integer, anoLectivo As Integer, incluirAnuladas As Boolean) As DTOMatriculaTurma
            ' Casting @incluirAnuladas inside the SQL lets one query text serve both cases. When
            ' it is true, the OR holds for every row; when false, only situations other than 2 and
            ' 3 pass. Rows are ordered newest DataMatricula first, with null dates last and ties
            ' broken by the highest Pk_Matricula.
            Dim dt = SQL.Q(BdItem.ENSINOBASICO,
                           "select m.Pk_Matricula, t.Fk_Escola, m.Cei, m.ReduzTurma from M_Matricula m join M_Turma t on t.Pk_Turma = m.Fk_Turma " &
                           "where m.Fk_Aluno = @aluno and t.AnoLectivo = @ano " &
                           "and (cast(@incluirAnuladas as boolean) or m.Fk_SituacaoDaMatricula not in (2, 3)) " &
                           "order by m.DataMatricula desc nulls last, m.Pk_Matricula desc limit 1",
                           SQL.Parameter("aluno", pkAluno), SQL.Parameter("ano", anoLectivo), SQL.Parameter("incluirAnuladas", incluirAnuladas))
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            ' ReduzTurma is read as a number, and only the value 1 sets RedutorTurma.
            Return New DTOMatriculaTurma With {
                .Pk_Matricula = r.Try("Pk_Matricula", 0),
                .Fk_Escola = r.Try("Fk_Escola", 0),
                .CEI = r.Try("Cei", False),
                .RedutorTurma = r.Try("ReduzTurma", 0) = 1}
        End Function

    End Class

End Namespace
