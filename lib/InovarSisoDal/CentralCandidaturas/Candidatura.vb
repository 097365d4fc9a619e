Namespace InovarSisoDal.CentralCandidaturas

    ''' <summary>An application as a record of the central's own database (only the central reaches it).</summary>
    Public Class Candidatura
        Public Property Id As Integer
        Public Property Linhas As New List(Of CandidaturaLinha)
    End Class

    ''' <summary>
    ''' The central's own database service. That database lives on the municipality's server and
    ''' is not reachable from a school: every call says so.
    ''' </summary>
    Public Class MunicipioSISOService

        Public Shared Function GetAlunosComCandidaturasEmDuplicado(anoLetivo As Integer) As List(Of Integer)
            Throw SemAcesso()
        End Function

        Public Shared Function GetRegistosAlunos(anoLetivo As Integer, codAluno As Integer) As List(Of Candidatura)
            Throw SemAcesso()
        End Function

        Public Shared Sub Save(candidatura As Candidatura)
            Throw SemAcesso()
        End Sub

        Public Shared Sub Delete(candidatura As Candidatura)
            Throw SemAcesso()
        End Sub

        Private Shared Function SemAcesso() As Exception
            Return New NotSupportedException("A base de dados da central municipal só é acessível no servidor do município.")
        End Function

    End Class

End Namespace
