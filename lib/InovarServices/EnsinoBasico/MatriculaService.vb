Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    ''' <summary>
    ''' Groups the enrolment reads. Each method runs one parameterised query through SQL.Q on the
    ''' ENSINOBASICO or Ident database. DaIDMatriculaPeloAnoLectivo is the exception: it hands its
    ''' work to MatriculasNovoLayoutService.
    ''' </summary>
    Public Class MatriculaService

        Public Class LinguaEstrangeira
            Public Property Disciplina As String
        End Class

        Public Class MatriculaAlunoCurso
            Public Property fkCurso As Integer
        End Class

        Public Function VerificarMatriculaTemMoral(pkMatricula As Integer) As Boolean
            ' The upper() call makes an option stored as "emr" or "Emr" count as well. Any single
            ' matching discipline row is enough to answer True.
            Return SQL.Q(BdItem.ENSINOBASICO, "select 1 from M_DisciplinaMatricula where Fk_Matricula = @pk and upper(Opcao) = 'EMR'",
                         SQL.Parameter("pk", pkMatricula)).Rows.Count > 0
        End Function

        ''' <summary>
        ''' The enrolment's foreign languages keyed by option ("LEI", "LEII", ...).
        ''' </summary>
        Public Function GetLinguasEstrangeiras(pkMatricula As Integer) As Dictionary(Of String, LinguaEstrangeira)
            ' The LIKE runs on the upper-cased option, so lower-case "le..." options are picked up
            ' too. The rows come back in Pk_DisciplinaMatricula order, which decides which row
            ' wins in the loop below.
            Dim dt = SQL.Q(BdItem.ENSINOBASICO,
                           "select dm.Opcao, d.NomeExtenso from M_DisciplinaMatricula dm join C_Disciplina d on d.Pk_Disciplina = dm.Fk_Disciplina " &
                           "where dm.Fk_Matricula = @pk and upper(dm.Opcao) like 'LE%' order by dm.Pk_DisciplinaMatricula",
                           SQL.Parameter("pk", pkMatricula))
            Dim result As New Dictionary(Of String, LinguaEstrangeira)
            For Each r As DataRow In dt.Rows
                ' Trim and ToUpper turn "LEI" and " lei " into one key. When two rows share a key,
                ' the later row (higher Pk_DisciplinaMatricula) overwrites the earlier. For
                ' example, rows 10 "LEI" and 12 "lei " leave only the language of row 12.
                result(r.Try("Opcao").Trim().ToUpper()) = New LinguaEstrangeira With {.Disciplina = r.Try("NomeExtenso")}
            Next
            Return result
        End Function

        ''' <summary>
        ''' The course of the enrolment's class; fkCurso 0 when the class has no curricular offer.
        ''' </summary>
        Public Function GetAlunoCurso(pkMatricula As Integer) As MatriculaAlunoCurso
            ' The inner joins drop an enrolment whose class has no curricular offer or no matrix.
            ' Ordering by Pk_OfertaCurricular with limit 1 takes the lowest-numbered offer when a
            ' class has several, so repeated calls give the same course.
            Dim dt = SQL.Q(BdItem.ENSINOBASICO,
                           "select mc.Fk_Curso from M_Matricula m join M_OfertaCurricular oc on oc.Fk_Turma = m.Fk_Turma " &
                           "join C_MatrizCurricular mc on mc.Pk_MatrizCurricular = oc.Fk_MatrizCurricular " &
                           "where m.Pk_Matricula = @pk order by oc.Pk_OfertaCurricular limit 1",
                           SQL.Parameter("pk", pkMatricula))
            ' No row gives fkCurso 0, which callers read as "no curricular offer".
            Return New MatriculaAlunoCurso With {.fkCurso = If(dt.Rows.Count > 0, dt.Rows(0).Try("Fk_Curso", 0), 0)}
        End Function

        ''' <summary>
        ''' The guardian with the postcode of the residence; PK_EncarregadoEducacao 0 when there is none.
        ''' </summary>
        Public Function DaDadosEncarregadoEducacao(fkEncarregadoEducacao As Integer) As DTOEncEducacao
            ' The left join keeps a guardian who has no postcode. An unknown key returns no row at
            ' all.
            Dim dt = SQL.Q(BdItem.Ident,
                           "select ee.Pk_EncarregadoEducacao, ee.Nome, ee.Nif, ee.Residencia, cp.Codigo, cp.CP3, cp.Localidade " &
                           "from D_EncarregadoEducacao ee left join T_Codigos_Postais cp on cp.Pk_CodigoPostal = ee.Fk_CodigoPostal " &
                           "where ee.Pk_EncarregadoEducacao = @pk",
                           SQL.Parameter("pk", fkEncarregadoEducacao))
            ' The DTO's defaults (0 and empty strings) are what the caller gets when the query
            ' found nothing.
            Dim ee As New DTOEncEducacao
            If dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                ee.PK_EncarregadoEducacao = r.Try("Pk_EncarregadoEducacao", 0)
                ee.Nome = r.Try("Nome")
                ee.Nif = r.Try("Nif")
                ee.Residencia = r.Try("Residencia")
                ' The postcode table's Codigo column holds the four-digit part.
                ee.CP4 = r.Try("Codigo")
                ee.CP3 = r.Try("CP3")
                ee.Localidade = r.Try("Localidade")
            End If
            Return ee
        End Function

        ''' <summary>
        ''' The pupil's enrolment in that school year (annulled ones aside), 0 if none.
        ''' </summary>
        Public Function DaIDMatriculaPeloAnoLectivo(pkAluno As Integer, anoLectivo As Integer) As Integer
            ' Passing False leaves out enrolments in situations 2 and 3. Of the rest, the one with
            ' the latest DataMatricula is taken.
            Dim matricula = New MatriculasNovoLayoutService().DaMatriculaETurma(pkAluno, anoLectivo, False)
            Return If(matricula Is Nothing, 0, matricula.Pk_Matricula)
        End Function

    End Class

End Namespace
