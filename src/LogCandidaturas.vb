''' <summary>
''' Plain data holder with no logic; AnoLetivo is a string here, while the curricular year carries
''' both an Int32 code and a string.
''' </summary>
Public Class LogCandidaturas
    Public Property CodigoMunicipio As Int32
    Public Property CodigoAgrupamento As Int32
    Public Property Tipo As Int32
    Public Property Agrupamento As String
    Public Property DescricaoDoLog As String
    Public Property LoginInovar As String
    Public Property AnoLetivo As String
    Public Property CodAnoCurricular As Int32
    Public Property AnoCurricular As String
End Class
