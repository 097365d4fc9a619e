' Stand-in for the report renderer (Telerik.Reporting, XLSX rendering): each report becomes one
' worksheet (title, subtitle, column heads in bold, then the rows as text), written as the minimal
' set of OpenXML parts.
Imports System.IO
Imports System.IO.Compression
Imports System.Security
Imports System.Text

Namespace Telerik.Reporting.Processing

    Friend Module XlsxRenderer

        Friend Function Render(reports As List(Of Report)) As Byte()
            Dim nomes = NomesFolhas(reports)
            Using ms As New MemoryStream()
                Using zip As New ZipArchive(ms, ZipArchiveMode.Create, True)
                    Dim parte = Sub(nome As String, xml As String)
                                    Using w As New StreamWriter(zip.CreateEntry(nome).Open(), New UTF8Encoding(False))
                                        w.Write("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & xml)
                                    End Using
                                End Sub
                    Const ns = "http://schemas.openxmlformats.org/"
                    parte("[Content_Types].xml", "<Types xmlns=""" & ns & "package/2006/content-types"">" &
                          "<Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/>" &
                          "<Default Extension=""xml"" ContentType=""application/xml""/>" &
                          "<Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/>" &
                          "<Override PartName=""/xl/styles.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.styles+xml""/>" &
                          String.Concat(reports.Select(Function(r, i) "<Override PartName=""/xl/worksheets/sheet" & (i + 1) & ".xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/>")) &
                          "</Types>")
                    parte("_rels/.rels", "<Relationships xmlns=""" & ns & "package/2006/relationships"">" &
                          "<Relationship Id=""rId1"" Type=""" & ns & "officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
                    parte("xl/workbook.xml", "<workbook xmlns=""" & ns & "spreadsheetml/2006/main"" xmlns:r=""" & ns & "officeDocument/2006/relationships""><sheets>" &
                          String.Concat(nomes.Select(Function(n, i) "<sheet name=""" & SecurityElement.Escape(n) & """ sheetId=""" & (i + 1) & """ r:id=""rId" & (i + 1) & """/>")) &
                          "</sheets></workbook>")
                    parte("xl/_rels/workbook.xml.rels", "<Relationships xmlns=""" & ns & "package/2006/relationships"">" &
                          String.Concat(reports.Select(Function(r, i) "<Relationship Id=""rId" & (i + 1) & """ Type=""" & ns & "officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet" & (i + 1) & ".xml""/>")) &
                          "<Relationship Id=""rId" & (reports.Count + 1) & """ Type=""" & ns & "officeDocument/2006/relationships/styles"" Target=""styles.xml""/></Relationships>")
                    parte("xl/styles.xml", "<styleSheet xmlns=""" & ns & "spreadsheetml/2006/main"">" &
                          "<fonts count=""2""><font><sz val=""11""/><name val=""Calibri""/></font><font><b/><sz val=""11""/><name val=""Calibri""/></font></fonts>" &
                          "<fills count=""2""><fill><patternFill patternType=""none""/></fill><fill><patternFill patternType=""gray125""/></fill></fills>" &
                          "<borders count=""1""><border/></borders><cellStyleXfs count=""1""><xf numFmtId=""0"" fontId=""0"" fillId=""0"" borderId=""0""/></cellStyleXfs>" &
                          "<cellXfs count=""2""><xf numFmtId=""0"" fontId=""0"" fillId=""0"" borderId=""0"" xfId=""0""/><xf numFmtId=""0"" fontId=""1"" fillId=""0"" borderId=""0"" xfId=""0"" applyFont=""1""/></cellXfs></styleSheet>")
                    For i = 0 To reports.Count - 1
                        parte("xl/worksheets/sheet" & (i + 1) & ".xml", Folha(reports(i), ns))
                    Next
                End Using
                Return ms.ToArray()
            End Using
        End Function

        Private Function Folha(r As Report, ns As String) As String
            Dim linhas As New List(Of Tuple(Of String(), Boolean)) From {Tuple.Create({r.Title}, True)}
            For Each l In If(r.Subtitle, "").Split(ChrW(10)).Where(Function(s) s <> "")
                linhas.Add(Tuple.Create({l}, False))
            Next
            linhas.Add(Tuple.Create(New String() {}, False))
            Dim heads = r.Columns.Select(Function(c) c.Header).ToArray()
            Dim rows = r.Values()
            linhas.Add(Tuple.Create(heads, True))
            rows.ForEach(Sub(x) linhas.Add(Tuple.Create(x, False)))

            Dim sb As New StringBuilder("<worksheet xmlns=""" & ns & "spreadsheetml/2006/main"">")
            If heads.Length > 0 Then
                sb.Append("<cols>")
                For c = 0 To heads.Length - 1
                    Dim col = c
                    ' Widths here come from the longest text in characters plus 2, capped at 60
                    ' (header of 4 and longest value of 12 give 14); Telerik derives column widths
                    ' from the layout of the report's items instead.
                    Dim largura = Math.Min(60, Math.Max(heads(c).Length, If(rows.Count = 0, 0, rows.Max(Function(x) x(col).Length))) + 2)
                    sb.Append("<col min=""" & (c + 1) & """ max=""" & (c + 1) & """ width=""" & largura & """ customWidth=""1""/>")
                Next
                sb.Append("</cols>")
            End If
            sb.Append("<sheetData>")
            For n = 0 To linhas.Count - 1
                sb.Append("<row r=""" & (n + 1) & """>")
                For c = 0 To linhas(n).Item1.Length - 1
                    sb.Append("<c r=""" & Coluna(c) & (n + 1) & """ t=""inlineStr""" & If(linhas(n).Item2, " s=""1""", "") & "><is><t xml:space=""preserve"">" &
                              SecurityElement.Escape(If(linhas(n).Item1(c), "")) & "</t></is></c>")
                Next
                sb.Append("</row>")
            Next
            Return sb.Append("</sheetData></worksheet>").ToString()
        End Function

        Private Function Coluna(c As Integer) As String
            Return If(c >= 26, Coluna(c \ 26 - 1), "") & ChrW(AscW("A"c) + c Mod 26)
        End Function

        ' Sheet names: at most 31 characters, none of []:*?/\, unique regardless of case.
        Private Function NomesFolhas(reports As List(Of Report)) As List(Of String)
            Dim nomes As New List(Of String)
            For i = 0 To reports.Count - 1
                Dim baseNome = New String(If(reports(i).DocumentName, "").Where(Function(ch) "[]:*?/\".IndexOf(ch) < 0).ToArray()).Trim()
                If baseNome = "" Then baseNome = "Folha" & (i + 1)
                Dim nome = Left(baseNome, 31)
                Dim k = 2
                While nomes.Contains(nome, StringComparer.OrdinalIgnoreCase)
                    nome = Left(baseNome, 31 - k.ToString().Length - 1) & " " & k
                    k += 1
                End While
                nomes.Add(nome)
            Next
            Return nomes
        End Function

    End Module

End Namespace
