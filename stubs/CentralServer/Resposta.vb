' Replacement of the municipality's central server: one reply (status, reason phrase, headers,
' body) and how it is written to the client.
Imports System.Net
Imports System.Text

Public Class Resposta

    Public Status As HttpStatusCode = HttpStatusCode.OK
    Public Razao As String
    Public TipoConteudo As String = "text/plain; charset=utf-8"
    Public Corpo As Byte() = {}
    Public ReadOnly Headers As New Dictionary(Of String, String)

    Public Shared Function Texto(status As HttpStatusCode, mensagem As String) As Resposta
        Return New Resposta With {.Status = status, .Corpo = Encoding.UTF8.GetBytes(mensagem)}
    End Function

    Public Shared Function Ok(mensagem As String) As Resposta
        Return Texto(HttpStatusCode.OK, mensagem)
    End Function

    Public Shared Function Recusa(mensagem As String) As Resposta
        Return Texto(HttpStatusCode.BadRequest, mensagem)
    End Function

    Public Shared Function NaoEncontrado(mensagem As String) As Resposta
        Return Texto(HttpStatusCode.NotFound, mensagem)
    End Function

    ''' <summary>404 with an empty body: the client reads an empty body as "no data".</summary>
    Public Shared Function Vazio() As Resposta
        Return New Resposta With {.Status = HttpStatusCode.NotFound}
    End Function

    Public Shared Function Json(Of T)(objeto As T) As Resposta
        Return New Resposta With {.TipoConteudo = "application/json; charset=utf-8", .Corpo = Encoding.UTF8.GetBytes(objeto.ToJson())}
    End Function

    Public Sub Envia(r As HttpListenerResponse)
        r.StatusCode = CInt(Status)
        If Razao IsNot Nothing Then r.StatusDescription = Razao
        r.ContentType = TipoConteudo
        For Each h In Headers
            r.Headers.Add(h.Key, h.Value)
        Next
        r.ContentLength64 = Corpo.Length
        r.OutputStream.Write(Corpo, 0, Corpo.Length)
        r.Close()
    End Sub

End Class
