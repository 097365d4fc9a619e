' Replacement of the municipality's central server: one request as the handlers read it (path
' segments without empty parts, so "//api/x/" reads as "api/x"; headers by case-insensitive name;
' body as text, JSON or the file part of a multipart form).
Imports System.Net
Imports System.Text

Public Class Pedido

    Public ReadOnly Metodo As String
    Public ReadOnly Segmentos As String()
    Public ReadOnly Corpo As Byte()
    Private ReadOnly req As HttpListenerRequest

    Public Sub New(ctx As HttpListenerContext)
        req = ctx.Request
        Metodo = req.HttpMethod.ToUpperInvariant()
        Dim caminho = req.RawUrl.Split("?"c)(0)
        Segmentos = caminho.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) Uri.UnescapeDataString(s)).ToArray()
        Using ms As New IO.MemoryStream()
            req.InputStream.CopyTo(ms)
            Corpo = ms.ToArray()
        End Using
    End Sub

    ''' <summary>Lower-case route: the first `n` segments joined by "/".</summary>
    Public Function Rota(n As Integer) As String
        Return String.Join("/", Segmentos.Take(n)).ToLowerInvariant()
    End Function

    ''' <summary>Path segment `i`, or "" when absent.</summary>
    Public Function Segmento(i As Integer) As String
        Return If(i < Segmentos.Length, Segmentos(i), "")
    End Function

    Public Function SegmentoInt(i As Integer) As Integer
        Dim v As Integer
        Integer.TryParse(Segmento(i), v)
        Return v
    End Function

    Public Function Header(nome As String) As String
        Return If(req.Headers(nome), "")
    End Function

    Public Function HeaderInt(nome As String) As Integer
        Dim v As Integer
        Integer.TryParse(Header(nome), v)
        Return v
    End Function

    Public Function HeaderBool(nome As String) As Boolean
        Dim v As Boolean
        Boolean.TryParse(Header(nome), v)
        Return v
    End Function

    Public ReadOnly Property Agrupamento As Integer
        Get
            Return HeaderInt("codigoagrupamento")
        End Get
    End Property

    Public ReadOnly Property Municipio As Integer
        Get
            Return HeaderInt("codigomunicipio")
        End Get
    End Property

    Public Function Texto() As String
        Return Encoding.UTF8.GetString(Corpo)
    End Function

    ''' <summary>The body as T; Nothing when it is empty or not JSON of that shape (the handlers then refuse it).</summary>
    Public Function Json(Of T As Class)() As T
        Try
            Return Texto().FromJson(Of T)()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The first file part of a multipart/form-data body: its file name and bytes; Nothing when
    ''' the body holds none.
    ''' </summary>
    Public Function Ficheiro() As Tuple(Of String, Byte())
        Dim tipo = If(req.ContentType, "")
        Dim i = tipo.IndexOf("boundary=", StringComparison.OrdinalIgnoreCase)
        If i < 0 Then Return Nothing
        Dim fronteira = Encoding.ASCII.GetBytes("--" & tipo.Substring(i + 9).Trim(""""c, " "c).Split(";"c)(0))
        Dim latin1 = Encoding.GetEncoding("ISO-8859-1")
        Dim pos = Procura(Corpo, fronteira, 0)
        While pos >= 0
            Dim inicio = pos + fronteira.Length + 2
            Dim fimCabecalho = Procura(Corpo, Encoding.ASCII.GetBytes(vbCrLf & vbCrLf), inicio)
            Dim seguinte = Procura(Corpo, fronteira, inicio)
            If fimCabecalho < 0 OrElse seguinte < 0 Then Exit While
            Dim cabecalho = Encoding.UTF8.GetString(Corpo, inicio, fimCabecalho - inicio)
            Dim m = RegularExpressions.Regex.Match(cabecalho, "filename=""([^""]*)""", RegularExpressions.RegexOptions.IgnoreCase)
            If m.Success Then
                Dim dados = fimCabecalho + 4
                Dim tamanho = seguinte - 2 - dados
                Return Tuple.Create(m.Groups(1).Value, Corpo.Skip(dados).Take(Math.Max(tamanho, 0)).ToArray())
            End If
            pos = seguinte
        End While
        Return Nothing
    End Function

    Private Shared Function Procura(dados As Byte(), padrao As Byte(), desde As Integer) As Integer
        For i = desde To dados.Length - padrao.Length
            Dim j = 0
            While j < padrao.Length AndAlso dados(i + j) = padrao(j)
                j += 1
            End While
            If j = padrao.Length Then Return i
        Next
        Return -1
    End Function

End Class
