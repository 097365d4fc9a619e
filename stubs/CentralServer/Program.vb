' Replacement of the municipality's central REST server (stand-in for the central de matrículas
' server the program talks to): an HttpListener on 127.0.0.1, started as
'   CentralServer.exe PORT DATADIR APIKEY
' keeping its data as JSON files in DATADIR and accepting requests whose apikey header is APIKEY.
Imports System.Net
Imports ServiceStack.Text

Module Program

    Public ApiKey As String

    Function Main(args As String()) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("uso: CentralServer.exe PORTA PASTA_DE_DADOS APIKEY")
            Return 2
        End If
        Armazem.Pasta = args(1)
        IO.Directory.CreateDirectory(Armazem.Pasta)
        ApiKey = args(2)
        JsConfig.Init(New Config With {.DateHandler = DateHandler.ISO8601, .AlwaysUseUtc = True})
        Armazem.Carrega()

        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("Central de matrículas em http://127.0.0.1:" & args(0) & "/ (dados em " & Armazem.Pasta & ")")
        Do
            Dim ctx = listener.GetContext()
            Dim r As Resposta
            Try
                r = Rotas.Trata(New Pedido(ctx))
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString())
                r = Resposta.Texto(HttpStatusCode.InternalServerError, ex.Message)
            End Try
            Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.RawUrl & " -> " & CInt(r.Status))
            Try
                r.Envia(ctx.Response)
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
            End Try
        Loop
    End Function

End Module
