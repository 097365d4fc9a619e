Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared

Namespace InovarServices.GLOBAL_

    ''' <summary>
    ''' The school the program runs for and the schools of its agrupamento. The ident database holds
    ''' the schools of this one agrupamento, so idEscola selects nothing further there.
    ''' </summary>
    Public Class EscolaService

        ''' <summary>
        ''' The school record; an empty one (no central endpoint) when there is no record with that id.
        ''' </summary>
        Public Function Get_DadosEscola(idEscola As Integer) As DadosEscola
            Dim dt = SQL.Q(BdItem.Inovar,
                           "select CodigoEscola, CodigoMunicipio, EndpointCentralMatriculas, AppKey from Escola where Pk_Escola = @id",
                           SQL.Parameter("id", idEscola))
            Dim dados As New DadosEscola
            If dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                dados.CodigoEscola = r.Try("CodigoEscola")
                dados.CodigoMunicipio = r.Try("CodigoMunicipio")
                dados.EndpointCentralMatriculas = r.Try("EndpointCentralMatriculas")
                dados.AppKey = r.Try("AppKey")
            End If
            Return dados
        End Function

        ''' <summary>
        ''' The agrupamento's schools by name, with the MISI name where the MISI code is known (the
        ''' central's application lines carry MISI names).
        ''' </summary>
        Public Function DaListaEscolaAgrupamento(idEscola As Integer, apenasActivas As Boolean) As List(Of Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo)
            Dim dt = SQL.Q(BdItem.Ident,
                           "select ea.CodigoEscolaMISI, coalesce(e.Nome, ea.NomeEscola) NomeEscola from I_EscolasAgrupamento ea " &
                           "left join " & SQL.GetBdName(BdItem.MISI) & ".dbo.Escolas_MISI e on cast(e.Cod_Escola as varchar) = trim(ea.CodigoEscolaMISI) " &
                           "where ea.Activa or not cast(@apenasActivas as boolean) order by 2",
                           SQL.Parameter("apenasActivas", apenasActivas))
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) New Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo With {
                                                         .CodigoEscolaMISI = r.Try("CodigoEscolaMISI"),
                                                         .NomeEscola = r.Try("NomeEscola")}).ToList()
        End Function

        ''' <summary>
        ''' The agrupamento's active schools, by name.
        ''' </summary>
        Public Function DaListaEscolasAgrupamento(idEscola As Integer) As List(Of InovarDal.DALIDENT.EscolasAgrupamento)
            Return New InovarDal.DALIDENT.EscolasAgrupamentoCollection().
                Where(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Activa, True).Load().GetList().
                OrderBy(Function(x) x.NomeEscola).ToList()
        End Function

        Public Class DadosEscola
            Public Property CodigoEscola As String = ""
            Public Property CodigoMunicipio As String = ""
            Public Property EndpointCentralMatriculas As String = ""
            Public Property AppKey As String = ""
        End Class

    End Class

End Namespace
