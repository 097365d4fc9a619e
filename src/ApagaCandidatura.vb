''' <summary>
''' Plain container of five settable values, with no constructor logic or validation.
''' </summary>
Public Class ApagaCandidatura

    Public Property CodigoAgrupamento As Integer
    Public Property AnoLetivo As Integer
    Public Property NumeroIdentificacao As String
    Public Property AnoCurricular As Integer
    Public Property LoginInovar As String


End Class
