Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared

Namespace InovarServices.MatriculaQuestionarios

    ''' <summary>
    ''' The guardian's addresses from the enrolment questionnaire, as typed: postcode and locality in one text.
    ''' </summary>
    Public Class MatriculaDadosEncEdu
        Public Property Morada As String
        Public Property CodPostal As String
        Public Property MoradaTrabalho As String
        Public Property CodPostalTrabalho As String
    End Class

    Public Class MatriculasDadosExtra_Service

        ''' <summary>
        ''' The pupil's record of that school year; an empty one when there is none.
        ''' </summary>
        Public Shared Function GetRegistoDadosEE(pkAluno As Integer, anoLectivo As Integer) As MatriculaDadosEncEdu
            Dim registo As MatriculaDadosEncEdu = Nothing
            If GetRegistoDadosEE({pkAluno}, anoLectivo).TryGetValue(pkAluno, registo) Then Return registo
            Return New MatriculaDadosEncEdu
        End Function

        ''' <summary>
        ''' The records of that school year by pupil; pupils with none are left out. The latest record wins.
        ''' </summary>
        Public Shared Function GetRegistoDadosEE(pksAlunos As IEnumerable(Of Integer), anoLectivo As Integer) As Dictionary(Of Integer, MatriculaDadosEncEdu)
            Dim result As New Dictionary(Of Integer, MatriculaDadosEncEdu)
            Dim ids = pksAlunos.Distinct().ToList()
            If ids.Count = 0 Then Return result

            Dim parametros = ids.Select(Function(id, i) SQL.Parameter("a" & i, id)).ToList()
            parametros.Add(SQL.Parameter("ano", anoLectivo))
            Dim dt = SQL.Q(BdItem.ENSINOBASICO,
                           "select Fk_Aluno, Morada, CodPostal, MoradaTrabalho, CodPostalTrabalho from M_MatriculaDadosEncEdu " &
                           "where AnoLectivo = @ano and Fk_Aluno in (" & String.Join(", ", ids.Select(Function(id, i) "@a" & i)) & ") " &
                           "order by Pk_MatriculaDadosEncEdu",
                           parametros.ToArray())
            For Each r As DataRow In dt.Rows
                result(r.Try("Fk_Aluno", 0)) = New MatriculaDadosEncEdu With {
                    .Morada = r.Try("Morada"),
                    .CodPostal = r.Try("CodPostal"),
                    .MoradaTrabalho = r.Try("MoradaTrabalho"),
                    .CodPostalTrabalho = r.Try("CodPostalTrabalho")}
            Next
            Return result
        End Function

    End Class

End Namespace
