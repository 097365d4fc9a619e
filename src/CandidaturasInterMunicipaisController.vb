' Finds the applications whose preference lines cross into another municipality and sorts them
' into two lists for one school grouping. The constructor filters the applications, loads grouping
' and municipality names from the database, and then runs Processar. Processar takes each line
' outside the municipality and asks ProcessaEntrada and ProcessaSaida whether the neighbouring
' preference belongs to the grouping itself. Each match becomes a CandidaturasInterMunicipais row
' built by CriaObjecto, which looks up display names in the two dictionaries, so both loaders must
' run before Processar.
Imports InovarSisoDal.CentralCandidaturas
Imports InovarDal.DALMISI
Imports InovarMais.Core.Extensions.Data

Public Class CandidaturasInterMunicipaisController


    ''' <summary>
    ''' Working set of applications with at least one line outside the municipality itself; it is
    ''' emptied at the end of the constructor.
    ''' </summary>
    Private Property Candidaturas As List(Of CandidaturaCab)
    ''' <summary>
    ''' Lines outside the municipality whose preceding preference is the grouping itself. It stays
    ''' Nothing when no application qualifies, because the constructor exits before Processar
    ''' creates it.
    ''' </summary>
    Public Property CandidaturasParaFora As List(Of CandidaturasInterMunicipais)
    ''' <summary>
    ''' Lines outside the municipality whose following preference is the grouping itself; also
    ''' Nothing when no application qualifies.
    ''' </summary>
    Public Property CandidaturasDeFora As List(Of CandidaturasInterMunicipais)
    ''' <summary>
    ''' Maps a school or grouping code to its display name, filled from three database sources.
    ''' </summary>
    Private Agrupamentos As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Keyed by the municipality code text as stored; lookups first pad the numeric code to four
    ''' digits.
    ''' </summary>
    Private Municipios As Dictionary(Of String, String)
    Private CodigoMunicipio As Integer
    Private CodigoAgrupamento As Integer
    Public Sub New(ByVal _candidaturas As List(Of CandidaturaCab), ByVal _codigoMunicipio As Integer, ByVal _codigoAgrupamento As Integer)
        CodigoMunicipio = _codigoMunicipio
        CodigoAgrupamento = _codigoAgrupamento


        Candidaturas = (From candidatura In _candidaturas
                       Where candidatura.LinhasCandidatura.Any(Function(x) x.CodigoMunicipio <> CodigoMunicipio)
                       Select candidatura).ToList()

        ' Skips all database loads when no application leaves the municipality.
        If Candidaturas.Count = 0 Then
            Exit Sub
        End If

        CarregarAgrupamentos()
        CarregarMunicipios()
        Processar()
        Candidaturas.Clear()
    End Sub

    Private Sub CarregarAgrupamentos()
        Agrupamentos = New Dictionary(Of Integer, String)()

        ' The three loads share one dictionary: schools with no grouping id, then private schools,
        ' then groupings. A later row overwrites an earlier one that has the same code.
        Dim dt As DataTable = DB.Select(Escolas_Misi.Columns.Cod_Escola & " Codigo", Escolas_Misi.Columns.Nome & " Nome").From(Escolas_Misi.Schema).Where(Escolas_Misi.Columns.Agrup_Id).IsNull().ExecuteDataSet().Tables(0)
        CarregaDicionarioAgrupamento(dt, Agrupamentos)
        dt.Rows.Clear()

        dt = DB.Select(EscolasPrivado_Misi.Columns.Codigo, EscolasPrivado_Misi.Columns.Designacao & " Nome").From(EscolasPrivado_Misi.Schema).ExecuteDataSet().Tables(0)
        CarregaDicionarioAgrupamento(dt, Agrupamentos)
        dt.Rows.Clear()

        dt = DB.Select(Agrupamentos_Misi.Columns.Cod_Agrupamento & " Codigo", Agrupamentos_Misi.Columns.Nome_Agrupamento & " Nome").From(Agrupamentos_Misi.Schema).ExecuteDataSet().Tables(0)
        CarregaDicionarioAgrupamento(dt, Agrupamentos)
    End Sub

    Private Sub CarregaDicionarioAgrupamento(ByVal dt As DataTable, ByRef dic As Dictionary(Of Integer, String))
        For Each dr As DataRow In dt.Rows
            Dim _id As Integer = 0
            ' A code that does not parse as an integer leaves _id at 0, so all such rows collide
            ' on key 0.
            Integer.TryParse(dr.Try("Codigo"), _id)

            dic(_id) = dr.Try("Nome")
        Next

    End Sub

    Private Sub CarregarMunicipios()
        Municipios = New Dictionary(Of String, String)
        Dim dt As DataTable = DB.Select(Concelhos_Misi.Columns.CodConc, Concelhos_Misi.Columns.Concelho).From(Concelhos_Misi.Schema).ExecuteDataSet().Tables(0)
        For Each dr As DataRow In dt.Rows
            ' Add throws if the table repeats a municipality code.
            Municipios.Add(dr.Try(Concelhos_Misi.Columns.CodConc), dr.Try(Concelhos_Misi.Columns.Concelho))
        Next
    End Sub

    Private Sub Processar()
        CandidaturasParaFora = New List(Of CandidaturasInterMunicipais)()
        CandidaturasDeFora = New List(Of CandidaturasInterMunicipais)()


        For Each candidatura As CandidaturaCab In Candidaturas
            Dim linhasExtraMunicipais As List(Of CandidaturaLinha) = candidatura.LinhasCandidatura.FindAll(Function(x) x.CodigoMunicipio <> CodigoMunicipio)
            If linhasExtraMunicipais Is Nothing OrElse linhasExtraMunicipais.Count = 0 Then
                Continue For
            End If

            ProcessarLinhas(candidatura, linhasExtraMunicipais)

        Next


    End Sub

    Private Sub ProcessarLinhas(ByVal candidatura As CandidaturaCab, ByVal linhasExtraMunicipais As List(Of CandidaturaLinha))

        For Each lin As CandidaturaLinha In linhasExtraMunicipais
            ProcessaEntrada(candidatura, lin)
            ProcessaSaida(candidatura, lin)
        Next

    End Sub

    Private Sub ProcessaEntrada(ByVal candidatura As CandidaturaCab, ByVal linhaExtraMunicipal As CandidaturaLinha)
        ' Looks up preference n+1; if it belongs to the grouping, the outside choice at n is
        ' ranked just above it.
        Dim linSeguinte As CandidaturaLinha = candidatura.LinhasCandidatura.Find(Function(x) x.OrdemPreferencia = linhaExtraMunicipal.OrdemPreferencia + 1)

        If linSeguinte Is Nothing OrElse linSeguinte.CodigoAgrupamento <> CodigoAgrupamento Then
            Exit Sub
        End If

        CandidaturasDeFora.Add(CriaObjecto(candidatura, linhaExtraMunicipal))


    End Sub

    Private Sub ProcessaSaida(ByVal candidatura As CandidaturaCab, ByVal linhaExtraMunicipal As CandidaturaLinha)
        ' Looks up preference n-1; if it belongs to the grouping, the outside choice at n is
        ' ranked just below it.
        Dim linAnterior As CandidaturaLinha = candidatura.LinhasCandidatura.Find(Function(x) x.OrdemPreferencia = linhaExtraMunicipal.OrdemPreferencia - 1)
        If linAnterior Is Nothing OrElse linAnterior.CodigoAgrupamento <> CodigoAgrupamento Then
            Exit Sub
        End If

        CandidaturasParaFora.Add(CriaObjecto(candidatura, linhaExtraMunicipal))

    End Sub

    Private Function CriaObjecto(ByVal candidatura As CandidaturaCab, ByVal linha As CandidaturaLinha)
        Dim _novo As New CandidaturasInterMunicipais() With {.NomeAluno = candidatura.NomeAluno, _
                                                          .NomeEncarregado = candidatura.NomeEncEduc, _
                                                          .NrsIdetificacao = candidatura.NumeroDeIdentificacao, _
                                                          .OrdemPreferencia = linha.OrdemPreferencia}

        Dim municipio As String = ""
        ' Code 0 shows as Indeterminado unless the dictionary also has an entry for key 0000,
        ' which would replace it.
        If (linha.CodigoMunicipio = 0) Then
            municipio = "Indeterminado"
        End If

        Dim municipioKey As String = CorrigeCodigoMunicipio(linha.CodigoMunicipio.ToString())

        If Municipios.ContainsKey(municipioKey) Then
            municipio = Municipios(municipioKey)
        End If


        ' An unknown grouping code falls back to a label with the number, for example Agrupamento:
        ' 152.
        _novo.AgrupamentoFora = If(Agrupamentos.ContainsKey(linha.CodigoAgrupamento), Agrupamentos(linha.CodigoAgrupamento), "Agrupamento: " & linha.CodigoAgrupamento)
        _novo.MunicipioFora = municipio

        Return _novo
    End Function

    ''' <summary>
    ''' Left-pads with zeros by recursion until the code has at least four characters: 311 becomes
    ''' 0311 and 5 becomes 0005. Longer codes are returned unchanged.
    ''' </summary>
    Private Function CorrigeCodigoMunicipio(ByVal codigoMunicipio As String) As String
        If codigoMunicipio.Length < 4 Then
            Return CorrigeCodigoMunicipio("0" & codigoMunicipio)
        End If

        Return codigoMunicipio

    End Function


End Class
