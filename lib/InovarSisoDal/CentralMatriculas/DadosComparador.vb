Namespace InovarSisoDal.CentralMatriculas

    ''' <summary>Request of the central's comparator: the applicants of one school and year to compare.</summary>
    Public Class DadosComparador
        Public Property AnoLetivo As Integer
        Public Property AnoCurricular As Integer
        Public Property CodigoEscola As Integer
        Public Property CodigoMunicipio As Integer
        Public Property Alunos As List(Of AlunosComparador)

        Public Sub New()
            Alunos = New List(Of AlunosComparador)
        End Sub
    End Class

    Public Class AlunosComparador
        Public Property CodigoInterno As String
        Public Property NIF As String
    End Class

End Namespace
