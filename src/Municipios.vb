''' <summary>
''' Plain data classes. Reclamacao holds one record with two parallel sets of grouping and school
''' codes and names, suffixed Reclama and Reclamado/Reclamada, plus dates, state and identifiers.
''' ResultadoOperacao pairs a success flag with a message.
''' </summary>
Public Class Reclamacao
    Public Property Id As Integer
    Public Property NumeroDeIdentificacao As String
    Public Property Nome As String
    Public Property CodigoAgrupamentoReclama As Integer
    Public Property CodigoEscolaReclama As Integer
    Public Property NomeEscolaReclama As String
    Public Property NomeAgrupamentoReclama As String
    Public Property CodigoAgrupamentoReclamado As Integer
    Public Property CodigoEscolaReclamada As Integer
    Public Property NomeEscolaReclamada As String
    Public Property NomeAgrupamentoReclamado As String
    Public Property MoradaReclamada As String
    Public Property DataReclamacao As Date
    Public Property Estado As EstadoReclamacao
    Public Property DataEstado As Date
    Public Property AnoLetivo As Integer
    Public Property CodigoMunicipio As Integer
    Public Property IDCandidatura As Integer
End Class

Public Class ResultadoOperacao
    Public Property Sucesso As Boolean
    Public Property Mensagem As String
    ''' <summary>
    ''' The parameterless form leaves Sucesso False and Mensagem Nothing.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(_sucesso As Boolean, _mensagem As String)
        Me.Sucesso = _sucesso
        Me.Mensagem = _mensagem

    End Sub

End Class
