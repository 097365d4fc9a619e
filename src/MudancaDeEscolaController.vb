''' <summary>
''' Moves students' application lines from one school to another and reports the result to a remote
''' service. The list of schools is loaded when the controller is created. The applications are
''' supplied through SetCandidaturas, which must be called before any method that reads them.
''' GetCandidaturasDaEscola records the source school in codEscolaInicial. SetEscolaNova later uses
''' that stored code to find the line it moves, so the source school must be queried before the
''' move.
''' </summary>
Public Class MudancaDeEscolaController
    ''' <summary>
    ''' This runs on every instantiation and loads the schools for the session's school.
    ''' </summary>
    Dim lEscolas As List(Of InovarServices.GLOBAL_.Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo) = (New InovarServices.GLOBAL_.EscolaService).DaListaEscolaAgrupamento(SessionHelper.IdEscola, True)
    Dim lCandidaturas As List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab)
    ''' <summary>
    ''' This stays zero until GetCandidaturasDaEscola runs, and SetEscolaNova then finds no matching
    ''' lines.
    ''' </summary>
    Dim codEscolaInicial As Integer
    Public Function GetListaEscolas(ByVal origem As Boolean) As Dictionary(Of Integer, String)
        If origem = True Then
            ' This collects the distinct school codes that appear on any line of the loaded
            ' applications.
            Dim filtroEscolas = lCandidaturas.SelectMany(Function(x) x.LinhasCandidatura).Select(Function(x) x.CodigoEscola).Distinct
            ' Only those schools are kept; for example, lines naming 101 and 205 yield just those
            ' two entries. ToDictionary throws if two schools share a code.
            Return lEscolas.Where(Function(x) filtroEscolas.Contains(CInt(x.CodigoEscolaMISI))).ToDictionary(Function(x) CInt(x.CodigoEscolaMISI), Function(f) f.NomeEscola)
        Else
            ' Without the origin filter, every loaded school is returned.
            Return lEscolas.ToDictionary(Function(x) CInt(x.CodigoEscolaMISI), Function(f) f.NomeEscola)
        End If
    End Function
    Public Sub SetCandidaturas(ByVal candidaturas As List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab))
        lCandidaturas = candidaturas
    End Sub
    Public Function GetCandidaturasDaEscola(codMisi As Integer) As List(Of CandidaturaCab)
        ' This is remembered as the source school for the next SetEscolaNova call.
        codEscolaInicial = codMisi

        Dim resultado As New List(Of CandidaturaCab)

        ' Each application with a line for this school yields exactly one summary row.
        For Each candidatura In lCandidaturas.Where(Function(x) x.LinhasCandidatura.Any(Function(x1) x1.CodigoEscola = codMisi))
            Dim pref As Integer = 0
            Dim linha = candidatura.LinhasCandidatura.Find(Function(x) x.CodigoEscola = codMisi)

            If Not linha Is Nothing Then
                ' With lines for 101 (preference 1) and 205 (preference 2), querying 205 gives
                ' Preferencia 2.
                pref = linha.OrdemPreferencia
            End If

            resultado.Add(New CandidaturaCab With {.Id = candidatura.Id, .NumIdent = candidatura.NumeroDeIdentificacao, .Nome = candidatura.NomeAluno, .Preferencia = pref})

        Next
        Return resultado

    End Function
    Public Sub SetEscolaNova(ByVal lista As List(Of CandidaturaCab), codMisi As Integer)
        For Each alunoNaEscola In lista
            Dim numIdent = alunoNaEscola.NumIdent
            ' Students are matched by identification number, and the first application found is
            ' used.
            Dim candidatura = Me.lCandidaturas.Find(Function(x) x.NumeroDeIdentificacao = numIdent)

            If Not candidatura Is Nothing Then
                ' The line is looked up by the stored source school, not by the new codMisi.
                Dim linha = candidatura.LinhasCandidatura.Find(Function(x) x.CodigoEscola = codEscolaInicial)

                If Not linha Is Nothing Then
                    Dim DadosDaLinhaDaCandidatura As New DadosDaLinhaDaCandidatura
                    DadosDaLinhaDaCandidatura.Fk_CandidaturasCab = candidatura.Id
                    DadosDaLinhaDaCandidatura.AnoCurricular = linha.AnoCurricular
                    DadosDaLinhaDaCandidatura.AnoLetivo = candidatura.AnoLetivo
                    DadosDaLinhaDaCandidatura.CodigoCurso = linha.CodigoCurso
                    DadosDaLinhaDaCandidatura.NomeCurso = linha.NomeCurso
                    ' The new school replaces the code, and the previous one is kept in
                    ' CodigoEscolaAntiga.
                    DadosDaLinhaDaCandidatura.CodigoEscola = codMisi
                    DadosDaLinhaDaCandidatura.CodigoEscolaAntiga = linha.CodigoEscola
                    DadosDaLinhaDaCandidatura.CodigoMunicipio = SharedFunctions.GetCodMunicipio()
                    DadosDaLinhaDaCandidatura.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento()
                    DadosDaLinhaDaCandidatura.AnosEscolariedadeDosIrmaos = linha.AnosFreqIrmaos
                    DadosDaLinhaDaCandidatura.NomeDosIrmaos = linha.NomesIrmaos
                    DadosDaLinhaDaCandidatura.IPSS = linha.FrequentouIpssDaArea
                    DadosDaLinhaDaCandidatura.TemIrmaoNaEscola = linha.TemIrmaosNaEscola
                    DadosDaLinhaDaCandidatura.Disciplinas = linha.DisciplinasDesejadas


                    ' One update request is sent per matched student.
                    CentralCandidaturasService.EnviaCandidaturas(candidatura.CodigoMunicipio, candidatura.AnoLetivo, SharedFunctions.GetCodAgrupamento(), DadosDaLinhaDaCandidatura, "/api/candidaturas/AtualizaDadosDaLinhaDaCandidatura", "")
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' This row type is returned by GetCandidaturasDaEscola and fed back to SetEscolaNova, which
    ''' reads only NumIdent.
    ''' </summary>
    Public Class CandidaturaCab
        Public Property Id As Integer
        Public Property NumIdent As String
        Public Property Nome As String
        Public Property Preferencia As Integer
    End Class

End Class
