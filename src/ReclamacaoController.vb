' Keeps a cached list of Reclamacao records fetched from the central server and lets the caller
' accept or reject each one. Every request is a GET to GetUrlCentral plus an endpoint, carrying
' AddCentralHeaders and the AnoLetivo header from GetAnoLetivoCentral, and state changes also send
' the record Id. A record leaves the local list only after the server reports success, so the
' cache reflects confirmed changes.
Imports CentralMatriculas.SharedFunctions
Imports RestSharp
Imports ServiceStack.Text
Imports System.Net

Public Class ReclamacaoController
    ''' <summary>
    ''' Remains Nothing when CentralNaoConfigurada returns True, because LoadReclamacoes then
    ''' assigns nothing.
    ''' </summary>
    Public Property Reclamacoes As List(Of Reclamacao)

    Public Sub New()
        LoadReclamacoes()
    End Sub

    Public Sub LoadReclamacoes()
        If Not CentralNaoConfigurada() Then
            Dim client = New RestClient(GetUrlCentral() + "/api/reclamacao/Get")
            Dim request = New RestRequest(Method.Get)
            request.AddCentralHeaders
            request.AddHeader("AnoLetivo", GetAnoLetivoCentral())

            Dim response = client.Execute(request)
            ' No response or empty content gives an empty list rather than Nothing, so later
            ' RemoveAll calls have a list to work on.
            If response Is Nothing OrElse String.IsNullOrEmpty(response.Content) Then
                Reclamacoes = New List(Of Reclamacao)
                Return
            End If
            Dim result = response.Content.FromJson(Of List(Of Reclamacao))()
            If result Is Nothing Then
                Reclamacoes = New List(Of Reclamacao)
                Return
            End If
            Reclamacoes = result
        End If
    End Sub

    Public Sub AceitaReclamacao(reclamacao As Reclamacao)
        If MudaEstadoReclamacao(reclamacao, "/api/reclamacao/AceitaReclamacao") Then
            ' Matches by Id rather than by reference, so a different instance with the same Id is
            ' removed too.
            Reclamacoes.RemoveAll(Function(r) r.Id = reclamacao.Id)
        End If
    End Sub

    Public Sub NaoAceitaReclamacao(reclamacao As Reclamacao)
        If MudaEstadoReclamacao(reclamacao, "/api/reclamacao/NaoAceitaReclamacao") Then
            Reclamacoes.RemoveAll(Function(r) r.Id = reclamacao.Id)
        End If
    End Sub

    Private Function MudaEstadoReclamacao(reclamacao As Reclamacao, endpPointURL As String) As Boolean
        Dim client = New RestClient(GetUrlCentral() + endpPointURL)
        Dim request = New RestRequest(Method.Get)
        request.AddCentralHeaders
        request.AddHeader("IDReclamacao", reclamacao.Id)
        request.AddHeader("AnoLetivo", GetAnoLetivoCentral())

        Dim response = client.Execute(request)

        ' Only a successful reply counts; a refusal, a server error or no answer returns False.
        If Not response.IsSuccessful Then
            Return False
        End If

        Return True
    End Function
End Class
