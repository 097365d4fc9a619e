Imports System.Reflection
Imports ServiceStack
Imports SWF = System.Windows.Forms
Imports InovarSisoDal.CentralCandidaturas
Imports CentralMatriculas

' The actions of MenuCM as Form1 joins them (start, curricular year with the reconciliation of
' getCandidaturas, search, offers, placement lists, complaints), against the database and the central
' server replacement, with the pupils, applications and complaints each test makes.
Public Class MenuCMTests
    Implements IDisposable

    ''' <summary>
    ''' The first three schools belong to agrupamento 172261 and Carcavelos to 172273, the group
    ''' that files complaints in Reclamacao.
    ''' </summary>
    Private Const Secundaria = 343922, Cidadela = 343933, Basica = 343911, Carcavelos = 401911
    ''' <summary>
    ''' Joined as Nomes &amp; " - " &amp; CT, these make a full offer key of cmbOfertas.
    ''' </summary>
    Private Const Nomes = "Escola Secundária Ibn Mucana", CT = "Ensino Secundário, Ciências e Tecnologias"
    ''' <summary>
    ''' Read once per test class instance; last school year's enrolments use ano - 1.
    ''' </summary>
    Private ReadOnly ano As Integer = SharedFunctions.GetAnoLetivoCentral()

    Public Sub New()
        ' Runs before each test: empties the central, rewrites the four schools and the two
        ' pupils, and posts four applications whose central ids follow posting order.
        Central.Limpa()
        Db.Exec("delete from escolas_misi where cod_escola in (@v0, @v1, @v2, @v3)", Secundaria, Cidadela, Basica, Carcavelos)
        ' Only the two documents that Aluno inserts below are removed, so earlier runs leave no
        ' duplicate pupils.
        Db.Exec("delete from i_identaluno where outrodocident in ('91234567', '94567890')")
        For Each e In {(Secundaria, Nomes, 172261), (Cidadela, "Escola Básica e Secundária da Cidadela", 172261),
                       (Basica, "Escola Básica de Alcabideche", 172261), (Carcavelos, "Escola Secundária de Carcavelos", 172273)}
            Db.Exec("insert into escolas_misi (cod_escola, agrup_id, nome) values (@v0, @v1, @v2)", e.Item1, e.Item3, e.Item2)
            ' Db.Exec serves here as a query. Only the group's schools get an i_escolasagrupamento
            ' row, because Aluno looks one up for Basica or Secundaria.
            If e.Item3 = 172261 AndAlso Db.Exec("select 1 from i_escolasagrupamento where codigoescolamisi = @v0", e.Item1.ToString()).Rows.Count = 0 Then
                Db.Exec("insert into i_escolasagrupamento (codigoescolamisi, nomeescola) values (@v0, 'EA')", e.Item1.ToString())
            End If
        Next
        ' Last year's pupils of the group: Ana in the 9th year, Duarte in pre-school.
        Aluno(4501, "Ana Maria Silva", "91234567", 13)
        Aluno(3120, "Duarte Pires", "94567890", 1)
        ' The first two have portal ids and so are portal applications. The third has none and is
        ' a continuation. The fourth asks only curricular year 1, at the school its pupil attended
        ' last year.
        Envia(Cand("CC 91234567", "Ana Maria Silva", "P1001", 0, Linha(1, Secundaria, 14, 278), Linha(2, Carcavelos, 14, 278, 172273)),
              Cand("CC 92345678", "Bruno Costa", "P1002", 0, Linha(1, Cidadela, 14, 280), Linha(2, Secundaria, 14, 278)),
              Cand("CC 93456789", "Carla Sousa", Nothing, 0, Linha(1, Secundaria, 14, 280)),
              Cand("CC 94567890", "Duarte Pires", "P2001", Basica, Linha(1, Basica, 1, 480)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit calls this after each test, so forms left open by a failing test are closed too.
        FechaTodas()
    End Sub

#Region "Data"

    Private Sub Aluno(processo As Integer, nome As String, doc As String, nivel As Integer)
        Dim pkAluno = Insert("insert into i_identaluno (numeroprocesso, nome, id_tipodocident, outrodocident) values (@v0, @v1, 5, @v2)", processo, nome, doc)
        ' Nivel 1 places the pupil at Basica and any other nivel at Secundaria. Rows(0) fails if
        ' the constructor did not create that school's row.
        Dim pkEscola = Db.Exec("select pk_escolaagrupamento from i_escolasagrupamento where codigoescolamisi = @v0", If(nivel = 1, Basica, Secundaria).ToString()).Rows(0)(0)
        ' The class is in last school year, ano - 1, the year whose enrolments the reconciliation
        ' of getCandidaturas reads.
        Dim pkTurma = Insert("insert into m_turma (fk_escola, anolectivo, fk_ano, designacao) values (@v0, @v1, @v2, 'A')", pkEscola, ano - 1, nivel)
        Insert("insert into m_matricula (fk_aluno, fk_turma, fk_nivel, fk_situacaodamatricula, transitaextenso, datamatricula) values (@v0, @v1, @v2, 1, 'Transita', @v3)",
               pkAluno, pkTurma, nivel, New Date(ano - 1, 9, 10))
    End Sub

    Private Function Linha(ordem As Integer, escola As Integer, anoCurricular As Integer, curso As Integer, Optional agrupamento As Integer = 172261) As CandidaturaLinha
        ' NomeCurso comes from Listas.Cursos by code; First throws when the list lacks the code,
        ' so curso must be one it knows.
        Return New CandidaturaLinha With {.OrdemPreferencia = ordem, .CodigoEscola = escola, .AnoCurricular = anoCurricular, .CodigoCurso = curso,
            .NomeCurso = Listas.Cursos().First(Function(c) c.Item1 = curso).Item2, .CodigoAgrupamento = agrupamento}
    End Function

    Private Function Cand(doc As String, nome As String, portal As String, escolaAnterior As Integer, ParamArray linhas As CandidaturaLinha()) As CandidaturaCab
        ' ImportadaDoPortal follows the portal id, so passing Nothing makes a continuation
        ' application.
        Return New CandidaturaCab With {.NumeroDeIdentificacao = doc, .NomeAluno = nome, .AnoLetivo = ano, .IdMatriculaDoPortal = portal,
            .ImportadaDoPortal = portal IsNot Nothing, .CodigoEscolaAnoAnterior = escolaAnterior, .DataNascimento = #2011-03-04#, .LinhasCandidatura = linhas.ToList()}
    End Function

    ''' <summary>Posts the applications as the import does (CentralCandidaturasService.EnviaCandidaturasV2).</summary>
    Private Sub Envia(ParamArray c As CandidaturaCab())
        ' Unlike the constants in ImportadorXLSXTests, the municipality and agrupamento come from
        ' the program's own settings.
        Dim r = CentralCandidaturasService.EnviaCandidaturasV2(SharedFunctions.GetCodMunicipio, SharedFunctions.GetCodAgrupamento, c.ToList(), ano, "teste", Nothing)
        ' Every per-application answer must report success, or the setup fails before the test
        ' body runs.
        Assert.All(r.Values, Sub(m) Assert.Contains("sucesso", m))
    End Sub

    ''' <summary>The application as the central holds it: Ana, Bruno, Carla and Duarte are 1 to 4.</summary>
    Private Function DaCentral(id As Integer) As CandidaturaCab
        Return New CandidaturasController().getCandidaturaByID(id)
    End Function

    ''' <summary>A pending complaint of agrupamento 172273 against this one's area, as the central keeps it in dados.json.</summary>
    Private Sub Reclamacao(id As Integer, idCandidatura As Integer)
        ' The document and name are copied from the central's copy, so the complaint matches that
        ' application.
        Dim c = DaCentral(idCandidatura)
        Dim r As New Reclamacao With {.Id = id, .NumeroDeIdentificacao = c.NumeroDeIdentificacao, .Nome = c.NomeAluno, .CodigoAgrupamentoReclama = 172273, .CodigoEscolaReclama = Carcavelos,
            .NomeEscolaReclama = "Escola Secundária de Carcavelos", .CodigoAgrupamentoReclamado = 172261, .CodigoEscolaReclamada = Secundaria,
            .MoradaReclamada = "Rua das Flores " & id, .DataReclamacao = Now, .Estado = EstadoReclamacao.Pendente, .AnoLetivo = ano, .IDCandidatura = idCandidatura}
        Dim ficheiro = IO.Path.Combine(Central.Pasta, "dados.json")
        Dim texto = IO.File.ReadAllText(ficheiro)
        ' The complaint is spliced into the text right after "Reclamacoes":[. A comma follows only
        ' when the array already had entries, so the file stays valid JSON. This relies on that
        ' exact text with no spaces.
        IO.File.WriteAllText(ficheiro, texto.Replace("""Reclamacoes"":[", """Reclamacoes"":[" & r.ToJson() & If(texto.Contains("""Reclamacoes"":[]"), "", ",")))
    End Sub

    ''' <summary>The central's published placement lists: these files for the 10th year, nothing else.</summary>
    Private Function Publica(ParamArray ficheiros As String()) As String
        Dim raiz = IO.Path.Combine(Central.Pasta, "colocados")
        ' The old tree is deleted so that only the files named here are published.
        If IO.Directory.Exists(raiz) Then IO.Directory.Delete(raiz, True)
        ' The path is school year, then curricular year 14, the same id the tests select in
        ' cmbAno.
        Dim pasta = IO.Directory.CreateDirectory(IO.Path.Combine(raiz, ano.ToString(), "14")).FullName
        For Each f In ficheiros
            IO.File.WriteAllText(IO.Path.Combine(pasta, f), f)
        Next
        ' The root is returned so the caller can delete it in its Finally.
        Return raiz
    End Function

#End Region

#Region "The program"

    Private Function Abre() As MenuCM
        Dim f As New Form1
        f.Show()
        ' DoEvents lets Form1's load work run before the MenuCM it hosts is looked up.
        SWF.Application.DoEvents()
        Return f.Controls.OfType(Of MenuCM).Single()
    End Function

    Private Shared Function Ctl(Of T As SWF.Control)(pai As SWF.Control, nome As String) As T
        ' Takes the first match, so a name used twice under pai resolves to the first control
        ' found.
        Return DirectCast(pai.Controls.Find(nome, True).First(), T)
    End Function

    ''' <summary>Raises a control's event as the user does (OnLeave, OnKeyDown, OnCellClick...).</summary>
    Private Shared Sub Evento(c As Object, metodo As String, e As EventArgs)
        ' Finds by reflection the protected instance raiser with that name and one parameter that
        ' accepts e. First throws when none matches, and DoEvents then runs the work the handler
        ' queued.
        c.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(x) x.Name = metodo AndAlso x.GetParameters().Length = 1 AndAlso
                                                                                         x.GetParameters()(0).ParameterType.IsInstanceOfType(e)).Invoke(c, {e})
        SWF.Application.DoEvents()
    End Sub

    Private Shared Sub Clica(dg As SWF.DataGridView, linha As Integer, coluna As String)
        ' CurrentCell is set first, so handlers that read the current cell or row see the clicked
        ' one, as after a real click.
        dg.CurrentCell = dg.Rows(linha).Cells(coluna)
        Evento(dg, "OnCellClick", New SWF.DataGridViewCellEventArgs(dg.Columns(coluna).Index, linha))
    End Sub

    Private Shared Function Coluna(dg As SWF.DataGridView, nome As String) As List(Of String)
        Return dg.Rows.Cast(Of SWF.DataGridViewRow).Select(Function(r) CStr(r.Cells(nome).Value)).ToList()
    End Function

    Private Shared Function Portal(m As MenuCM) As SWF.DataGridView
        Return Ctl(Of SWF.DataGridView)(Ctl(Of SWF.Control)(m, "TabCandidatos"), "dgMatriculas")
    End Function

    Private Shared Function Continuacao(m As MenuCM) As SWF.DataGridView
        Return Ctl(Of SWF.DataGridView)(Ctl(Of SWF.Control)(m, "tabAlunosContinuacao"), "DG")
    End Function

    Private Shared Sub Escolhe(m As MenuCM, idAno As Integer)
        ' SelectedValue is the curricular year id. Setting 0, as the reconciliation test does,
        ' clears the year and the grids.
        Ctl(Of SWF.ComboBox)(m, "cmbAno").SelectedValue = idAno
        SWF.Application.DoEvents()
    End Sub

    ''' <summary>Answers the download's message box (modal) once it shows.</summary>
    Private Shared Sub FechaAvisos()
        ' A modal box would block the calling thread inside the click. A WinForms timer still
        ' ticks in the modal message loop and closes every modal form it finds, so the timer must
        ' be started before the click.
        Dim t As New SWF.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f In SWF.Application.OpenForms.Cast(Of SWF.Form).Where(Function(x) x.Modal).ToList()
                                   f.Close()
                                   t.Dispose()
                               Next
                           End Sub
        t.Start()
    End Sub

    Private Shared Function Aberta(Of T As SWF.Form)() As T
        ' This is the most recently opened form of that type, or Nothing when none is open.
        Return SWF.Application.OpenForms.OfType(Of T).LastOrDefault()
    End Function

#End Region

    <Fact>
    Public Sub ArranqueMostraAnosEListasPublicadas()
        Dim raiz = Publica("colocados.pdf")
        Try
            Dim m = Abre()
            Dim anos = Ctl(Of SWF.ComboBox)(m, "cmbAno")
            ' Holds 14 year items, with the placeholder as text until a year is chosen. The
            ' functions panel stays disabled until then.
            Assert.Equal(14, anos.Items.Count)
            Assert.Equal("<Ano curricular>", anos.Text)
            Assert.False(Ctl(Of SWF.Control)(m, "PAFuncionalidades").Enabled)
            Assert.True(Ctl(Of SWF.Control)(m, "lblDocs").Visible)
            Assert.False(Ctl(Of SWF.Control)(m, "btnNovasCandidaturas").Visible)
        Finally
            ' The published tree is removed before the last check, so a fresh menu finds no lists
            ' and hides lblDocs.
            IO.Directory.Delete(raiz, True)
        End Try
        Assert.False(Ctl(Of SWF.Control)(Abre(), "lblDocs").Visible)
    End Sub

    ''' <summary>The tabs load, matched pupils are corrected at the central, others hide their process number, pre-school stays are validated.</summary>
    <Fact>
    Public Sub AnoCarregaSeparadoresEReconciliaComMatriculas()
        ' The complaint is written before the menu opens, so loading year 14 opens JReclamacao
        ' with it.
        Reclamacao(1, 1)
        Dim m = Abre()
        Escolhe(m, 14)
        Assert.True(Ctl(Of SWF.Control)(m, "PAFuncionalidades").Enabled)
        ' Only the portal applications appear on this tab; the one without a portal id appears
        ' under continuation.
        Assert.Equal({"Ana Maria Silva", "Bruno Costa"}, Coluna(Portal(m), "dgtNome"))
        ' Only the application matched to last year's enrolment shows its process number; the
        ' unmatched one's is hidden.
        Assert.Equal({"4501", ""}, Coluna(Portal(m), "dgProcesso"))
        Assert.Contains("Carla Sousa", Coluna(Continuacao(m), "dgtNome"))
        Assert.Equal("Importação não realizada", Ctl(Of SWF.Control)(m, "lblAviso").Text)
        Assert.Equal(1, Aberta(Of JReclamacao)().reclamacoesCtrl.Reclamacoes.Count)

        ' The reconciliation wrote back to the central the matched pupil's process and last year's
        ' school.
        Dim ana = DaCentral(1)
        Assert.True(ana.CorrigidaPeloInovarAlunos)
        Assert.Equal({4501, Secundaria}, {ana.Processo, ana.CodigoEscolaAnoAnterior})
        Assert.True(SharedFunctions.ProcessoOculto("CC 92345678"))
        Assert.False(SharedFunctions.ProcessoOculto("CC 91234567"))

        Escolhe(m, 1)
        ' Choosing year 1 validates the single line, whose school is the one the pupil attended
        ' last year, and the grid colours that row.
        Assert.True(DaCentral(4).LinhasCandidatura.Single().Validada)
        Assert.Equal(Drawing.Color.MediumAquamarine, Portal(m).Rows(0).DefaultCellStyle.BackColor)

        Escolhe(m, 0)
        ' Year 0 empties both grids and disables the functions panel again.
        Assert.Equal(0, Portal(m).RowCount + Continuacao(m).RowCount)
        Assert.False(Ctl(Of SWF.Control)(m, "PAFuncionalidades").Enabled)
    End Sub

    <Fact>
    Public Sub PesquisaPorNomeELimpar()
        Dim m = Abre()
        Escolhe(m, 14)
        Dim texto = Ctl(Of SWF.TextBox)(m, "txtFiltro")
        ' Accents are ignored, and each name that matches one of the words is kept, whichever tab
        ' it is on.
        texto.Text = "sílva sóusa"
        Ctl(Of SWF.Button)(m, "btnFiltro").PerformClick()
        Assert.Equal({"Ana Maria Silva"}, Coluna(Portal(m), "dgtNome"))
        Assert.Equal({"Carla Sousa"}, Coluna(Continuacao(m), "dgtNome"))
        texto.Text = "92345678"
        ' Enter in the box filters as the button does, here by document number.
        Evento(texto, "OnKeyDown", New SWF.KeyEventArgs(SWF.Keys.Enter))
        Assert.Equal({"Bruno Costa"}, Coluna(Portal(m), "dgtNome"))

        Ctl(Of SWF.Button)(m, "btnLimpar").PerformClick()
        ' Clearing restores the full list on both tabs.
        Assert.Equal(2, Portal(m).RowCount)
        Assert.Equal(2, Continuacao(m).RowCount)
        Evento(texto, "OnLeave", EventArgs.Empty)
        ' Leaving the box empty after clearing brings back the watermark.
        Assert.StartsWith("Procurar por nome", texto.Text)
    End Sub

    <Fact>
    Public Sub FiltroPorOfertaNosSeparadores1e2()
        Dim m = Abre()
        Escolhe(m, 14)
        Dim ofertas = Ctl(Of SWF.ComboBox)(m, "cmbOfertas")
        ' The value is the full "school - course" key, not the shortened text shown.
        ofertas.SelectedValue = Nomes & " - " & CT
        SWF.Application.DoEvents()
        ' Tab 1: a preference at the school and one in the course; tab 2: the first choice exactly
        ' (Bruno's is at another school, Carla's in another course).
        Assert.Equal({"Ana Maria Silva", "Bruno Costa"}, Coluna(Portal(m), "dgtNome").OrderBy(Function(x) x))
        Assert.Empty(Coluna(Continuacao(m), "dgtNome"))
        ' Index 0 is "<Todas as ofertas>", which removes the offer filter.
        ofertas.SelectedIndex = 0
        SWF.Application.DoEvents()
        Assert.Equal(2, Continuacao(m).RowCount)
    End Sub

    <Fact>
    Public Sub DescarregaListasDeColocados()
        Dim raiz = Publica("lista.pdf", "lista.xlsx")
        ' GetFullPath resolves against the current directory, where the download is expected to be
        ' written.
        Dim destino = IO.Path.GetFullPath("downloads/colocados.zip")
        Try
            Dim m = Abre()
            Evento(Ctl(Of SWF.LinkLabel)(m, "lblDocs"), "OnLinkClicked", New SWF.LinkLabelLinkClickedEventArgs(Nothing))
            Dim docs = Aberta(Of JDocumentos)()
            Dim dg = Ctl(Of SWF.DataGridView)(docs, "DG")
            ' Both files sit in curricular year 14 and appear as one level row.
            Assert.Equal({"10.º Ano, Ensino Secundário"}, Coluna(dg, "dgtNivel"))
            ' Armed before the click, because the click blocks on the download's message box until
            ' the timer closes it.
            FechaAvisos()
            Clica(dg, 0, "dgtExcel")
            Using zip = IO.Compression.ZipFile.OpenRead(destino)
                ' The Excel column downloads only the .xlsx file; the .pdf is left out of the
                ' archive.
                Assert.Equal({"lista.xlsx"}, zip.Entries.Select(Function(e) e.Name))
            End Using
        Finally
            IO.Directory.Delete(raiz, True)
        End Try
    End Sub

    <Fact>
    Public Sub ReclamacoesListaAceitaContestaEVisualiza()
        Reclamacao(1, 1)
        Reclamacao(2, 2)
        Dim m = Abre()
        ' Option index 2 opens the complaints window.
        Ctl(Of SWF.ComboBox)(m, "cmbOpcoes").SelectedIndex = 2
        SWF.Application.DoEvents()
        Dim j = Aberta(Of JReclamacao)()
        Dim dg = Ctl(Of SWF.DataGridView)(j, "dg")
        Dim nomes = Coluna(dg, "colNomeAluno")
        Assert.Equal({"Ana Maria Silva", "Bruno Costa"}, nomes.OrderBy(Function(x) x))

        ' Not recorded by the central, the complaint stays.
        Central.Inacessivel(Sub() Clica(dg, nomes.IndexOf("Bruno Costa"), "colAceitar"))
        ' While the central is unreachable the acceptance is not recorded, and both rows remain.
        Assert.Equal(2, dg.RowCount)
        Clica(dg, nomes.IndexOf("Bruno Costa"), "colConsultar")
        ' Consulting opens the application form for the complaint's IDCandidatura, 2 here.
        Assert.Equal(2, Aberta(Of JMunicipiosFichaDeCandidatura)().candidatura.Id)
        ' The row index is looked up again from the current grid rather than reusing nomes.
        Clica(dg, Coluna(dg, "colNomeAluno").IndexOf("Ana Maria Silva"), "colAceitar")
        Assert.Equal({"Bruno Costa"}, Coluna(dg, "colNomeAluno"))
        Clica(dg, 0, "colManter")
        ' Contesting the remaining complaint empties the window, and a new controller finds none
        ' left at the central.
        Assert.Equal(0, dg.RowCount)
        Assert.Empty(New ReclamacaoController().Reclamacoes)
        ' Accepting the complaint against application 1 marks its line at the complaining school,
        ' Carcavelos, as Influencia.
        Assert.Equal(SitsInfluencia.Influencia, CType(DaCentral(1).LinhasCandidatura.First(Function(l) l.CodigoEscola = Carcavelos).SitInfluenciaMoradaAluno, SitsInfluencia))
    End Sub

    ''' <summary>Rule: the offer's key is the full "Escola - Curso" text (only the group's schools), shown shortened, and found again from the key.</summary>
    <Fact>
    Public Sub Regra_ChaveDaOfertaEscolaCursoIdaEVolta()
        Dim m = Abre()
        Escolhe(m, 14)
        Dim ofertas = Ctl(Of SWF.ComboBox)(m, "cmbOfertas")
        ' The keys come from the "Key" column of the bound rows, not from the text shown.
        Dim chaves = ofertas.Items.Cast(Of DataRowView).Select(Function(r) CStr(r("Key"))).ToList()
        ' Carcavelos lies outside the group and the Basica line is for year 1, so neither gives an
        ' offer here.
        Assert.Equal({"<Todas as ofertas>", Nomes & " - " & CT, "Escola Básica e Secundária da Cidadela - Ensino Secundário, Línguas e Humanidades"}.OrderBy(Function(x) x), chaves.OrderBy(Function(x) x))
        ofertas.SelectedValue = chaves.First(Function(k) k.Contains("Cidadela"))
        SWF.Application.DoEvents()
        ' The shown text is shortened, so it differs from the key it was found by.
        Assert.NotEqual(ofertas.SelectedValue, ofertas.Text)
        Assert.Equal({"Bruno Costa"}, Coluna(Portal(m), "dgtNome"))
        Assert.Equal({"Bruno Costa"}, Coluna(Continuacao(m), "dgtNome"))
    End Sub

    ''' <summary>Rule: portal applications come first; a continuation one of the same person and school year sharing a curricular year is left out whole.</summary>
    <Fact>
    Public Sub Regra_ListaCandidaturasPortalPrecedeContinuacao()
        ' A continuation application with the same document and school year shares curricular year
        ' 14 with the portal one P1002.
        Envia(Cand("CC 92345678", "Bruno Costa", Nothing, 0, Linha(1, Secundaria, 14, 280), Linha(2, Secundaria, 15, 280)))
        Dim m = Abre()
        Escolhe(m, 14)
        ' The continuation grid still shows it, so three rows appear there.
        Assert.Equal(3, Continuacao(m).RowCount)
        ' The private GetListaCandidaturas is called by reflection; it is what the rule is about.
        Dim lista = DirectCast(GetType(MenuCM).GetMethod("GetListaCandidaturas", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m, Nothing), List(Of CandidaturaCab))
        ' Only the portal application of that document remains, and the continuation one is
        ' dropped with both its lines.
        Assert.Equal({"Ana Maria Silva/P1001", "Bruno Costa/P1002", "Carla Sousa/"}, lista.Select(Function(c) c.NomeAluno & "/" & c.IdMatriculaDoPortal).OrderBy(Function(x) x))
    End Sub

    ''' <summary>Rule: the watermark counts as no search, goes when the box is entered, and comes back only to an empty box.</summary>
    <Fact>
    Public Sub Regra_MarcaDeAgua()
        Dim m = Abre()
        Escolhe(m, 14)
        Dim texto = Ctl(Of SWF.TextBox)(m, "txtFiltro")
        ' Right after loading, the box holds the watermark text.
        Dim marca = texto.Text
        ' Filtering with only the watermark in the box leaves both portal rows.
        Ctl(Of SWF.Button)(m, "btnFiltro").PerformClick()
        Assert.Equal(2, Portal(m).RowCount)
        Evento(texto, "OnEnter", EventArgs.Empty)
        Assert.Equal("", texto.Text)
        Evento(texto, "OnLeave", EventArgs.Empty)
        Assert.Equal(marca, texto.Text)
        texto.Text = "Costa"
        ' A typed search is kept when the box is left.
        Evento(texto, "OnLeave", EventArgs.Empty)
        Assert.Equal("Costa", texto.Text)
    End Sub

    ''' <summary>The central's periods open editing and sending per school year and curricular year; below 1 nothing is asked.</summary>
    <Fact>
    Public Sub Central_PermiteEdicaoEEnvioPorPeriodo()
        Dim ficheiro = IO.Path.Combine(Central.Pasta, "configuracao.json")
        ' The central's configuration is replaced for this test and restored in the Finally.
        Dim original = IO.File.ReadAllText(ficheiro)
        ' One period for year 14 allows editing but not sending; the other is for year 0 and
        ' allows both.
        IO.File.WriteAllText(ficheiro, "{""Periodos"":[{""AnoLetivo"":" & ano & ",""AnoCurricular"":14,""Edicao"":true,""Envio"":false}," &
                                       "{""AnoLetivo"":" & ano & ",""AnoCurricular"":0,""Edicao"":true,""Envio"":true}]}")
        Try
            Assert.True(SharedFunctions.CentralPermiteEdicao(14))
            Assert.False(SharedFunctions.CentralPermiteEnvio(14))
            ' Year 15 has no period, so editing is refused.
            Assert.False(SharedFunctions.CentralPermiteEdicao(15))
            ' The year 0 period is present, yet both answers are False for that year.
            Assert.False(SharedFunctions.CentralPermiteEdicao(0))
            Assert.False(SharedFunctions.CentralPermiteEnvio(0))
        Finally
            IO.File.WriteAllText(ficheiro, original)
        End Try
    End Sub

    ''' <summary>An accepted complaint leaves the list; contesting one the central refuses (already decided) keeps it.</summary>
    <Fact>
    Public Sub Central_ReclamacaoAceitaEContestacaoRecusada()
        Reclamacao(1, 1)
        Dim c As New ReclamacaoController
        ' Single requires that exactly the one complaint written above is pending.
        Dim r = c.Reclamacoes.Single()
        c.AceitaReclamacao(r)
        Assert.Empty(c.Reclamacoes)
        ' Adding it back by hand lets the test contest a complaint the central has already
        ' decided.
        c.Reclamacoes.Add(r)
        c.NaoAceitaReclamacao(r)
        Assert.Equal({r}, c.Reclamacoes)
        ' A fresh controller shows that the central no longer lists it, though the local list kept
        ' it.
        Assert.Empty(New ReclamacaoController().Reclamacoes)
    End Sub

End Class
