' Carries a message text together with an HTTP status code.
Imports System.Net

Public Class MyResponse

    Public Property Mensagem As String
    Public Property Status As HttpStatusCode
End Class
