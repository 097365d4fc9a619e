' Fetches from the central server the list of PublicacaoColocados entries for the year returned by
' GetAnoLetivoCentral, and downloads single files on request. The constructor makes that one
' listing request synchronously and caches the result. TemDocumentosDisponiveis and GetDocumentos
' read only that cache, while Download sends a new request for each file.
Imports RestSharp
Imports ServiceStack.Text
Imports InovarMais.Core.Shared

Public Class FicheirosCandidaturaController

    Private configuracao As List(Of PublicacaoColocados)

    Public Sub New()
        If (Not CentralNaoConfigurada()) Then

            Dim _client = New RestClient(GetUrlCentral())
            Dim _url As String = "/api/candidaturas/VerificarColocados/{0}".FormatWith(GetAnoLetivoCentral())
            Dim _request = New RestRequest(_url, Method.GET)
            AddCentralHeaders(_request)
            Dim response = _client.Execute(_request)

            If response IsNot Nothing AndAlso Not String.IsNullOrEmpty(response.Content) Then
                configuracao = response.Content.FromJson(Of List(Of PublicacaoColocados))()
            End If
        End If

        ' A failed request, an empty body or a null deserialization all end here with an empty
        ' list, so callers never receive Nothing.
        If configuracao Is Nothing Then configuracao = New List(Of PublicacaoColocados)
    End Sub

    Public Function TemDocumentosDisponiveis() As Boolean
        Return configuracao.Any
    End Function

    Public Function GetDocumentos() As List(Of PublicacaoColocados)
        Return configuracao
    End Function

    Public Function Download(p As PublicacaoColocados, tipo As DownloadContentType) As Byte()
        ' With no central configured, it returns an empty array instead of making a request.
        If CentralNaoConfigurada() Then Return New List(Of Byte)().ToArray()

        Dim _path As String = GetUrlCentral()
        Dim _client = New RestClient(_path)
        Dim _request = New RestRequest(p.URLDownloadFicheiro & "/" & tipo, Method.GET)
        AddCentralHeaders(_request)
        Return _client.DownloadData(_request)
    End Function

End Class
