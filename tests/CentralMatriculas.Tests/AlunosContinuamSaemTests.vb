Imports System.Drawing
Imports System.Windows.Forms
Imports InovarSisoDal.CentralCandidaturas
Imports ServiceStack

' Tab 2 (MenuAlunosQueContinuam and the dialogs it opens) and tab 3 (MenuAlunosQueSaem, shown here as
' MenuCM creates it, since MenuCM hides its tab): pupils of last year's 4.º ano class and applications
' to the 5.º ano (code 9), against the database and the central server replacement.
Public Class AlunosContinuamSaemTests

    ''' <summary>
    ''' Agr is the agrupamento of school 300001, where last year's class sits. Fora stands for an
    ''' agrupamento other than Agr: a class pupil's application sent there puts the pupil on tab 3,
    ''' while one sent to Agr keeps the pupil off it (Filipe Gomes against Ivo Neves below). Ano5 is
    ''' the year code passed to Populate and written on each application line by default.
    ''' </summary>
    Private Const Agr = 172261, Fora = 999999, Ano5 = 9
    ''' <summary>
    ''' Applications are written for this year and the 4.º ano class for the year before, so the
    ''' data follows whatever year the central reports.
    ''' </summary>
    Private Shared ReadOnly AnoCentral As Integer = SharedFunctions.GetAnoLetivoCentral()

    ''' <summary>Last year's 4.º ano class A of the group's school 300001, every pupil passed, born 5 May 2015, NIF "2" and the process number.</summary>
    Private Shared Sub Turma(ParamArray alunos As (processo As Integer, nome As String, tipoDoc As Integer, doc As String)())
        ' Wiping nivel 8 enrolments and school 300001 first leaves the class with only the pupils
        ' passed in, whatever earlier tests inserted; Turma() with no pupils still creates the
        ' school and an empty class.
        Db.Exec("delete from m_matricula where fk_nivel = 8")
        Db.Exec("delete from i_escolasagrupamento where codigoescolamisi = '300001'")
        Db.Exec("delete from d_nomeanoescolar where pk_nomeanoescolar = 8")
        ' Level 8 is re-created with the short name '4.º', which with designation 'A' gives the
        ' "4.º A" expected in tab 3's dgtTurma column.
        Db.Exec("insert into d_nomeanoescolar values (8, '4.º ano', '4.º')")
        Dim escola = Db.Insert("insert into i_escolasagrupamento (codigoescolamisi, nomeescola) values ('300001', 'Escola Básica de Alcabideche')")
        Dim turma = Db.Insert("insert into m_turma (fk_escola, anolectivo, fk_ano, designacao) values (@v0, @v1, 8, 'A')", escola, AnoCentral - 1)
        For Each a In alunos
            ' Deleting by process number lets the same pupil be inserted again in every test.
            Db.Exec("delete from i_identaluno where numeroprocesso = @v0", a.processo)
            ' The NIF is "2" followed by the process number, so pupil 990401 gets 2990401, which
            ' the matching tests use as an application id and expect back as nif. A Nothing
            ' document becomes DBNull, as for Helena Pinto, whom only her process number can
            ' match.
            Dim pk = Db.Insert("insert into i_identaluno (numeroprocesso, nome, nascimento, id_tipodocident, outrodocident, nfiscal) values (@v0, @v1, @v2, @v3, @v4, @v5)",
                               a.processo, a.nome, #2015-05-05#, a.tipoDoc, If(CObj(a.doc), DBNull.Value), "2" & a.processo)
            ' Each pupil is enrolled in the class with situation 1, 'Transita' and 10 September of
            ' the previous year.
            Db.Insert("insert into m_matricula (fk_aluno, fk_turma, fk_nivel, fk_situacaodamatricula, transitaextenso, datamatricula) values (@v0, @v1, 8, 1, 'Transita', @v2)",
                      pk, turma, New Date(AnoCentral - 1, 9, 10))
        Next
    End Sub

    ''' <summary>An application of this school year whose one line (1st choice) is at a school of the agrupamento.</summary>
    Private Shared Function Cab(nid As String, nome As String, Optional agrupamento As Integer = Agr, Optional anoCurricular As Integer = Ano5,
                                Optional portal As String = "", Optional processo As Integer = 0) As CandidaturaCab
        ' Every application says it came from school 300001 of Agr the year before and carries the
        ' same birth date as Turma's pupils, so the tests' cases differ only in identification,
        ' name, process number, agrupamento and year. ImportadaDoPortal is true exactly when a
        ' portal number is given.
        Dim c As New CandidaturaCab With {.NumeroDeIdentificacao = nid, .NomeAluno = nome, .AnoLetivo = AnoCentral, .CodigoMunicipio = 1105,
            .CodigoAgrupamentoMISIEnvio = agrupamento, .CodigoAgrupamentoAnoAnterior = Agr, .CodigoEscolaAnoAnterior = 300001, .Processo = processo,
            .ImportadaDoPortal = portal <> "", .IdMatriculaDoPortal = portal, .DataNascimento = #2015-05-05#}
        ' The 1st-choice line sits at school 300001 when sent to Agr and at 400001 for any other
        ' agrupamento.
        c.LinhasCandidatura.Add(New CandidaturaLinha With {.OrdemPreferencia = 1, .AnoLetivo = AnoCentral, .CodigoMunicipio = 1105, .CodigoAgrupamento = agrupamento,
            .CodigoEscola = If(agrupamento = Agr, 300001, 400001), .AnoCurricular = anoCurricular, .CodigoCurso = 276, .NomeCurso = "2.º Ciclo do Ensino Básico"})
        Return c
    End Function

    ''' <summary>The central holds only these applications, with Ids 1, 2, 3…</summary>
    Private Shared Sub NaCentral(ParamArray cabs As CandidaturaCab())
        ' Ids follow argument order, so the first application is Id 1, and its single line gets
        ' the same Id and points back to it; the tests look applications up by these numbers.
        For i = 0 To cabs.Length - 1
            cabs(i).Id = i + 1
            cabs(i).LinhasCandidatura(0).Id = i + 1
            cabs(i).LinhasCandidatura(0).Fk_CandidaturaCab = i + 1
        Next
        ' The whole dados.json in Central.Pasta is overwritten, so a second call replaces the
        ' central's contents, as Verificada_MarcaNaCentralOuAvisaEDesfaz does to drop Carla Dias
        ' while her dialog is open. The last-id counters are set to the number of applications.
        IO.File.WriteAllText(IO.Path.Combine(Central.Pasta, "dados.json"),
                             New With {.UltimoIdCandidatura = cabs.Length, .UltimoIdLinha = cabs.Length, .Candidaturas = cabs}.ToJson())
    End Sub

    ''' <summary>The application as the central now holds it (Id 0 when gone).</summary>
    Private Shared Function NaCentral(id As Integer) As CandidaturaCab
        ' A deleted application comes back with Id 0, which
        ' Descartar_ConfirmadoApagaDaCentralETiraALinha checks.
        Return New CandidaturasController().getCandidaturaByID(id)
    End Function

    Private Shared Function Mostra(Of T As UserControl)(m As T) As T
        ' Showing the control on a form gives the grid a handle and a binding context, which a
        ' bound DataGridView needs before it creates its rows. The form stays open until the
        ' test's Finally calls FechaTodas.
        m.Dock = DockStyle.Fill
        Dim f As New Form With {.Size = New Size(1300, 600)}
        f.Controls.Add(m)
        f.Show()
        Return m
    End Function

    ''' <summary>Tab 2 as MenuCM fills it: Populate, then the year chosen.</summary>
    Private Shared Function Continuacao(Optional ano As Integer = Ano5) As MenuAlunosQueContinuam
        Dim m As New MenuAlunosQueContinuam
        ' ano defaults to Ano5; AdiarIngresso_ConfirmadoFicaAdiadoNaCentral passes 5, the year its
        ' application carries.
        m.Populate(ano)
        m.cmbAno_SelectedValueChanged(ano)
        Return Mostra(m)
    End Function

    Private Shared Function QueSaem() As MenuAlunosQueSaem
        Dim m As New MenuAlunosQueSaem
        m.Populate(Ano5)
        m.CmbAno_SelectedValueChanged(Ano5)
        Return Mostra(m)
    End Function

    Private Shared Function Ctl(Of T As Control)(c As Control, nome As String) As T
        ' Controls.Find searches nested containers too; Single throws when the name is missing or
        ' found twice, so a renamed control fails the test at this lookup.
        Return DirectCast(c.Controls.Find(nome, True).Single(), T)
    End Function

    Private Shared Function Nomes(dg As DataGridView) As String()
        ' Column 0 holds the pupil's name in both tabs' grids, and the tests identify rows by it.
        Return dg.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
    End Function

    Private Shared Function Linha(dg As DataGridView, nome As String) As DataGridViewRow
        ' Single fails if the name is absent or on two rows, so each test keeps names unique
        ' within a list.
        Return dg.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = nome)
    End Function

    ''' <summary>A click (or double click) on a cell, as the grid raises it.</summary>
    Private Shared Sub Clica(dg As DataGridView, coluna As String, nome As String, Optional duplo As Boolean = False)
        Dim cell = Linha(dg, nome).Cells(coluna)
        ' The current cell is set first so the handler sees the same row and column a real click
        ' would give.
        dg.CurrentCell = cell
        ' DataGridView has no public method that raises CellClick or CellDoubleClick, so the
        ' protected handlers are invoked by reflection, running the screen's event code directly.
        GetType(DataGridView).GetMethod(If(duplo, "OnCellDoubleClick", "OnCellClick"), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(dg, {New DataGridViewCellEventArgs(cell.ColumnIndex, cell.RowIndex)})
    End Sub

    ''' <summary>The edit icon of the pupil's row: the dialog it opens.</summary>
    Private Shared Function Edita(m As MenuAlunosQueContinuam, nome As String) As JExclusaoDaSeriacao
        Clica(Ctl(Of DataGridView)(m, "DG"), "dgtEditar", nome)
        ' Last takes the newest dialog, since an earlier JExclusaoDaSeriacao may still be open, as
        ' when Verificada_MarcaNaCentralOuAvisaEDesfaz edits a second pupil.
        Return Application.OpenForms.OfType(Of JExclusaoDaSeriacao).Last()
    End Function

    Private Shared Function Cor(m As Control, nome As String) As Color
        ' A row with no colour set gives Color.Empty.
        Return Linha(Ctl(Of DataGridView)(m, "DG"), nome).DefaultCellStyle.BackColor
    End Function

    ''' <summary>The warnings on screen, which are then closed.</summary>
    Private Shared Function Avisos() As String
        ' Closing the boxes it reads makes each call report only the warnings raised since the
        ' previous call; with none open the result is an empty string.
        Dim caixas = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Text = "Aviso").ToList()
        Dim texto = String.Join(vbLf, caixas.SelectMany(Function(f) f.Controls.OfType(Of Label)).Select(Function(l) l.Text))
        caixas.ForEach(Sub(f) f.Close())
        Return texto
    End Function

    Private Shared Sub Confirma()
        ' Throws unless exactly one "Confirmação" box is open; its "Sim" button accepts the action
        ' the dialog asked about.
        Dim caixa = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "Confirmação")
        caixa.Controls.OfType(Of Button).Single(Function(b) b.Text = "Sim").PerformClick()
    End Sub

    ' ---- Tab 2: continuing pupils ----

    <Fact>
    Public Sub Continuacao_ListaOsNaoInscritosComCoresEContagem()
        ' Ana Sousa's document 12345678 matches the application "CC 12345678", so she counts as a
        ' continuing pupil and is left out, giving four rows and the count 4.
        Turma((990401, "Ana Sousa", 5, "12345678"))
        Dim validada = Cab("CC 22334455", "Carla Dias")
        validada.LinhasCandidatura(0).Validada = True
        Dim excluida = Cab("BI 33445566", "Duarte Reis")
        excluida.ExcluidaDaSeriacao = True
        NaCentral(Cab("CC 87654321", "Bruno Costa"), validada, excluida, Cab("CC 12345678", "Ana Sousa"), Cab("CC 55667788", "Eva Lopes", portal:="5002"))
        Dim m = Continuacao()
        Try
            Dim dg = Ctl(Of DataGridView)(m, "DG")
            Assert.Equal({"Bruno Costa", "Carla Dias", "Duarte Reis", "Eva Lopes"}, Nomes(dg))
            Assert.Equal("N.º de alunos: 4", Ctl(Of Label)(m, "Label6").Text)
            ' Carla Dias has a validated line (MediumAquamarine), Duarte Reis is excluded from the
            ' ranking (LightPink), and the other two rows have no colour set.
            Assert.Equal({Color.Empty, Color.MediumAquamarine, Color.LightPink, Color.Empty}, Nomes(dg).Select(Function(n) Cor(m, n)))
            ' Only Eva Lopes was given a portal number (5002), so only her dgtPortal cell is true.
            Assert.Equal({False, False, False, True}, dg.Rows.Cast(Of DataGridViewRow).Select(Function(r) CBool(r.Cells("dgtPortal").Value)))
        Finally
            FechaTodas()
        End Try
    End Sub

    <Fact>
    Public Sub Exclusao_PedeMotivoEGuardaNaCentralComPEIReducaoEEscalao()
        Turma()
        NaCentral(Cab("CC 87654321", "Bruno Costa"))
        Dim m = Continuacao()
        Try
            Dim f = Edita(m, "Bruno Costa")
            Ctl(Of CheckBox)(f, "ckbExcluirDaSeriacao").Checked = True
            ' No justification is chosen yet, so this save must warn and leave application 1 not
            ' excluded at the central.
            Ctl(Of Button)(f, "btnGuardar").PerformClick()
            Assert.Contains("Tem de selecionar uma justificação para excluir a candidatura.", Avisos())
            Assert.False(NaCentral(1).ExcluidaDaSeriacao)

            ' Motive index 3 is stored as its text, "Aluno aceite em escola fora do município",
            ' and the allowance combo's value 2 reaches EscalaoAbonoFamilia.
            Ctl(Of ComboBox)(f, "cmbMotivoDaExclusao").SelectedIndex = 3
            Ctl(Of CheckBox)(f, "ckbCEI").Checked = True
            Ctl(Of CheckBox)(f, "CKBReduzTurma").Checked = True
            Ctl(Of ComboBox)(f, "cmbAbonoFam").SelectedValue = 2
            Ctl(Of Button)(f, "btnGuardar").PerformClick()

            Assert.Contains("Candidatura atualizada com sucesso.", Avisos())
            Assert.True(f.IsDisposed)
            Dim c = NaCentral(1)
            Assert.True(c.ExcluidaDaSeriacao)
            Assert.Equal("Aluno aceite em escola fora do município", c.JustificacaoDaExclusao)
            Assert.True(c.NeeCei AndAlso c.NeeReduzTurma)
            Assert.Equal(2, c.EscalaoAbonoFamilia)
            Assert.Equal(Color.LightPink, Cor(m, "Bruno Costa"))
            ' The row must still be pink after btnLimpar_Click, not only straight after the save.
            m.btnLimpar_Click()
            Assert.Equal(Color.LightPink, Cor(m, "Bruno Costa"))
        Finally
            FechaTodas()
        End Try
    End Sub

    <Fact>
    Public Sub Verificada_MarcaNaCentralOuAvisaEDesfaz()
        Turma()
        ' Application 1 is Bruno Costa and 2 is Carla Dias.
        NaCentral(Cab("CC 87654321", "Bruno Costa"), Cab("CC 22334455", "Carla Dias"))
        Dim m = Continuacao()
        Try
            ' Ticking ckbValidada saves at once, with no Guardar click: the single line of
            ' application 1 becomes validated and the row turns MediumAquamarine.
            Ctl(Of CheckBox)(Edita(m, "Bruno Costa"), "ckbValidada").Checked = True
            Assert.True(NaCentral(1).LinhasCandidatura.Single().Validada)
            Assert.Equal(Color.MediumAquamarine, Cor(m, "Bruno Costa"))

            ' Rewriting the central with Bruno alone removes Carla's application 2, so saving her
            ' validation must fail with a communication warning, untick the box again and leave
            ' her row uncoloured.
            NaCentral(Cab("CC 87654321", "Bruno Costa"))
            Dim caixa = Ctl(Of CheckBox)(Edita(m, "Carla Dias"), "ckbValidada")
            caixa.Checked = True
            Assert.Contains("Não foi possível comunicar com a central do município", Avisos())
            Assert.False(caixa.Checked)
            Assert.Equal(Color.Empty, Cor(m, "Carla Dias"))
        Finally
            FechaTodas()
        End Try
    End Sub

    <Fact>
    Public Sub AdiarIngresso_ConfirmadoFicaAdiadoNaCentral()
        Turma()
        ' The application's year 5 matches Continuacao(5), which is what lists it.
        NaCentral(Cab("CC 66778899", "João Alves", anoCurricular:=5))
        Dim m = Continuacao(5)
        Try
            Dim f = Edita(m, "João Alves")
            Ctl(Of Button)(f, "btnAdiarIngresso").PerformClick()
            Confirma()

            Assert.True(f.IsDisposed)
            Dim c = NaCentral(1)
            Assert.Equal("Adiamento de ingresso aceite.", c.JustificacaoDaExclusao)
            ' Contains, not Single: after the postponement some line of the application must carry
            ' year 1.
            Assert.Contains(c.LinhasCandidatura, Function(l) l.AnoCurricular = 1)
        Finally
            FechaTodas()
        End Try
    End Sub

    <Fact>
    Public Sub Fundir_RecusaNumeroInvalidoOuDeOutroAnoEExcluiAContinuacao()
        Turma()
        ' Application 1 is Bruno at Agr, the one the tab lists; 2 is Bruno again at agrupamento
        ' 172999 from portal number 5001; 3 is Gil Matos at 172999 with year 14 from portal 6001.
        NaCentral(Cab("CC 87654321", "Bruno Costa"), Cab("CC 87654321", "Bruno Costa", 172999, portal:="5001"),
                  Cab("CC 44556677", "Gil Matos", 172999, 14, "6001"))
        Dim m = Continuacao()
        Try
            Dim f = Edita(m, "Bruno Costa")
            Ctl(Of Button)(f, "btFundir").PerformClick()
            Dim p = Application.OpenForms.OfType(Of JPesquisaCandidaturaPortal).Single()
            ' "abc" is not a number, 9999 is no portal application, and 6001 exists but its year
            ' 14 differs from year 9 of Bruno's application; each search must warn and keep
            ' Guardar disabled.
            For Each pesquisa In {("abc", "N.º candidatura do portal inválido."), ("9999", "N.º candidatura do portal inválido."),
                                  ("6001", "O ano curricular da candidatura não corresponde.")}
                Ctl(Of TextBox)(p, "txtNumCand").Text = pesquisa.Item1
                Ctl(Of Button)(p, "btnFiltro").PerformClick()
                Assert.Contains(pesquisa.Item2, Avisos())
                Assert.False(Ctl(Of Button)(p, "btnGuardar").Enabled)
            Next

            Ctl(Of TextBox)(p, "txtNumCand").Text = "5001"
            Ctl(Of Button)(p, "btnFiltro").PerformClick()
            Assert.Equal("Bruno Costa", Ctl(Of Label)(p, "lblNome").Text)
            ' Merging with portal application 2 excludes application 1 as a duplicate and leaves 2
            ' untouched, then closes the edit dialog.
            Ctl(Of Button)(p, "btnGuardar").PerformClick()

            Assert.True(f.IsDisposed)
            Dim c = NaCentral(1)
            Assert.True(c.ExcluidaDaSeriacao)
            Assert.Equal("Candidatura duplicada (várias para o mesmo candidato/aluno)", c.JustificacaoDaExclusao)
            Assert.False(NaCentral(2).ExcluidaDaSeriacao)
            Assert.Equal(Color.LightPink, Cor(m, "Bruno Costa"))
        Finally
            FechaTodas()
        End Try
    End Sub

    <Fact>
    Public Sub Descartar_ConfirmadoApagaDaCentralETiraALinha()
        Turma()
        NaCentral(Cab("CC 87654321", "Bruno Costa"), Cab("CC 22334455", "Carla Dias"))
        Dim m = Continuacao()
        Try
            Ctl(Of Button)(Edita(m, "Bruno Costa"), "btDescartarCandidatura").PerformClick()
            Confirma()

            ' The deleted application comes back as Id 0 while application 2 keeps its Id, so the
            ' others are not renumbered.
            Assert.Equal(0, NaCentral(1).Id)
            Assert.Equal(2, NaCentral(2).Id)
            Assert.Equal({"Carla Dias"}, Nomes(Ctl(Of DataGridView)(m, "DG")))
        Finally
            FechaTodas()
        End Try
    End Sub

    ' ---- Tab 3: pupils leaving ----

    <Fact>
    Public Sub QueSaem_ListaComTurmaEscolaEContagemEFiltra()
        ' Helena Pinto has no document, so only her process number 990403 on the "CI" application
        ' links her; Ivo Neves applies to Agr and stays off this tab.
        Turma((990402, "Filipe Gomes", 5, "11223344"), (990403, "Helena Pinto", 0, Nothing), (990404, "Ivo Neves", 5, "99887766"))
        NaCentral(Cab("CC 11223344", "Filipe Gomes", Fora), Cab("CI0000123", "Helena Pinto", Fora, processo:=990403), Cab("CC 99887766", "Ivo Neves"))
        Dim m = QueSaem()
        Try
            Dim dg = Ctl(Of DataGridView)(m, "DG")
            Assert.Equal({"Filipe Gomes", "Helena Pinto"}, Nomes(dg))
            Dim r = Linha(dg, "Filipe Gomes")
            ' Process, class and school come from the pupil's enrolment in last year's class at
            ' Escola Básica de Alcabideche.
            Assert.Equal(990402, CInt(r.Cells("dgtProcesso").Value))
            Assert.Equal("4.º A", r.Cells("dgtTurma").Value)
            Assert.Contains("Alcabideche", CStr(r.Cells("dgtEscola").Value))
            Assert.Equal("N.º de alunos: 2", Ctl(Of Label)(m, "lblNRegistos").Text)

            ' MenuCM's search box filters this list too (by whole words, or the central's id).
            m.btnFiltro_Click("PINTO")
            ' "PINTO" finding Helena Pinto shows the search ignores case.
            Assert.Equal({"Helena Pinto"}, Nomes(dg))
            m.btnFiltro_Click("11223344")
            Assert.Equal({"Filipe Gomes"}, Nomes(dg))
            m.btnLimpar_Click()
            ' Clearing the filter brings back both rows.
            Assert.Equal(2, dg.Rows.Count)
        Finally
            FechaTodas()
        End Try
    End Sub

    <Fact>
    Public Sub QueSaem_ExcelComAsLinhasSoComAlunos()
        Turma((990402, "Filipe Gomes", 5, "11223344"))
        NaCentral(Cab("CC 11223344", "Filipe Gomes", Fora))
        Dim m = QueSaem()
        ' The export lands in the PastaDownloads folder of the app settings; deleting the file
        ' first keeps one from an earlier run from passing the test.
        Dim ficheiro = IO.Path.GetFullPath(IO.Path.Combine(System.Configuration.ConfigurationManager.AppSettings("PastaDownloads"), "AlunosQueSaem.xlsx"))
        IO.File.Delete(ficheiro)
        ' The download stand-in says where it wrote the file in a message box, closed here.
        Dim relogio As New Timer With {.Interval = 200}
        AddHandler relogio.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Text = "Download").ToList().ForEach(Sub(f) f.Close())
        relogio.Start()
        Try
            Dim excel = Ctl(Of Button)(m, "btExcel")
            excel.PerformClick()
            ' With the first row read as headers, the sheet must hold exactly one data row, whose
            ' first value is the pupil's name.
            Dim linhas = MiniExcelLibs.MiniExcel.Query(New IO.MemoryStream(IO.File.ReadAllBytes(ficheiro)), True, excelType:=MiniExcelLibs.ExcelType.XLSX).
                Cast(Of IDictionary(Of String, Object)).ToList()
            Assert.Equal("Filipe Gomes", linhas.Single().Values.First())

            IO.File.Delete(ficheiro)
            ' After Clear the list is empty, and the export must then write no file at all.
            m.Clear()
            excel.PerformClick()
            Assert.False(IO.File.Exists(ficheiro))
        Finally
            relogio.Dispose()
            FechaTodas()
        End Try
    End Sub

    <Fact>
    Public Sub QueSaem_DuploCliqueAbreAFichaSoDeLeituraOuAvisa()
        Turma((990402, "Filipe Gomes", 5, "11223344"), (990403, "Helena Pinto", 0, Nothing))
        NaCentral(Cab("CC 11223344", "Filipe Gomes", Fora), Cab("CI0000123", "Helena Pinto", Fora, processo:=990403))
        Dim m = QueSaem()
        Try
            Dim dg = Ctl(Of DataGridView)(m, "DG")
            ' Helena's application is the second given to NaCentral, hence Id 2; the form opens
            ' disabled, so nothing in it can be edited.
            Clica(dg, "dgtNome", "Helena Pinto", True)
            Dim ficha = Application.OpenForms.OfType(Of JMunicipiosFichaDeCandidatura).Single()
            Assert.Equal(2, ficha.candidatura.Id)
            Assert.False(ficha.Enabled)

            ' After Central.Limpa fetching Filipe's application fails: a warning is expected and
            ' Helena's form stays the only one open.
            Central.Limpa()
            Clica(dg, "dgtNome", "Filipe Gomes", True)
            Assert.Contains("Ocorreu um erro a comunicar com a central municipal de candidaturas", Avisos())
            Assert.Single(Application.OpenForms.OfType(Of JMunicipiosFichaDeCandidatura))
        Finally
            FechaTodas()
        End Try
    End Sub

    ' ---- The matching rules underneath ----

    <Fact>
    Public Sub Continuam_TiraOsInscritosPorDocumentoNIFOuProcessoComNomeENascimento()
        ' Every application has Cab's birth date, the same as every pupil's from Turma, so the
        ' cases below differ only in document, NIF, process number and name.
        Turma((990401, "Ana Sousa", 5, "12345678"), (990402, "José Faria", 3, "X1234567AB"), (990404, "Ivo Neves", 5, "99887766"))
        NaCentral(Cab("CC 12345678", "Ana Sousa"),                       ' document (CC: 8 characters)
                  Cab("PA X1234567AB", " Jose Faria"),                   ' document of another type, whole; name without accents or spaces
                  Cab("2990401", "Ana Sousa", processo:=555),            ' the pupil's NIF as the id
                  Cab("CC 99999999", "Ivo Neves", processo:=990404),     ' process
                  Cab("CI0000777", "I. Neves", processo:=990404),        ' process of a "CI" id: the name does not count
                  Cab("CC 12345678", "Ana Sousa Lima"),                  ' document: the name does not count
                  Cab("CC 99999998", "Ivo Neves"),                       ' no document or process of a pupil
                  Cab("CI0000778", "Rui Novo", processo:=990499))
        ' The controller is called directly, with no form, and names are sorted so the central's
        ' order does not matter.
        Dim restam = New AlunosQueContinuamController().GetAlunos(Ano5).Select(Function(c) c.NomeAluno).OrderBy(Function(n) n)
        ' Of the eight applications only the two matching no pupil of the class by document, NIF
        ' or process remain.
        Assert.Equal({"Ivo Neves", "Rui Novo"}, restam)
    End Sub

    <Fact>
    Public Sub QueSaem_EncontraOsAlunosPorDocumentoOuProcessoDoCI()
        ' Maria Reis's document 55443322ZZ1 is longer than the 8 characters in "CC 55443322",
        ' which still finds her; Rui Novo's process 990499 is no pupil's and Ivo Neves applies to
        ' Agr, so neither is listed.
        Turma((990402, "Filipe Gomes", 5, "11223344"), (990405, "Maria Reis", 5, "55443322ZZ1"), (990406, "José Faria", 3, "X1234567AB"),
              (990403, "Helena Pinto", 0, Nothing), (990404, "Ivo Neves", 5, "99887766"))
        NaCentral(Cab("CC 11223344", "Filipe Gomes", Fora), Cab("CC 55443322", "Maria Reis", Fora), Cab("PA X1234567AB", "José Faria", Fora),
                  Cab("CI0000123", "Helena Pinto", Fora, processo:=990403), Cab("CI0000999", "Rui Novo", Fora, processo:=990499),
                  Cab("CC 99887766", "Ivo Neves"))
        Dim saem = New AlunosQueSaemController().GetAlunosQueSaem(Ano5).OrderBy(Function(a) a.nome).ToList()
        Assert.Equal({"Filipe Gomes", "Helena Pinto", "José Faria", "Maria Reis"}, saem.Select(Function(a) a.nome))
        ' Sorted by name, the central Ids follow the order given to NaCentral: Filipe 1, Helena 4,
        ' José 3, Maria 2.
        Assert.Equal({1, 4, 3, 2}, saem.Select(Function(a) a.cabecalhoCentral.Id))
        ' Each nif is "2" plus the pupil's process number, as Turma stores it.
        Assert.Equal({"2990402", "2990403", "2990406", "2990405"}, saem.Select(Function(a) a.nif))
    End Sub
End Class
