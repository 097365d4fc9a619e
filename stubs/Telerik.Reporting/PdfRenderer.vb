' Stand-in for the report renderer (Telerik.Reporting, PDF rendering): each report becomes one or
' more A4 landscape pages of plain text (title, subtitle, a table of column heads and rows) in
' Helvetica, written by hand.
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace Telerik.Reporting.Processing

    Friend Module PdfRenderer

        Private Const PageW As Double = 842, PageH As Double = 595, Margin As Double = 36
        Private Const Size As Double = 8, LineH As Double = 10, Pad As Double = 3
        Private ReadOnly Win1252 As Encoding = Encoding.GetEncoding(1252)
        ' Helvetica advance widths (1/1000 em) of the characters " " to "~".
        Private ReadOnly Larguras As Integer() = ("278 278 355 556 556 889 667 191 333 333 389 584 278 333 278 278 556 556 556 556 556 556 556 556 556 556 " &
            "278 278 584 584 584 556 1015 667 667 722 722 667 611 778 722 278 500 667 556 833 722 778 667 778 722 667 611 722 667 944 667 667 611 " &
            "278 278 278 469 556 333 556 556 500 556 556 278 556 556 222 222 500 222 833 556 556 556 556 333 500 278 556 500 722 500 500 500 334 260 334 584").
            Split(" "c).Select(AddressOf Integer.Parse).ToArray()

        Friend Function Render(reports As List(Of Report)) As Byte()
            Dim pages As New List(Of StringBuilder)
            For Each r In reports
                RenderReport(r, pages)
            Next
            For i = 0 To pages.Count - 1
                ' This stub stamps "Página i de n" on every page, numbered across all reports of a
                ' book; Telerik prints page numbers only where the report's own design places
                ' them.
                Dim rodape = "Página " & (i + 1) & " de " & pages.Count
                Texto(pages(i), rodape, PageW - Margin - Largura(rodape, Size, False), Margin - 14, Size, False)
            Next
            Return Escreve(pages)
        End Function

        Private Sub RenderReport(r As Report, pages As List(Of StringBuilder))
            Dim heads = r.Columns.Select(Function(c) c.Header).ToArray()
            Dim rows = r.Values()
            Dim ws = LargurasColunas(heads, rows)
            Dim page As StringBuilder = Nothing
            Dim y As Double

            Dim novaPagina = Sub()
                                 page = New StringBuilder()
                                 pages.Add(page)
                                 y = PageH - Margin - 14
                                 Texto(page, r.Title, Margin, y, 14, True)
                                 y -= 6
                                 For Each l In (If(r.Subtitle, "")).Split(ChrW(10)).Where(Function(s) s <> "")
                                     y -= 12
                                     Texto(page, l, Margin, y, 9, False)
                                 Next
                                 y -= 10
                                 Linha(page, heads, ws, y, True)
                             End Sub

            novaPagina()
            For Each row In rows
                If y - Altura(row, ws, False) < Margin Then novaPagina()
                Linha(page, row, ws, y, False)
            Next
        End Sub

        ' Draws one table row whose top is at y, and moves y below it.
        Private Sub Linha(page As StringBuilder, cells As String(), ws As Double(), ByRef y As Double, negrito As Boolean)
            Dim h = Altura(cells, ws, negrito)
            If negrito Then page.AppendFormat(CultureInfo.InvariantCulture, "0.85 g {0:0.##} {1:0.##} {2:0.##} {3:0.##} re f 0 g{4}", Margin, y - h, ws.Sum(), h, vbLf)
            Dim x = Margin
            For i = 0 To cells.Length - 1
                Dim ty = y - Pad - Size
                For Each l In Quebra(cells(i), ws(i) - 2 * Pad, negrito)
                    Texto(page, l, x + Pad, ty, Size, negrito)
                    ty -= LineH
                Next
                x += ws(i)
            Next
            y -= h
            page.AppendFormat(CultureInfo.InvariantCulture, "0.5 w {0:0.##} {1:0.##} m {2:0.##} {1:0.##} l S{3}", Margin, y, Margin + ws.Sum(), vbLf)
        End Sub

        Private Function Altura(cells As String(), ws As Double(), negrito As Boolean) As Double
            Dim n = 1
            For i = 0 To cells.Length - 1
                n = Math.Max(n, Quebra(cells(i), ws(i) - 2 * Pad, negrito).Count)
            Next
            Return n * LineH + 2 * Pad - 2
        End Function

        ' Natural widths, shrunk (widest first) to fit the page or stretched to fill it.
        Private Function LargurasColunas(heads As String(), rows As List(Of String())) As Double()
            Dim n = heads.Length
            Dim ws(n - 1) As Double
            For i = 0 To n - 1
                ws(i) = Largura(heads(i), Size, True)
                For Each row In rows
                    ws(i) = Math.Max(ws(i), Largura(row(i), Size, False))
                Next
                ws(i) += 2 * Pad + 1
            Next
            Dim disponivel = PageW - 2 * Margin
            If ws.Sum() > disponivel Then
                Dim limite = disponivel / n
                For k = 1 To n
                    Dim pequenas = ws.Where(Function(w) w < limite)
                    limite = (disponivel - pequenas.Sum()) / (n - pequenas.Count())
                Next
                Return ws.Select(Function(w) Math.Min(w, limite)).ToArray()
            End If
            Dim f = If(n = 0, 1, disponivel / ws.Sum())
            Return ws.Select(Function(w) w * f).ToArray()
        End Function

        ' Word-wraps a cell text into lines no wider than the width.
        Private Function Quebra(texto As String, maximo As Double, negrito As Boolean) As List(Of String)
            Dim linhas As New List(Of String)
            For Each paragrafo In If(texto, "").Replace(vbCr, "").Split(ChrW(10))
                Dim atual = ""
                For Each palavra In paragrafo.Split(" "c)
                    Dim tentativa = If(atual = "", palavra, atual & " " & palavra)
                    If Largura(tentativa, Size, negrito) <= maximo Then
                        atual = tentativa
                        Continue For
                    End If
                    If atual <> "" Then linhas.Add(atual)
                    atual = palavra
                    While atual.Length > 1 AndAlso Largura(atual, Size, negrito) > maximo
                        Dim k = atual.Length - 1
                        While k > 1 AndAlso Largura(atual.Substring(0, k), Size, negrito) > maximo
                            k -= 1
                        End While
                        linhas.Add(atual.Substring(0, k))
                        atual = atual.Substring(k)
                    End While
                Next
                linhas.Add(atual)
            Next
            Return linhas
        End Function

        Private Function Largura(texto As String, tamanho As Double, negrito As Boolean) As Double
            Dim total = 0
            For Each c In If(texto, "")
                Dim b = c.ToString().Normalize(NormalizationForm.FormD)(0)
                total += If(b >= " "c AndAlso b <= "~"c, Larguras(AscW(b) - 32), 556)
            Next
            Return total * tamanho / 1000 * If(negrito, 1.08, 1)
        End Function

        Private Sub Texto(page As StringBuilder, s As String, x As Double, y As Double, tamanho As Double, negrito As Boolean)
            If String.IsNullOrEmpty(s) Then Return
            Dim escapado = s.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
            page.AppendFormat(CultureInfo.InvariantCulture, "BT /{0} {1:0.##} Tf {2:0.##} {3:0.##} Td ({4}) Tj ET{5}",
                              If(negrito, "F2", "F1"), tamanho, x, y, escapado, vbLf)
        End Sub

        Private Function Escreve(pages As List(Of StringBuilder)) As Byte()
            Dim objs As New List(Of String) From {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [" & String.Join(" ", pages.Select(Function(p, i) (5 + 2 * i) & " 0 R")) & "] /Count " & pages.Count & " >>",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica-Bold /Encoding /WinAnsiEncoding >>"}
            For i = 0 To pages.Count - 1
                Dim conteudo = pages(i).ToString()
                objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & PageW & " " & PageH & "] /Resources << /Font << /F1 3 0 R /F2 4 0 R >> >> /Contents " & (6 + 2 * i) & " 0 R >>")
                objs.Add("<< /Length " & Win1252.GetByteCount(conteudo) & " >>" & vbLf & "stream" & vbLf & conteudo & "endstream")
            Next
            Using ms As New MemoryStream()
                Dim escreveTexto = Sub(s As String)
                                       Dim b = Win1252.GetBytes(s)
                                       ms.Write(b, 0, b.Length)
                                   End Sub
                escreveTexto("%PDF-1.4" & vbLf & "%âãÏÓ" & vbLf)
                Dim offsets As New List(Of Long)
                For i = 0 To objs.Count - 1
                    offsets.Add(ms.Position)
                    escreveTexto((i + 1) & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
                Next
                Dim xref = ms.Position
                Dim sb As New StringBuilder("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                offsets.ForEach(Sub(o) sb.Append(o.ToString("0000000000") & " 00000 n " & vbLf))
                sb.Append("trailer" & vbLf & "<< /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
                escreveTexto(sb.ToString())
                Return ms.ToArray()
            End Using
        End Function

    End Module

End Namespace
