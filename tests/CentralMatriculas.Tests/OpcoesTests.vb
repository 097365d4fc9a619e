Imports System.ComponentModel
Imports System.Reflection
Imports MiniExcelLibs
Imports SWF = System.Windows.Forms
Imports Gizmox.WebGUI.Common.Resources
Imports InovarSisoDal.CentralCandidaturas
Imports CentralMatriculas

' The actions of MenuCM's "Opções" combo and of its "Candidatura manual" button, through MenuCM's own handlers
' and the forms they open, against the database and the central server replacement, with the schools,
' pupils and applications each test makes.
Public Class OpcoesTests
    Implements IDisposable

    Private Const Norte = 302101, Sul = 302102, Mafra = 302120, AgrMafra = 171950
    Private Const NomeNorte = "Escola Básica do Bairro Norte", NomeSul = "Escola Básica do Bairro Sul"
    ''' <summary>
    ''' Read once per test instance; it is the school year of every application made here, and the
    ''' year before it dates the class of the pupils in Alunos8Ano.
    ''' </summary>
    Private ReadOnly ano As Integer = SharedFunctions.GetAnoLetivoCentral()

    ''' <summary>
    ''' Clears the central server replacement through Central.Limpa, then makes the group,
    ''' municipality and school rows the tests need, so that each test starts from the same data.
    ''' </summary>
    Public Sub New()
        Central.Limpa()
        ' A group row is inserted only when its code is absent, so the constructor can run before
        ' every test without duplicate keys. The second item is the municipality code as text,
        ' 1105 for group 172261 and 1109 for AgrMafra.
        For Each a In {(172261, "1105"), (AgrMafra, "1109")}
            If Db.Exec("select 1 from agrupamentos_misi where cod_agrupamento = @v0", a.Item1).Rows.Count = 0 Then
                Db.Exec("insert into agrupamentos_misi (cod_agrupamento, nome_agrupamento, concelho) values (@v0, 'Agrupamento', @v1)", a.Item1, a.Item2)
            End If
        Next
        ' The municipality row for 1109 is deleted and inserted again, so it holds the name Mafra
        ' whatever an earlier run left behind.
        Db.Exec("delete from concelhos_misi where codconc = '1109'")
        Db.Exec("insert into concelhos_misi (codconc, idwinga, concelho) values ('1109', 1109, 'Mafra')")
        ' The three schools are deleted before the loop inserts them again, so repeated runs do
        ' not collide on cod_escola.
        Db.Exec("delete from escolas_misi where cod_escola in (@v0, @v1, @v2)", Norte, Sul, Mafra)
        For Each e In {(Norte, 172261, NomeNorte), (Sul, 172261, NomeSul), (Mafra, AgrMafra, "Escola Básica de Mafra")}
            Db.Exec("insert into escolas_misi (cod_escola, agrup_id, nome) values (@v0, @v1, @v2)", e.Item1, e.Item2, e.Item3)
            ' Only schools of group 172261 (Norte and Sul) get an i_escolasagrupamento row, keyed
            ' by the school code as text. Alunos8Ano later reads the Norte row's key from that
            ' table to place its class. The Mafra school gets no such row.
            If e.Item2 = 172261 AndAlso Db.Exec("select 1 from i_escolasagrupamento where codigoescolamisi = @v0", e.Item1.ToString()).Rows.Count = 0 Then
                Db.Exec("insert into i_escolasagrupamento (codigoescolamisi, nomeescola) values (@v0, 'EB')", e.Item1.ToString())
            End If
        Next
    End Sub

    ''' <summary>
    ''' Calls FechaTodas after each test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        FechaTodas()
    End Sub

#Region "Data"

    ''' <summary>
    ''' The municipality follows from the group: AgrMafra gives 1109 and any other group gives 1105.
    ''' For example, Linha(1, Mafra, 9, AgrMafra) gives municipality 1109, and Linha(2, Norte, 9)
    ''' gives group 172261 and municipality 1105. The course is always 521.
    ''' </summary>
    Private Function Linha(ordem As Integer, escola As Integer, anoCurricular As Integer, Optional agrupamento As Integer = 172261) As CandidaturaLinha
        Return New CandidaturaLinha With {.OrdemPreferencia = ordem, .CodigoEscola = escola, .AnoCurricular = anoCurricular, .CodigoAgrupamento = agrupamento,
            .CodigoMunicipio = If(agrupamento = AgrMafra, 1109, 1105), .CodigoCurso = 521, .NomeCurso = "1.º Ciclo do Ensino Básico"}
    End Function

    ''' <summary>
    ''' ImportadaDoPortal is True exactly when a portal id is given. The tests pass Nothing for
    ''' applications that the option forms treat as continuation applications (ckbContinuacao,
    ''' tabAlunosContinuacao). The document always gets the "CC " prefix, which the later look-ups
    ''' by NumeroDeIdentificacao rely on.
    ''' </summary>
    Private Function Cand(doc As String, nome As String, portal As String, ParamArray linhas As CandidaturaLinha()) As CandidaturaCab
        Return New CandidaturaCab With {.NumeroDeIdentificacao = "CC " & doc, .NomeAluno = nome, .AnoLetivo = ano, .IdMatriculaDoPortal = portal,
            .ImportadaDoPortal = portal IsNot Nothing, .DataNascimento = #2019-03-04#, .NomeEncEduc = "EE de " & nome, .LinhasCandidatura = linhas.ToList()}
    End Function

    ''' <summary>Posts the applications as the import does (CentralCandidaturasService.EnviaCandidaturasV2).</summary>
    Private Sub Envia(ParamArray c As CandidaturaCab())
        ' Each answer must contain "sucesso". An application the central refuses therefore fails
        ' the test here, at setup, instead of showing up later as a missing row.
        Dim r = CentralCandidaturasService.EnviaCandidaturasV2(SharedFunctions.GetCodMunicipio, SharedFunctions.GetCodAgrupamento, c.ToList(), ano, "teste", Nothing)
        Assert.All(r.Values, Sub(m) Assert.Contains("sucesso", m))
    End Sub

    ''' <summary>The group's applications the central holds for the curricular year.</summary>
    Private Shared Function NaCentral(anoCurricular As Integer) As List(Of CandidaturaCab)
        ' Reads through CandidaturasController, the same path the program uses, so the assertions
        ' see what the central stores and not the objects the test built.
        Return New CandidaturasController().getCandidaturas(anoCurricular)
    End Function

    ''' <summary>
    ''' Last year's 8.º ano pupils of the Bairro Norte school: (process, name, averbamento). Their
    ''' documents are "CC 3200000" plus the last digit of the process.
    ''' </summary>
    Private Sub Alunos8Ano(ParamArray alunos As (processo As Integer, nome As String, averb As String)())
        ' Process numbers 7201 to 7299 belong to this helper. Their enrolments are deleted first
        ' because they point to the pupils deleted on the next line.
        Db.Exec("delete from m_matricula where fk_aluno in (select pk_identaluno from i_identaluno where numeroprocesso between 7201 and 7299)")
        Db.Exec("delete from i_identaluno where numeroprocesso between 7201 and 7299")
        ' Rows(0) needs the i_escolasagrupamento row the constructor made for Norte.
        Dim pkEscola = Db.Exec("select pk_escolaagrupamento from i_escolasagrupamento where codigoescolamisi = @v0", Norte.ToString()).Rows(0)(0)
        ' The class is dated the year before ano, with fk_ano 12. Insert's result is used as the
        ' new row's key.
        Dim pkTurma = Insert("insert into m_turma (fk_escola, anolectivo, fk_ano, designacao) values (@v0, @v1, 12, 'B')", pkEscola, ano - 1)
        ' Internal course code 277. The repetentes test expects it as the CodigoCurso of the
        ' application it creates.
        Dim pkCurso = Insert("insert into c_curso (codigo_interno) values (277)")
        ' The inner Insert runs first and makes the curricular matrix for the course. Its key then
        ' links that matrix to the class through the curricular offer.
        Insert("insert into m_ofertacurricular (fk_turma, fk_matrizcurricular) values (@v0, @v1)", pkTurma, Insert("insert into c_matrizcurricular (fk_curso) values (@v0)", pkCurso))
        For Each a In alunos
            ' The document is "3200000" joined to process Mod 10, because & binds more loosely
            ' than Mod. For example, process 7201 gives "32000001", which the test then looks up
            ' as "CC 32000001".
            Dim pkAluno = Insert("insert into i_identaluno (numeroprocesso, nome, nascimento, id_tipodocident, outrodocident) values (@v0, @v1, '2012-05-05', 5, @v2)",
                                 a.processo, a.nome, "3200000" & a.processo Mod 10)
            ' A Nothing averbamento is stored as DBNull, which leaves the pupil without one. The
            ' form then flags that pupil and does not offer them. Every enrolment is dated 10
            ' September of the previous year.
            Insert("insert into m_matricula (fk_aluno, fk_turma, fk_nivel, fk_situacaodamatricula, transitaextenso, datamatricula) values (@v0, @v1, 12, 1, @v2, @v3)",
                   pkAluno, pkTurma, If(a.averb, CObj(DBNull.Value)), New Date(ano - 1, 9, 10))
        Next
    End Sub

#End Region

#Region "The program"

    ''' <summary>
    ''' The MenuCM must be the only one among Form1's direct controls, or Single throws. With idAno
    ''' 0 the year combo is left untouched, which the import test uses to get the "select a
    ''' curricular year" message.
    ''' </summary>
    Private Function Abre(Optional idAno As Integer = 0) As MenuCM
        Dim f As New Form1
        f.Show()
        SWF.Application.DoEvents()
        Dim m = f.Controls.OfType(Of MenuCM).Single()
        ' Setting SelectedValue fires the combo's handler; the DoEvents after it lets the menu
        ' reload for that year.
        If idAno > 0 Then Ctl(Of SWF.ComboBox)(m, "cmbAno").SelectedValue = idAno
        SWF.Application.DoEvents()
        Return m
    End Function

    Private Shared Sub Opcao(m As MenuCM, indice As Integer)
        ' Choosing an index runs MenuCM's handler for that option, just as a user pick would. The
        ' tests use indices 1 to 8.
        Ctl(Of SWF.ComboBox)(m, "cmbOpcoes").SelectedIndex = indice
        SWF.Application.DoEvents()
    End Sub

    Private Shared Function Ctl(Of T As SWF.Control)(pai As SWF.Control, nome As String) As T
        ' Find searches nested controls too, and First takes the first match. Where two controls
        ' share a name, a test must reach the right one through its parent instead.
        Return DirectCast(pai.Controls.Find(nome, True).First(), T)
    End Function

    ''' <summary>Pumps the UI until the function answers something (a form, a file...).</summary>
    Private Shared Function Espera(Of T)(f As Func(Of T)) As T
        ' The deadline is 60 seconds. The loop body runs at least once, so f is always asked once
        ' even if the UI is already in the expected state.
        Dim fim = Now.AddSeconds(60)
        Do
            SWF.Application.DoEvents()
            Dim r = f()
            ' Nothing and False both mean "not yet". Any other answer, including Boolean True,
            ' ends the wait. For example, a File.Exists check returns True once the file is there.
            If r IsNot Nothing AndAlso Not r.Equals(False) Then Return r
            Threading.Thread.Sleep(20)
        Loop While Now < fim
        ' On timeout the message lists the type of every open form, marking hidden ones
        ' "(oculto)", to show what opened instead of the expected form.
        Throw New TimeoutException(String.Join(", ", SWF.Application.OpenForms.Cast(Of SWF.Form).Select(Function(x) x.GetType().Name & If(x.Visible, "", "(oculto)"))))
    End Function

    Private Shared Function Aberta(Of T As SWF.Form)() As T
        ' Takes the most recently opened visible form of the type. Until it shows the answer is
        ' Nothing, so Espera keeps pumping.
        Return Espera(Function() SWF.Application.OpenForms.OfType(Of T).LastOrDefault(Function(f) f.Visible))
    End Function

    ''' <summary>Presses the button of the message box (MyMsg) that has it; answers the message.</summary>
    Private Shared Function Responde(botao As String) As String
        ' A message box is recognised as a visible form that has a PictureBox and a button with
        ' the given text. The last such form is taken, so with nested boxes the newest one is
        ' answered.
        Dim f = Espera(Function() SWF.Application.OpenForms.Cast(Of SWF.Form).LastOrDefault(
                           Function(x) x.Visible AndAlso x.Controls.OfType(Of SWF.Button).Any(Function(b) b.Text = botao) AndAlso x.Controls.OfType(Of SWF.PictureBox).Any()))
        ' The message is read from the first label before the button is pressed.
        Dim msg = f.Controls.OfType(Of SWF.Label).First().Text
        f.Controls.OfType(Of SWF.Button).First(Function(b) b.Text = botao).PerformClick()
        SWF.Application.DoEvents()
        Return msg
    End Function

    Private Shared Sub Clica(f As SWF.Control, botao As String)
        Ctl(Of SWF.Button)(f, botao).PerformClick()
        SWF.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Chooses the format in the report's format window (PrePrint) and waits for the download; the
    ''' download's message box (modal) is closed as it shows. Answers the file.
    ''' </summary>
    Private Shared Function Descarrega(nome As String, Optional excel As Boolean = False) As String
        ' The path is relative to the current directory's "downloads" folder. The file is deleted
        ' first so the wait below can only be satisfied by the new download.
        Dim ficheiro = IO.Path.Combine(IO.Path.GetFullPath("downloads"), nome & If(excel, ".xlsx", ".pdf"))
        IO.File.Delete(ficheiro)
        Dim pre = Aberta(Of EnsinoBasico.PrintHelper.PrePrint)()
        Ctl(Of SWF.RadioButton)(pre, If(excel, "rbExcel", "rbPdf")).Checked = True
        ' Every 200 ms the timer closes any modal form. Otherwise the download's message box would
        ' block the PrePrint click from returning.
        Dim t As New SWF.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub() SWF.Application.OpenForms.Cast(Of SWF.Form).Where(Function(x) x.Modal).ToList().ForEach(Sub(x) x.Close())
        t.Start()
        Clica(pre, "btnImprimir")
        ' Waits first for a non-empty file, then for every modal form to close, and only then
        ' stops the timer.
        Espera(Function() IO.File.Exists(ficheiro) AndAlso New IO.FileInfo(ficheiro).Length > 0)
        Espera(Function() Not SWF.Application.OpenForms.Cast(Of SWF.Form).Any(Function(x) x.Modal))
        t.Dispose()
        Return ficheiro
    End Function

    Private Shared Function Linhas(dg As SWF.DataGridView) As List(Of SWF.DataGridViewRow)
        Return dg.Rows.Cast(Of SWF.DataGridViewRow).ToList()
    End Function

#End Region

    <Fact>
    Public Sub Importar_EnviaAsCandidaturasDoAnoApagaAsAnuladasEMostraOResultado()
        ' Application 7103 is already at the central. The spreadsheet marks it "Anulado", so the
        ' import has to remove it.
        Envia(Cand("33000003", "Sofia Reis", "7103", Linha(1, Norte, 5)))
        ' GetTempFileName creates an empty file. Adding ".xlsx" gives a new path, which is the one
        ' MiniExcel writes.
        Dim xlsx = IO.Path.GetTempFileName() & ".xlsx"
        ' Builds one spreadsheet row keyed by the portal's column headers. Every row has Norte as
        ' preference 1 and Sul as preference 2.
        Dim linhaXlsx = Function(processo As String, estado As String, nome As String, doc As String, anoTipo As String) _
            New Dictionary(Of String, Object) From {{"PM Nº Processo", processo}, {"PM Estado Atual da Matrícula", estado}, {"EE Tipo Relação com o aluno", "Mãe"},
                {"EE Nome Completo", "EE de " & nome}, {"A Nome Completo", nome}, {"A Tipo Documento Identificação", "Cartão de Cidadão"},
                {"A Nº Documento de Identificação", doc}, {"A Data Nascimento Aluno", "2020-04-01"}, {"P1 Cod Escola", Norte.ToString()}, {"P1 Nome Escola", NomeNorte},
                {"P1 Ano / Tipo", anoTipo}, {"P2 Cod Escola", Sul.ToString()}, {"P2 Nome Escola", NomeSul}, {"P2 Ano / Tipo", anoTipo}}
        MiniExcel.SaveAs(xlsx, {linhaXlsx("7101", "Submetida", "Inês Vaz Ramos", "33000001", "1º Ano"),
                                linhaXlsx("7102", "Submetida", "Rui Paiva", "33000002", "6º Ano"),
                                linhaXlsx("7103", "Anulado", "Sofia Reis", "33000003", "1º Ano")})
        ' Counts the files in the folder for group 172261 and year id 5 before the import, so that
        ' exactly one new file can be checked afterwards.
        Dim envios = IO.Path.Combine(Central.Pasta, "envios", "172261", "5")
        Dim zips = If(IO.Directory.Exists(envios), IO.Directory.GetFiles(envios).Length, 0)

        Dim m = Abre(5)
        Opcao(m, 1)
        Dim f = Aberta(Of frmImportarCandidaturasPortalEscolas)()
        ' The file chosen in the upload dialog (lnkXml): its FileOk handler starts the import.
        Dim dlg As New Gizmox.WebGUI.Forms.OpenFileDialog
        ' Sets the dialog's private _Files field to a posted-file handle over the spreadsheet,
        ' then invokes the private XmlCsvSelected as the FileOk event would. Renaming either
        ' member breaks this test.
        dlg.GetType().GetField("_Files", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(dlg, {New HttpPostedFileHandle(xlsx)})
        f.GetType().GetMethod("XmlCsvSelected", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {dlg, New CancelEventArgs()})
        Assert.Contains("ano curricular 1.º Ano, Ensino Básico", Responde("Sim"))

        Dim resultado = Aberta(Of EnsinoBasico.JErrosProgressBar)()
        ' Only process 7101 is sent. Process 7102 asks for the 6º Ano, not the year selected, and
        ' 7103 is "Anulado".
        Assert.Equal("Candidaturas enviadas com sucesso : 1", resultado.Controls.OfType(Of SWF.TextBox).Single().Text)
        ' Single also checks that 7103 was deleted from the central.
        Dim ines = NaCentral(5).Single()
        Assert.Equal({"7101", "CC 33000001"}, {ines.IdMatriculaDoPortal, ines.NumeroDeIdentificacao})
        Assert.Equal({Norte, Sul}, ines.LinhasCandidatura.OrderBy(Function(l) l.OrdemPreferencia).Select(Function(l) l.CodigoEscola))
        Assert.Equal(zips + 1, IO.Directory.GetFiles(envios).Length)
        ' The tabs are reloaded: the application and the date of the import (RecebeLog) show.
        Dim tab1 = Ctl(Of SWF.Control)(m, "TabCandidatos")
        ' Pumps until some cell of the candidates grid holds the imported pupil's name, because
        ' the grid is only refilled when the menu reloads.
        Espera(Function() Linhas(Ctl(Of SWF.DataGridView)(tab1, "dgMatriculas")).Any(Function(r) r.Cells.Cast(Of SWF.DataGridViewCell).Any(Function(c) "Inês Vaz Ramos".Equals(c.Value))))
        Assert.StartsWith("Última importação a ", Ctl(Of SWF.Label)(tab1, "lblAviso").Text)
    End Sub

    <Fact>
    Public Sub Importar_SemAnoCurricularOuComOEnvioFechadoNaoAbreOFormulario()
        ' No year is selected, so option 1 must stop at the message instead of opening the import
        ' form.
        Dim m = Abre()
        Opcao(m, 1)
        Assert.Equal("Tem de selecionar um ano curricular", Responde("OK"))

        ' The central's settings with the sending of 9.º ano applications closed.
        Dim cfg = IO.Path.Combine(Central.Pasta, "configuracao.json")
        ' Writes the central's settings with one period for the current year and year id 13, with
        ' Envio false. Finally deletes the file so that later tests see the central without it.
        IO.File.WriteAllText(cfg, "{""Periodos"":[{""AnoLetivo"":" & ano & ",""AnoCurricular"":13,""Edicao"":true,""Envio"":false}]}")
        Try
            Ctl(Of SWF.ComboBox)(m, "cmbAno").SelectedValue = 13
            Opcao(m, 1)
            Assert.StartsWith("A central municipal não está a permitir o envio de novas candidaturas", Responde("OK"))
            ' The refusal must come before the import form is opened.
            Assert.Empty(SWF.Application.OpenForms.OfType(Of frmImportarCandidaturasPortalEscolas))
        Finally
            IO.File.Delete(cfg)
        End Try
    End Sub

    <Fact>
    Public Sub ReclamacoesECandidaturaManual_AbremOsSeusFormularios()
        Dim m = Abre(5)
        Opcao(m, 2)
        ' Option 2 only has to open JReclamacao.
        Aberta(Of JReclamacao)()

        ' The button shows for the agrupamento 1105158 only.
        Db.Exec("update escola set codigoescola = '1105158' where pk_escola = 1")
        Try
            ' ForceRefresh makes SharedFunctions read the changed code. Finally restores the code
            ' and refreshes again, so that later tests see group 172261.
            SharedFunctions.ForceRefresh()
            m = Abre(5)
            ' MenuCM's own button (tab 1 has one of the same name).
            DirectCast(Ctl(Of SWF.Control)(m, "PAFuncionalidades").Controls("btnNovasCandidaturas"), SWF.Button).PerformClick()
            Aberta(Of JAddCandidatura)()
        Finally
            Db.Exec("update escola set codigoescola = '172261' where pk_escola = 1")
            SharedFunctions.ForceRefresh()
        End Try
    End Sub

    <Fact>
    Public Sub ListaRedutores_SoComCandidatosQueReduzemTurma()
        ' Only this application reduces the class, and it is for year 9. The other application is
        ' for year 10, so year 10 has no one to list.
        Dim redutor = Cand("34000001", "Hugo Redutor", "7301", Linha(1, Norte, 9))
        redutor.NeeReduzTurma = True
        Envia(redutor, Cand("34000002", "Ivo Comum", "7302", Linha(1, Norte, 10)))
        Dim m = Abre(10)
        Opcao(m, 3)
        Assert.Equal("Não existem candidatos redutores para imprimir", Responde("OK"))

        m = Abre(9)
        Opcao(m, 3)
        ' Decoding with code page 1252 keeps one character per byte, so the name written in the
        ' PDF can be found as plain text.
        Dim texto = IO.File.ReadAllText(Descarrega("ListaDeCandidatosRedutores"), Text.Encoding.GetEncoding(1252))
        Assert.Contains("Hugo Redutor", texto)
    End Sub

    <Fact>
    Public Sub ListaPorOferta_ComAsOpcoesEscolhidas()
        ' One portal application and one continuation application (no portal id), both for year 9.
        Envia(Cand("35000001", "Joana Portal", "7401", Linha(1, Norte, 9)), Cand("35000002", "Luís Continua", Nothing, Linha(1, Sul, 9)))
        Dim m = Abre(9)
        Opcao(m, 4)
        Dim opcoes = Aberta(Of JOpcoesListagemCandidatos)()
        ' With both kinds unticked nothing is left to list, so the "no candidates" message is
        ' expected.
        Ctl(Of SWF.CheckBox)(opcoes, "ckbPortal").Checked = False
        Ctl(Of SWF.CheckBox)(opcoes, "ckbContinuacao").Checked = False
        Clica(opcoes, "btImprimir")
        Assert.Equal("Não existem candidatos para imprimir", Responde("OK"))

        Opcao(m, 4)
        opcoes = Aberta(Of JOpcoesListagemCandidatos)()
        ' Only continuation is unticked, so the sheet must hold the portal application and not the
        ' continuation one.
        Ctl(Of SWF.CheckBox)(opcoes, "ckbContinuacao").Checked = False
        Clica(opcoes, "btImprimir")
        ' Flattens every cell of every row into a list of strings, so the assertions only need to
        ' test membership.
        Dim folha = MiniExcel.Query(Descarrega("ListaDeCandidatos", True)).SelectMany(Function(r) CType(r, IDictionary(Of String, Object)).Values).Select(Function(v) CStr(v)).ToList()
        Assert.Contains("Joana Portal", folha)
        Assert.DoesNotContain("Luís Continua", folha)
    End Sub

    <Fact>
    Public Sub ListaNoutrosMunicipios_EntradasESaidas()
        ' The first application has Mafra's school (another municipality) right before Norte, so
        ' it enters. The second has Sul right before Mafra, so it leaves. The third is for year
        ' 10, so year 10 has nothing to list.
        Envia(Cand("36000001", "Marta Entra", "7501", Linha(1, Mafra, 9, AgrMafra), Linha(2, Norte, 9)),
              Cand("36000002", "Nuno Sai", "7502", Linha(1, Sul, 9), Linha(2, Mafra, 9, AgrMafra)),
              Cand("36000003", "Olga Fica", "7503", Linha(1, Norte, 10)))
        Dim m = Abre(10)
        Opcao(m, 5)
        Assert.Equal("Não existem candidatos noutros municípios para listar.", Responde("OK"))

        m = Abre(9)
        Opcao(m, 5)
        Dim folhas = MiniExcel.GetSheetNames(Descarrega("ListaDeCandidatosNoutrosMunicipios", True))
        ' The same path Descarrega built, needed again to read each sheet by name.
        Dim ficheiro = IO.Path.Combine(IO.Path.GetFullPath("downloads"), "ListaDeCandidatosNoutrosMunicipios.xlsx")
        ' Joins each sheet's cells into one string. The first sheet must hold the arriving
        ' application and the second the leaving one.
        Dim nomes = folhas.Select(Function(s) String.Join("|", MiniExcel.Query(ficheiro, sheetName:=s).SelectMany(Function(r) CType(r, IDictionary(Of String, Object)).Values))).ToList()
        Assert.Equal(2, nomes.Count)
        Assert.Contains("Marta Entra", nomes(0))
        Assert.Contains("Nuno Sai", nomes(1))
    End Sub

    <Fact>
    Public Sub Comparador_TabelaDosCandidatosEscolhidosComSimENao()
        ' Only the first application's Norte line has siblings at the school. The second has Norte
        ' as preference 2, yet it must still be listed for Norte.
        Dim ana = Cand("37000001", "Ana Compara", "7601", Linha(1, Norte, 5))
        ana.LinhasCandidatura(0).TemIrmaosNaEscola = True
        Envia(ana, Cand("37000002", "Bia Compara", "7602", Linha(2, Norte, 5), Linha(1, Sul, 5)))
        Dim m = Abre(5)
        Opcao(m, 6)
        Dim f = Aberta(Of JSeleccaoDeCandidaturasComparacao)()
        Ctl(Of SWF.ComboBox)(f, "cmbEscolas").SelectedValue = Norte
        Ctl(Of SWF.ComboBox)(f, "cmbCurso").SelectedValue = 521
        Dim dg = Ctl(Of SWF.DataGridView)(f, "dgCandidaturas")
        ' Both applications must show for Norte and course 521, whatever preference Norte has in
        ' each.
        Assert.Equal(2, dg.Rows.Count)
        Linhas(dg).ForEach(Sub(r) r.Cells("colSelCan").Value = True)
        Clica(f, "btnComparar")

        Dim tabela = Ctl(Of SWF.DataGridView)(Aberta(Of JComparadorCandidaturas)(), "dgComparador")
        ' The first column holds the row labels; each later column is one chosen application,
        ' headed by the pupil's name.
        Assert.Equal({"Ana Compara", "Bia Compara"}, tabela.Columns.Cast(Of SWF.DataGridViewColumn).Skip(1).Select(Function(c) c.HeaderText).OrderBy(Function(x) x))
        Dim irmaos = Linhas(tabela).Single(Function(r) CStr(r.Cells(0).Value).StartsWith("Irmãos"))
        ' On the siblings row the true value shows "Sim" on LightGreen and the false one "Não" on
        ' LightPink.
        Dim cores = irmaos.Cells.Cast(Of SWF.DataGridViewCell).Skip(1).Select(Function(c) (CStr(c.Value), c.Style.BackColor)).ToList()
        Assert.Contains(("Sim", System.Drawing.Color.LightGreen), cores)
        Assert.Contains(("Não", System.Drawing.Color.LightPink), cores)
    End Sub

    <Fact>
    Public Sub MudancaDeEscola_NoSeparadorDosCandidatosENoDeContinuacao()
        ' Three applications at Norte. The third has no portal id, so it is reached only from the
        ' continuation tab.
        Envia(Cand("38000001", "Paulo Muda", "7701", Linha(1, Norte, 5)), Cand("38000002", "Quim Fica", "7702", Linha(1, Norte, 5)),
              Cand("38000003", "Rosa Continua", Nothing, Linha(1, Norte, 5)))
        Dim m = Abre(5)
        ' One bulk change: option 7, origin Norte, tick the row whose third cell is the name,
        ' destination Sul, save, confirm, then expect the success box.
        Dim muda = Sub(nome As String)
                       Opcao(m, 7)
                       Dim f = Aberta(Of JMudancaDeEscolaEmMass)()
                       Ctl(Of SWF.ComboBox)(f, "cmbEscola").SelectedValue = Norte
                       Dim dg = Ctl(Of SWF.DataGridView)(f, "DG")
                       Linhas(dg).Single(Function(r) nome.Equals(r.Cells(2).Value)).Cells(0).Value = True
                       Ctl(Of SWF.ComboBox)(f, "cmbEscolaDestino").SelectedValue = Sul
                       Clica(f, "btGuardar")
                       Responde("Sim")
                       Assert.Equal("Alterações enviadas com sucesso.", Responde("OK"))
                   End Sub
        muda("Paulo Muda")
        Dim tabs = Ctl(Of Gizmox.WebGUI.Forms.TabControl)(m, "TabControl1")
        ' The second change is made with the continuation tab selected, so that the pupil without
        ' a portal id can be reached.
        tabs.SelectedItem = Ctl(Of Gizmox.WebGUI.Forms.TabPage)(m, "tabAlunosContinuacao")
        muda("Rosa Continua")

        ' Each application has a single line here, so its school shows where the change put it.
        ' The untouched application must still be at Norte.
        Dim escolas = NaCentral(5).ToDictionary(Function(c) c.NomeAluno, Function(c) c.LinhasCandidatura.Single().CodigoEscola)
        Assert.Equal(Sul, escolas("Paulo Muda"))
        Assert.Equal(Sul, escolas("Rosa Continua"))
        Assert.Equal(Norte, escolas("Quim Fica"))
    End Sub

    <Fact>
    Public Sub MudancaDeEscolaController_MudaSoALinhaDaEscolaDeOrigemDosEscolhidos()
        ' Sara's application was sent by Mafra's group.
        Dim sara = Cand("39000001", "Sara Um", "7801", Linha(1, Mafra, 5, AgrMafra), Linha(2, Norte, 5))
        ' Municipality 1109 and sending group AgrMafra make the application another group's. It
        ' still appears at Norte through its preference 2.
        sara.CodigoMunicipio = 1109
        sara.CodigoAgrupamentoMISIEnvio = AgrMafra
        Envia(sara, Cand("39000002", "Tomás Dois", "7802", Linha(1, Norte, 5)), Cand("39000003", "Ulisses Tres", "7803", Linha(1, Sul, 5)))
        Dim c As New MudancaDeEscolaController
        c.SetCandidaturas(NaCentral(5))
        ' GetListaEscolas(True) must list only Norte and Sul by name, not the Mafra school, even
        ' though one application has a Mafra line.
        Assert.Equal({NomeNorte, NomeSul}, c.GetListaEscolas(True).Values.OrderBy(Function(x) x))
        Dim daNorte = c.GetCandidaturasDaEscola(Norte)
        ' The preference shown is that of the Norte line: 2 for the Mafra-sent application and 1
        ' for the other.
        Assert.Equal({("Sara Um", 2), ("Tomás Dois", 1)}, daNorte.Select(Function(x) (x.Nome, x.Preferencia)).OrderBy(Function(x) x.Nome))

        ' Sara is chosen, Tomás is not; Ulisses has no line at the origin school.
        c.SetEscolaNova(daNorte.Where(Function(x) x.Nome = "Sara Um").Append(New MudancaDeEscolaController.CandidaturaCab With {.NumIdent = "CC 39000003"}).ToList(), Sul)
        Dim escolas = NaCentral(5).ToDictionary(Function(x) x.NomeAluno, Function(x) x.LinhasCandidatura.OrderBy(Function(l) l.OrdemPreferencia).Select(Function(l) l.CodigoEscola).ToArray())
        ' Only the Norte line was moved: preference 1 stays at Mafra and preference 2 now points
        ' to Sul.
        Assert.Equal({Mafra, Sul}, escolas("Sara Um"))
        Dim movida = NaCentral(5).Single(Function(x) x.NomeAluno = "Sara Um").LinhasCandidatura.Single(Function(l) l.CodigoEscola = Sul)
        ' The moved line takes the destination's group 172261 and municipality 1105, not those of
        ' the group that sent the application.
        Assert.Equal((172261, 1105), (movida.CodigoAgrupamento, movida.CodigoMunicipio))
        Assert.Equal({Norte}, escolas("Tomás Dois"))
        Assert.Equal({Sul}, escolas("Ulisses Tres"))
    End Sub

    <Fact>
    Public Sub Repetentes_CriaAsCandidaturasDosAlunosEscolhidos()
        ' The pupil who passes is proposed for the next year id, and the one who does not is
        ' proposed again for year 12.
        Alunos8Ano((7201, "Alice Transita", "Transita"), (7202, "Bernardo Repete", "Não transita"))
        Dim m = Abre(12)
        Opcao(m, 8)
        ' Option 8 shows an "ATENÇÃO!" box before the form opens.
        Assert.StartsWith("ATENÇÃO!", Responde("OK"))
        Dim f = Aberta(Of JGerarCandidaturasRepetentes)()
        Dim dg = Ctl(Of SWF.DataGridView)(f, "DG")
        ' Only the passing pupil's row is ticked. Its name cell can carry a note after the name,
        ' hence StartsWith.
        Linhas(dg).Single(Function(r) CStr(r.Cells(2).Value).StartsWith("Alice Transita")).Cells("ckbSelect").Value = True
        Clica(f, "btnGuardar")
        Responde("Sim")
        Assert.Equal("Candidaturas enviadas com sucesso : 1", Responde("OK"))

        ' The new application is at year id 13 and is not a portal application. Its school is
        ' Norte and its course is 277, from the class Alunos8Ano built.
        Dim alice = NaCentral(13).Single(Function(c) c.NumeroDeIdentificacao = "CC 32000001")
        Assert.False(alice.ImportadaDoPortal)
        Assert.Equal((Norte, 277), (alice.LinhasCandidatura.Single().CodigoEscola, alice.LinhasCandidatura.Single().CodigoCurso))
        ' Nothing was created for the pupil who was not ticked.
        Assert.DoesNotContain(NaCentral(12), Function(c) c.NomeAluno = "Bernardo Repete")
    End Sub

    <Fact>
    Public Sub Repetentes_OfereceOsAlunosComAverbamentoESemCandidatura()
        ' Of the five pupils, one has no averbamento. Two are also sent to the central: one as a
        ' plain application and one excluded from the seriation.
        Alunos8Ano((7201, "Alice Transita", "Transita"), (7202, "Bernardo Repete", "Não transita"), (7203, "Carla Sem Averbamento", Nothing),
                   (7204, "Dinis Com Candidatura", "Transita"), (7205, "Eva Excluida", "Transita"))
        Dim excluida = Cand("32000005", "Eva Excluida", "7905", Linha(1, Sul, 12))
        excluida.ExcluidaDaSeriacao = True
        Envia(Cand("32000004", "Dinis Com Candidatura", "7904", Linha(1, Sul, 12)), excluida)

        ' The form is used without MenuCM: Populate gets year id 12 and an empty callback, and the
        ' box it shows is answered with OK.
        Dim f As New JGerarCandidaturasRepetentes
        f.Show()
        f.Populate(12, Sub()
                       End Sub)
        Responde("OK")
        ' Rows are keyed by the process in the first cell. A row is offered when its tick cell is
        ' not read-only, and its Tag holds the proposed application.
        Dim porProcesso = Linhas(Ctl(Of SWF.DataGridView)(f, "DG")).ToDictionary(Function(r) CStr(r.Cells(0).Value))
        Dim oferecido = Function(processo As String) Not porProcesso(processo).Cells("ckbSelect").ReadOnly
        Dim proposta = Function(processo As String) DirectCast(porProcesso(processo).Tag, CandidaturaCab)

        Assert.True(oferecido("7201"))
        Assert.Equal((13, False), (proposta("7201").LinhasCandidatura.Single().AnoCurricular, proposta("7201").Repetente))
        Assert.True(oferecido("7202"))
        Assert.Equal((12, True), (proposta("7202").LinhasCandidatura.Single().AnoCurricular, proposta("7202").Repetente))
        ' An application excluded from the seriation does not block the offer, unlike the plain
        ' application of process 7204.
        Assert.True(oferecido("7205"))
        Assert.False(oferecido("7203"))
        Assert.EndsWith("* Aluno sem averbamento na matricula", CStr(porProcesso("7203").Cells(2).Value))
        Assert.False(oferecido("7204"))
        Assert.EndsWith("* Aluno com candidatura no portal com o n.º de identificação: CC 32000004", CStr(porProcesso("7204").Cells(2).Value))
        ' "Marcar/desmarcar todos" ticks only the rows offered.
        Ctl(Of SWF.CheckBox)(f, "ckbAll").Checked = True
        ' Ticking ckbAll shows a box that must be answered before the ticks are read.
        Responde("OK")
        Assert.Equal({"7201", "7202", "7205"}, porProcesso.Where(Function(x) CBool(x.Value.Cells("ckbSelect").Value)).Select(Function(x) x.Key).OrderBy(Function(x) x))
    End Sub
End Class
