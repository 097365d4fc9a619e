''' <summary>
''' Plain data holder of six string properties with no logic, so each one starts as Nothing.
''' </summary>
Public Class CandidaturasInterMunicipais

    Public Property NrsIdetificacao() As String
    Public Property NomeAluno() As String
    Public Property NomeEncarregado() As String
    Public Property OrdemPreferencia() As String
    Public Property MunicipioFora() As String
    Public Property AgrupamentoFora() As String
End Class
