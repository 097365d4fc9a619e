' Replacement of the municipality's central server: files. Portal spreadsheets sent after an
' import (DATADIR/envios/AGRUPAMENTO/ANO_CURRICULAR/), the class-size document of an application
' (DATADIR/rtp/ID/), and the placement lists the municipality publishes
' (DATADIR/colocados/ANO_LETIVO/ANO_CURRICULAR/*.pdf|*.xlsx), served zipped.
Imports System.IO
Imports System.IO.Compression

Public Module Ficheiros

    Private Function PastaDe(ParamArray partes As String()) As String
        Return Path.Combine({Armazem.Pasta}.Concat(partes).ToArray())
    End Function

    ''' <summary>A file name safe to store: no folders.</summary>
    Private Function NomeSeguro(nome As String) As String
        Dim n = Path.GetFileName(If(nome, "").Replace("\", "/"))
        Return If(String.IsNullOrWhiteSpace(n), "ficheiro", n)
    End Function

    Public Function SendFiles(p As Pedido) As Resposta
        Dim f = p.Ficheiro()
        If f Is Nothing Then Return Resposta.Recusa("Pedido sem ficheiro.")
        Dim pasta = PastaDe("envios", p.Agrupamento.ToString(), p.HeaderInt("AnoCurricular").ToString())
        Directory.CreateDirectory(pasta)
        File.WriteAllBytes(Path.Combine(pasta, Now.ToString("yyyyMMdd-HHmmss-fff") & "-" & NomeSeguro(f.Item1)), f.Item2)
        Return Resposta.Ok("Ficheiro recebido.")
    End Function

    Public Function SaveRTP(p As Pedido) As Resposta
        Dim id = p.HeaderInt("MyIdCandidaturaCab")
        If CabPorId(id) Is Nothing Then Return Resposta.NaoEncontrado("Candidatura não encontrada.")
        Dim f = p.Ficheiro()
        If f Is Nothing Then Return Resposta.Recusa("Pedido sem ficheiro.")
        ApagaRTP(id)
        Dim pasta = PastaDe("rtp", id.ToString())
        Directory.CreateDirectory(pasta)
        File.WriteAllBytes(Path.Combine(pasta, NomeSeguro(If(f.Item1 <> "", f.Item1, p.Header("MyFileName")))), f.Item2)
        Return Resposta.Ok("Anexo gravado.")
    End Function

    ''' <summary>The stored document with its name in the "Name" header (empty name and body when there is none).</summary>
    Public Function GetRTP(p As Pedido) As Resposta
        Dim pasta = PastaDe("rtp", p.SegmentoInt(3).ToString())
        Dim f = If(Directory.Exists(pasta), Directory.GetFiles(pasta).FirstOrDefault(), Nothing)
        Dim r As New Resposta With {.TipoConteudo = "application/octet-stream"}
        r.Headers("Name") = If(f Is Nothing, "", Ascii(Path.GetFileName(f)))
        If f IsNot Nothing Then r.Corpo = File.ReadAllBytes(f)
        Return r
    End Function

    ''' <summary>A header carries plain ASCII: accents are dropped, other characters become "_".</summary>
    Private Function Ascii(nome As String) As String
        Dim sb As New Text.StringBuilder()
        For Each ch In nome.Normalize(Text.NormalizationForm.FormD)
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(ch) = Globalization.UnicodeCategory.NonSpacingMark Then Continue For
            sb.Append(If(AscW(ch) < 128, ch, "_"c))
        Next
        Return sb.ToString()
    End Function

    Public Function DeleteRTP(p As Pedido) As Resposta
        ApagaRTP(p.SegmentoInt(3))
        Return Resposta.Ok("Anexo removido.")
    End Function

    Public Sub ApagaRTP(id As Integer)
        Dim pasta = PastaDe("rtp", id.ToString())
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
    End Sub

    ''' <summary>Curricular years with published lists in the school year.</summary>
    Public Function VerificarColocados(p As Pedido) As Resposta
        Dim ano = p.SegmentoInt(3)
        Dim pasta = PastaDe("colocados", ano.ToString())
        Dim lista As New List(Of PublicacaoColocados)
        If Directory.Exists(pasta) Then
            For Each d In Directory.GetDirectories(pasta)
                Dim idAno As Integer
                If Not Integer.TryParse(Path.GetFileName(d), idAno) OrElse Not Directory.GetFiles(d).Any() Then Continue For
                lista.Add(New PublicacaoColocados With {.IdAno = idAno, .NomeAno = DescricaoAno(idAno),
                                                        .URLDownloadFicheiro = "/api/candidaturas/DownloadColocados/" & ano & "/" & idAno})
            Next
        End If
        Return Resposta.Json(lista.OrderBy(Function(x) x.IdAno).ToList())
    End Function

    ''' <summary>
    ''' DownloadColocados/ANO_LETIVO/ANO_CURRICULAR/TIPO: a ZIP of the published files of that type
    ''' (Pdf: .pdf; Excel: .xls/.xlsx; anything else: all).
    ''' </summary>
    Public Function DownloadColocados(p As Pedido) As Resposta
        Dim pasta = PastaDe("colocados", p.SegmentoInt(3).ToString(), p.SegmentoInt(4).ToString())
        If Not Directory.Exists(pasta) Then Return Resposta.NaoEncontrado("Lista não publicada.")
        Dim extensoes As String()
        Select Case TipoDownload(p.Segmento(5))
            Case "pdf" : extensoes = {".pdf"}
            Case "excel" : extensoes = {".xls", ".xlsx"}
            Case Else : extensoes = Nothing
        End Select
        Dim ficheiros = Directory.GetFiles(pasta).Where(Function(f) extensoes Is Nothing OrElse extensoes.Contains(Path.GetExtension(f).ToLowerInvariant())).ToList()
        If Not ficheiros.Any() Then Return Resposta.NaoEncontrado("Lista não publicada neste formato.")
        Using ms As New MemoryStream()
            Using zip As New ZipArchive(ms, ZipArchiveMode.Create, True)
                For Each f In ficheiros
                    Using e = zip.CreateEntry(Path.GetFileName(f)).Open()
                        Dim b = File.ReadAllBytes(f)
                        e.Write(b, 0, b.Length)
                    End Using
                Next
            End Using
            Return New Resposta With {.TipoConteudo = "application/zip", .Corpo = ms.ToArray()}
        End Using
    End Function

    ''' <summary>The type as the client appends it (a DownloadContentType, by name or number), in lower case.</summary>
    Private Function TipoDownload(tipo As String) As String
        Dim t As InovarMais.Core.Shared.DownloadContentType
        Return If([Enum].TryParse(tipo, True, t), t.ToString(), tipo).ToLowerInvariant()
    End Function

End Module
