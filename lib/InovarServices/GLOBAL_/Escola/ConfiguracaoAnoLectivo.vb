Namespace InovarServices.GLOBAL_.Escola.Agrupamento.DTO

    ''' <summary>
    ''' One school of the agrupamento.
    ''' </summary>
    Public Class ConfiguracaoAnoLectivo
        Public Property CodigoEscolaMISI As String
        Public Property NomeEscola As String
    End Class

End Namespace
