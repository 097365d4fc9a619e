''' <summary>
''' Holds values only, with no validation or logic, so every Int32 property reads 0 and every String
''' reads Nothing until assigned.
''' </summary>
Public Class DadosDaLinhaDaCandidatura
    Public Property Fk_CandidaturasCab As Int32
    Public Property AnoLetivo As Int32
    Public Property AnoCurricular As Int32
    Public Property CodigoMunicipio As Int32
    Public Property CodigoEscola As Int32
    Public Property CodigoEscolaAntiga As Int32
    Public Property CodigoAgrupamento As Int32
    Public Property CodigoCurso As Int32
    Public Property NomeCurso As String
    ''' <summary>
    ''' Disciplinas starts as an empty list, while ProcessosDosIrmaos has no initializer and may be
    ''' Nothing.
    ''' </summary>
    Public Property Disciplinas As List(Of String) = New List(Of String)()
    Public Property IPSS As Boolean
    ''' <summary>
    ''' Nothing in the class ties TemIrmaoNaEscola to the sibling fields below; each is set
    ''' independently.
    ''' </summary>
    Public Property TemIrmaoNaEscola As Boolean
    Public Property AnosEscolariedadeDosIrmaos As String
    Public Property NomeDosIrmaos As String
    Public Property ProcessosDosIrmaos As List(Of Int32)
    ''' <summary>
    ''' DisciplinasDeOpcaoSuportadas is not checked against Disciplinas here.
    ''' </summary>
    Public Property DisciplinasDeOpcaoSuportadas As Boolean
    Public Property MudancaCurso As Boolean
    Public Property IntegraUnidadeELI As Boolean
End Class
