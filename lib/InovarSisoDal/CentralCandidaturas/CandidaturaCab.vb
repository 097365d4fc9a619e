Namespace InovarSisoDal.CentralCandidaturas

    ''' <summary>
    ''' Header of one application held by the municipality's central server, with its preference
    ''' lines. Exchanged as JSON: property names are the wire names.
    ''' </summary>
    Public Class CandidaturaCab
        Public Property Id As Integer
        Public Property NumeroDeIdentificacao As String
        Public Property NomeAluno As String
        Public Property AnoLetivo As Integer
        Public Property CodigoMunicipio As Integer
        Public Property CodigoAgrupamentoMISIEnvio As Integer
        Public Property CodigoAgrupamentoAnoAnterior As Integer
        Public Property CodigoEscolaAnoAnterior As Integer
        Public Property CodAnoAnterior As Integer
        Public Property ImportadaDoPortal As Boolean
        Public Property IdMatriculaDoPortal As String
        Public Property CandidaturaManual As Boolean
        Public Property CandidaturaHash As String
        Public Property IdExterno As Integer
        Public Property PkAluno As Integer
        Public Property Processo As Integer
        Public Property NeeCei As Boolean
        Public Property NeeReduzTurma As Boolean
        Public Property NEEDeclarado As Boolean
        Public Property DataNascimento As DateTime
        Public Property MoaradaAluno As String
        Public Property CodigoPostalAluno As String
        Public Property LocalidadeAluno As String
        Public Property PaiNome As String
        Public Property PaiApelido As String
        Public Property MaeNome As String
        Public Property MaeApelido As String
        Public Property NomeEncEduc As String
        Public Property TipoDocIDEncEduc As Integer
        Public Property DocumentoIDEncEduc As String
        Public Property TelemovelEncEduc As String
        Public Property EmailEncEduc As String
        ''' <summary>0 other, 1 father, 2 mother.</summary>
        Public Property ParentescoEncEduc As Integer
        Public Property MoaradaResidenciaEncEduc As String
        Public Property CodigoPostalResidenciaEncEduc As String
        Public Property LocalidadeResidenciaEncEduc As String
        Public Property MoaradaTrabalhoEncEduc As String
        Public Property CodigoPostalTrabalhoEncEduc As String
        Public Property LocalidadeTrabalhoEncEduc As String
        Public Property EncarregadoDelegadoNaoResidente As Boolean
        Public Property MilitarAtivoEncEduc As Boolean
        Public Property Repetente As Boolean
        Public Property PaisEstudantesMenores As Boolean
        Public Property ExcluidaDaSeriacao As Boolean
        Public Property JustificacaoDaExclusao As String
        Public Property EscalaoAbonoFamilia As Integer
        Public Property CandidaturaTardia As Boolean
        Public Property Proveniencia As String
        Public Property CorrigidaPeloInovarAlunos As Boolean
        Public Property Anotacoes As String
        ''' <summary>
        ''' Preference lines of the application. TemAreaNoutraLinha and the six TenhoAreaDefinida
        ''' helpers read only this list, so they see just the lines loaded here. If it is ever set
        ''' to Nothing, those helpers throw ArgumentNullException from Any.
        ''' </summary>
        Public Property LinhasCandidatura As List(Of CandidaturaLinha)

        ''' <summary>
        ''' Starts with an empty line list, so a header built in code answers every
        ''' TenhoAreaDefinida query with False until lines are added.
        ''' </summary>
        Public Sub New()
            LinhasCandidatura = New List(Of CandidaturaLinha)
        End Sub

        ''' <summary>
        ''' The three GetMoradaCompleta methods differ only in which three properties they hand to
        ''' MoradaCompleta: the student's address, or the guardian's home or work address.
        ''' </summary>
        Public Function GetMoradaCompletaResidenciaAluno() As String
            Return MoradaCompleta(MoaradaAluno, CodigoPostalAluno, LocalidadeAluno)
        End Function

        Public Function GetMoradaCompletaResidenciaEncEdu() As String
            Return MoradaCompleta(MoaradaResidenciaEncEduc, CodigoPostalResidenciaEncEduc, LocalidadeResidenciaEncEduc)
        End Function

        Public Function GetMoradaCompletaTrabalhoEncEdu() As String
            Return MoradaCompleta(MoaradaTrabalhoEncEduc, CodigoPostalTrabalhoEncEduc, LocalidadeTrabalhoEncEduc)
        End Function

        ' "morada, código postal localidade", leaving out the empty parts.
        Private Shared Function MoradaCompleta(morada As String, codigoPostal As String, localidade As String) As String
            ' Postal code and town are trimmed and joined by one space, dropping any that is
            ' Nothing, empty or blank. For example, codigoPostal " X " with localidade "" gives
            ' "X", and both blank give "".
            Dim cp = String.Join(" ", {codigoPostal, localidade}.Where(Function(x) Not String.IsNullOrWhiteSpace(x)).Select(Function(x) x.Trim()))
            ' The street part and that result are joined by ", " with the same filtering, so an
            ' empty piece leaves no stray comma. Morada "A" with cp "X Y" gives "A, X Y", a blank
            ' morada gives "X Y", and all blank give "".
            Return String.Join(", ", {morada, cp}.Where(Function(x) Not String.IsNullOrWhiteSpace(x)).Select(Function(x) x.Trim()))
        End Function

        ' True when a line other than preference `ordem` (of agrupamento `codAgrupamento` when
        ' given) holds the area of influence of the address read by `sit`.
        Private Function TemAreaNoutraLinha(ordem As Integer, codAgrupamento As Integer?, sit As Func(Of CandidaturaLinha, Integer)) As Boolean
            Return LinhasCandidatura.Any(Function(l) l.OrdemPreferencia <> ordem AndAlso
                                             (Not codAgrupamento.HasValue OrElse l.CodigoAgrupamento = codAgrupamento.Value) AndAlso
                                             sit(l) = SitsInfluencia.Influencia)
        End Function

        ''' <summary>
        ''' Searches lines of every agrupamento because it passes Nothing. Each pair of public
        ''' methods hands TemAreaNoutraLinha a selector for one of the line's three SitInfluencia
        ''' properties: guardian's work, guardian's residence or student's address.
        ''' </summary>
        Public Function TenhoAreaDefinidaMoradaTrabalhoEENoutraPreferencia(ordem As Integer) As Boolean
            Return TemAreaNoutraLinha(ordem, Nothing, Function(l) l.SitInfluenciaMoradaTrabalhoEncEduc)
        End Function

        ''' <summary>
        ''' Passing the code makes TemAreaNoutraLinha also require CodigoAgrupamento to equal it, so
        ''' a line in another agrupamento holding the area does not count.
        ''' </summary>
        Public Function TenhoAreaDefinidaMoradaTrabalhoEENoutraPreferenciaNoAgrupamento(ordem As Integer, codAgrupamento As Integer) As Boolean
            Return TemAreaNoutraLinha(ordem, codAgrupamento, Function(l) l.SitInfluenciaMoradaTrabalhoEncEduc)
        End Function

        Public Function TenhoAreaDefinidaMoradaResidenciaEENoutraPreferencia(ordem As Integer) As Boolean
            Return TemAreaNoutraLinha(ordem, Nothing, Function(l) l.SitInfluenciaMoradaResidenciaEncEduc)
        End Function

        Public Function TenhoAreaDefinidaMoradaResidenciaEENoutraPreferenciaNoAgrupamento(ordem As Integer, codAgrupamento As Integer) As Boolean
            Return TemAreaNoutraLinha(ordem, codAgrupamento, Function(l) l.SitInfluenciaMoradaResidenciaEncEduc)
        End Function

        Public Function TenhoAreaDefinidaMoradaAlunoNoutraPreferencia(ordem As Integer) As Boolean
            Return TemAreaNoutraLinha(ordem, Nothing, Function(l) l.SitInfluenciaMoradaAluno)
        End Function

        Public Function TenhoAreaDefinidaMoradaAlunoNoutraPreferenciaNoAgrupamento(ordem As Integer, codAgrupamento As Integer) As Boolean
            Return TemAreaNoutraLinha(ordem, codAgrupamento, Function(l) l.SitInfluenciaMoradaAluno)
        End Function

    End Class

End Namespace
