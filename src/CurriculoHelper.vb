' Finds a student's latest course code: the process number gives the student key in one database,
' then enrolments in another are read newest first, returning 0 when none exist.
Imports InovarMais.Core
Imports System.Linq

Public Class CurriculoHelper
    Public Shared Function GetUltimoCursoDoAluno(processo As Integer) As Integer
        ' An unknown process number yields no row, so Rows(0) throws here rather than returning 0.
        Dim pk_Aluno As Integer = SQL.Q(SQL.Base.Alunos_Aveiro, "select pk_identaluno from i_identaluno where numeroprocesso = " & processo.ToString).Rows(0)(0)
        Dim query As String = "select Codigo_Interno from C_Curso join C_MatrizCurricular on PK_Curso = FK_Curso join M_OfertaCurricular oc on PK_MatrizCurricular = FK_MatrizCurricular join m_turma t on oc.fk_turma = pk_turma join m_matricula m on pk_turma = m.fk_turma where FK_Aluno = " & pk_Aluno & " order by DataMatricula desc"
        Dim DT As DataTable = SQL.Q(SQL.Base.InovarSisoDal, query)
        If DT.Rows.Count = 0 Then
            Return 0
        End If
        Return DT.Rows(0)(0)
    End Function


End Class
