Imports System.Text.RegularExpressions
Imports EnsinoBasico
Imports EnsinoBasico.PrintHelper
Imports InovarSisoDal.CentralCandidaturas
Imports MiniExcelLibs
Imports SWF = System.Windows.Forms

' The lists of MenuCM's options 3-5 (MLR, MLC, MLIM and CandidaturasInterMunicipaisController) built as
' MenuCM builds them, on applications the test makes; the format is picked in PrePrint and the file
' published is read back from its bytes.
Public Class RelatoriosTests

    ' The school record's agrupamento and municipality (db/02_escola.sql); two agrupamentos in another
    ' municipality, one more in this one, and one unknown in a municipality not given (code 0).
    Private Const Agr = 172261, Mun = 1105, Beta = 990101, Alfa = 990102, Vizinho = 990103, Desconhecido = 990199, Porto = 1312

    ''' <summary>
    ''' The three groups are deleted and inserted again. The Porto municipality is inserted only if
    ''' absent. Vizinho and Desconhecido get no row, so Desconhecido's name cannot be found.
    ''' </summary>
    Private Shared Sub Misi()
        Db.Exec("delete from agrupamentos_misi where cod_agrupamento in (@v0, @v1, @v2)", Agr, Beta, Alfa)
        Db.Exec("insert into agrupamentos_misi (cod_agrupamento, nome_agrupamento, concelho) values " &
                "(@v0, 'Agrupamento de Teste', '1105'), (@v1, 'Agrupamento Beta', '1312'), (@v2, 'Agrupamento Alfa', '1312')", Agr, Beta, Alfa)
        Db.Exec("insert into concelhos_misi (codconc, idwinga, concelho) values ('1312', 1312, 'Porto') on conflict do nothing")
    End Sub

    ''' <summary>An application with preferences 1, 2… in the agrupamentos given (schools named after them).</summary>
    Private Shared Function Cand(nome As String, ParamArray agrs As Integer()) As CandidaturaCab
        ' The municipality follows from the group: Beta and Alfa give Porto, Desconhecido gives 0
        ' and any other group gives Mun. Every line is for year 5 at the same school and course.
        Dim c As New CandidaturaCab With {.NomeAluno = nome, .NomeEncEduc = "EE " & nome, .NumeroDeIdentificacao = "CC " & nome}
        For i = 0 To agrs.Length - 1
            c.LinhasCandidatura.Add(New CandidaturaLinha With {.OrdemPreferencia = i + 1, .CodigoAgrupamento = agrs(i), .AnoCurricular = 5,
                .CodigoMunicipio = If(agrs(i) = Beta OrElse agrs(i) = Alfa, Porto, If(agrs(i) = Desconhecido, 0, Mun)),
                .NomeEscola = "Escola Básica da Vila, Cascais", .NomeCurso = "1.º Ciclo do Ensino Básico"})
        Next
        Return c
    End Function

    ''' <summary>
    ''' Arriving: a preference outside right before this agrupamento's (Carla, Ana, Bruno's 2nd);
    ''' leaving: right after it (Bruno's 2nd, Duarte). Eva's preference outside follows another
    ''' agrupamento of the municipality: neither.
    ''' </summary>
    Private Shared Function Intermunicipais() As List(Of CandidaturaCab)
        Return New List(Of CandidaturaCab) From {Cand("Carla", Beta, Agr), Cand("Bruno", Agr, Alfa, Agr), Cand("Ana", Beta, Agr),
                                                 Cand("Duarte", Agr, Beta), Cand("Eva", Agr, Vizinho, Beta)}
    End Function

    <Fact>
    Public Sub InterMunicipais_EntradasEPreferenciaSeguinteSaidasAAnterior()
        Misi()
        Dim lista = Intermunicipais()
        ' An unknown group in an unknown municipality, right before Agr: the application still
        ' arrives. It is shown as "Agrupamento: 990199" and "Indeterminado" instead of names.
        lista.Add(Cand("Gil", Desconhecido, Agr))
        Dim ctrl As New CandidaturasInterMunicipaisController(lista, Mun, Agr)
        ' Each entry becomes one joined, sorted string, so the assertions do not depend on the
        ' controller's order.
        Dim linhas = Function(l As List(Of CandidaturasInterMunicipais)) l.Select(Function(x) String.Join("|", x.NomeAluno, x.NomeEncarregado,
                                      x.OrdemPreferencia, x.AgrupamentoFora, x.MunicipioFora)).OrderBy(Function(s) s).ToArray()
        Assert.Equal({"Ana|EE Ana|1|Agrupamento Beta|Porto", "Bruno|EE Bruno|2|Agrupamento Alfa|Porto",
                      "Carla|EE Carla|1|Agrupamento Beta|Porto", "Gil|EE Gil|1|Agrupamento: 990199|Indeterminado"}, linhas(ctrl.CandidaturasDeFora))
        Assert.Equal({"Bruno|EE Bruno|2|Agrupamento Alfa|Porto", "Duarte|EE Duarte|2|Agrupamento Beta|Porto"}, linhas(ctrl.CandidaturasParaFora))
    End Sub

    <Fact>
    Public Sub MLIM_PdfComEntradasDepoisSaidasPorAgrupamentoENome()
        Misi()
        Dim b As New MLIM(New CandidaturasInterMunicipaisController(Intermunicipais(), Mun, Agr))
        ' The handler wiring is passed as a lambda because PodesImprimir is an event of the
        ' concrete report type.
        Dim t = Texto(Publica(b, Sub(f) AddHandler b.PodesImprimir, Sub() f(), False))
        Dim saidas = t.IndexOf("Saídas:")
        Assert.True(t.IndexOf("Entradas:") >= 0 AndAlso saidas > t.IndexOf("Entradas:"))
        Dim nomes = Function(s As String) s.Split(ChrW(10)).Where(Function(l) {"Ana", "Bruno", "Carla", "Duarte", "Eva"}.Contains(l)).ToArray()
        ' Ordered by outside group name, then by pupil: Alfa's application comes first, then
        ' Beta's two by name, Ana before Carla.
        Assert.Equal({"Bruno", "Ana", "Carla"}, nomes(t.Substring(0, saidas)))
        Assert.Equal({"Bruno", "Duarte"}, nomes(t.Substring(saidas)))
    End Sub

    <Fact>
    Public Sub MLC_UmaPaginaPorOfertaDoAgrupamentoEColunaTardiaSoAPedido()
        Misi()
        ' Builds a new list for each report, so the second report does not reuse the objects the
        ' first one was given.
        Dim lista = Function()
                        Dim rui = Cand("Rui", Agr), ana = Cand("Ana", Beta, Agr), zita = Cand("Zita", Agr)
                        rui.CandidaturaTardia = True
                        ana.Processo = 345
                        rui.LinhasCandidatura(0).DisciplinasDesejadas = {"Inglês"}.ToList()
                        zita.LinhasCandidatura(0).NomeEscola = "Escola Secundária do Mar, Cascais"
                        zita.LinhasCandidatura(0).NomeCurso = "Ensino Secundário, Ciências e Tecnologias"
                        Return New List(Of CandidaturaCab) From {zita, rui, ana, Cand("Outro", Beta)}
                    End Function
        ' The last argument asks for the Tardia column.
        Dim b As New MLC(lista(), Agr, "1.º ano", True)
        Dim t = Texto(Publica(b, Sub(f) AddHandler b.PodesImprimir, Sub() f(), False))
        Dim linhas = t.Split(ChrW(10))
        ' Page titles shorten the school and the course. For example, "Escola Básica da Vila,
        ' Cascais" with "1.º Ciclo do Ensino Básico" gives "EB da Vila - 1.º Ciclo". Each offer of
        ' Agr gets its own page, in this order.
        Dim i = Array.IndexOf(linhas, "EB da Vila - 1.º Ciclo"), j = Array.IndexOf(linhas, "ES do Mar - Ciências e Tecnologias")
        Assert.True(i >= 0 AndAlso j > i)
        ' Skips the title and one more line. Cells with no text add no line: Ana has no subjects
        ' and is not late, and Rui has no process. Ana's option is 2 because Agr is her second
        ' preference.
        Assert.Equal({"Opção", "Nome do aluno", "N.º identificação", "Processo", "Disciplina(s) de opção", "Tardia",
                      "2", "Ana", "CC Ana", "345", "1", "Rui", "CC Rui", "Inglês", "Sim"}, linhas.Skip(i + 2).Take(15).ToArray())
        Assert.Equal({"Zita"}, linhas.Skip(j).Where(Function(l) {"Ana", "Rui", "Zita"}.Contains(l)).ToArray())
        ' Outro's only preference is Beta, so the report has no page for it.
        Assert.DoesNotContain("Outro", linhas)

        Dim semTardia As New MLC(lista(), Agr, "1.º ano", False)
        linhas = Texto(Publica(semTardia, Sub(f) AddHandler semTardia.PodesImprimir, Sub() f(), False)).Split(ChrW(10))
        Assert.DoesNotContain("Tardia", linhas)
        Assert.DoesNotContain("Sim", linhas)
        Assert.Contains("Rui", linhas)
    End Sub

    <Fact>
    Public Sub MLR_FolhaComAPrimeiraPreferenciaNoAgrupamentoOuAvisoSemNenhuma()
        Misi()
        Dim tiago = Cand("Tiago", Beta, Agr, Agr), beatriz = Cand("Beatriz", Agr)
        tiago.LinhasCandidatura(1).NomeEscola = "Escola Secundária do Mar, Cascais"
        ' After Reverse the list is no longer in preference order. The sheet must still show
        ' option 2, the first preference in Agr, at its own school.
        tiago.LinhasCandidatura.Reverse()
        beatriz.Processo = 1234
        Dim b As New MLR(New List(Of CandidaturaCab) From {tiago, Cand("Outro", Beta), beatriz}, Agr, "1.º ano")
        ' The Excel bytes are read from memory, and each row is joined into one string.
        Dim folha = MiniExcel.Query(New IO.MemoryStream(Publica(b, Sub(f) AddHandler b.PodesImprimir, Sub() f(), True)), excelType:=ExcelType.XLSX).
            Cast(Of IDictionary(Of String, Object))().Select(Function(r) String.Join("|", r.Values)).ToList()
        ' The header is not the first row, since the sheet has rows above it.
        Dim i = folha.IndexOf("Nome do aluno|N.º identificação|Processo|Opção|Escola|Curso")
        Assert.True(i > 0)
        ' Tiago's row has no process, so that column is empty between the separators.
        Assert.Equal({"Beatriz|CC Beatriz|1234|1|EB da Vila|1.º Ciclo do Ensino Básico",
                      "Tiago|CC Tiago||2|ES do Mar|1.º Ciclo do Ensino Básico"}, folha.Skip(i + 1).ToArray())

        Dim nenhum As New MLR(New List(Of CandidaturaCab) From {Cand("Outro", Beta)}, Agr, "1.º ano")
        ' With nobody in Agr the report only shows the warning; no format window is opened.
        nenhum.Print(False)
        Assert.Equal({"Não existem candidatos redutores para imprimir"}, Avisos())
        Assert.Empty(SWF.Application.OpenForms.OfType(Of PrePrint)())
    End Sub

    ''' <summary>
    ''' Prints as MenuCM does (Print(False), handler on PodesImprimir), picks PDF or Excel in the
    ''' PrePrint window and presses Imprimir; answers the file once PodesImprimir is raised.
    ''' </summary>
    Private Shared Function Publica(botao As IAmReportButton, liga As Action(Of Action), excel As Boolean) As Byte()
        Dim pronto = False
        ' Print(False) must open exactly one PrePrint, which Single below requires. The handler is
        ' attached right after it and before Imprimir is pressed.
        botao.Print(False)
        liga(Sub() pronto = True)
        Dim janela = SWF.Application.OpenForms.OfType(Of PrePrint)().Single()
        DirectCast(janela.Controls.Find(If(excel, "rbExcel", "rbPdf"), False).Single(), SWF.RadioButton).Checked = True
        DirectCast(janela.Controls.Find("btnImprimir", False).Single(), SWF.Button).PerformClick()
        Dim limite = Now.AddSeconds(60)
        ' Pumps the UI every 20 ms until PodesImprimir sets pronto, and fails after 60 seconds.
        While Not pronto
            Assert.True(Now < limite, "PodesImprimir não chegou")
            SWF.Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' PDF holds the published bytes whichever format was chosen; MLR's Excel sheet is read
        ' from it too.
        Return botao.PDF
    End Function

    ''' <summary>The text lines the PDF draws (each cell or title a line), in drawing order.</summary>
    Private Shared Function Texto(pdf As Byte()) As String
        ' Code page 1252 gives one character per byte, so the "%PDF-" header and the drawing
        ' operators can be matched as text.
        Dim s = Text.Encoding.GetEncoding(1252).GetString(pdf)
        Assert.StartsWith("%PDF-", s)
        ' Takes each literal string drawn with Tj, allowing backslash escapes inside, then removes
        ' the escapes. For example, the string \(x\) becomes (x).
        Return String.Join(vbLf, Regex.Matches(s, "\(((?:\\.|[^\\)])*)\) Tj").Cast(Of Match)().
                           Select(Function(m) Regex.Replace(m.Groups(1).Value, "\\(.)", "$1")))
    End Function

    ''' <summary>The texts of the warning boxes open, which it closes.</summary>
    Private Shared Function Avisos() As String()
        ' Warning boxes are found by the caption "Aviso", and each must have exactly one label.
        Dim caixas = SWF.Application.OpenForms.OfType(Of SWF.Form)().Where(Function(f) f.Text = "Aviso").ToList()
        Dim textos = caixas.Select(Function(f) f.Controls.OfType(Of SWF.Label)().Single().Text).ToArray()
        caixas.ForEach(Sub(f) f.Close())
        Return textos
    End Function

End Class
