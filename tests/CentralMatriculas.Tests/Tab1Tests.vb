Imports System.Reflection
Imports System.Drawing
Imports InovarSisoDal.CentralCandidaturas
Imports SWF = System.Windows.Forms
Imports ServiceStack

' Tab 1 (MunicipiosCentralMatriculas) and the application form, driven as the program opens them:
' Form1 → MenuCM → year → grid → edit icon, against the database and the central replacement.
Friend Module Ecra

    Private Const Membros = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly

    ''' <summary>A control or field of a form, user control or dialog, by its name in the code.</summary>
    Public Function Membro(Of T)(dono As Object, nome As String) As T
        Dim tipo = dono.GetType()
        Do While tipo IsNot Nothing
            Dim p = tipo.GetProperty(nome, Membros)
            If p IsNot Nothing Then Return CType(p.GetValue(dono), T)
            Dim f = tipo.GetField(nome, Membros)
            If f IsNot Nothing Then Return CType(f.GetValue(dono), T)
            tipo = tipo.BaseType
        Loop
        Throw New MissingMemberException(nome)
    End Function

    ''' <summary>Raises a control's event as the user's action does (e.g. OnCellClick, OnLinkClicked).</summary>
    Public Sub Dispara(controlo As Object, metodo As String, args As EventArgs)
        controlo.GetType().GetMethod(metodo, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(controlo, {args})
        SWF.Application.DoEvents()
    End Sub

    Public Sub Clica(grelha As SWF.DataGridView, coluna As Integer, linha As Integer)
        Dispara(grelha, "OnCellClick", New SWF.DataGridViewCellEventArgs(coluna, linha))
    End Sub

    ''' <summary>The user picks the file in the upload dialog (what follows its choice).</summary>
    Public Sub Escolhe(dialogo As Gizmox.WebGUI.Forms.OpenFileDialog, caminho As String)
        dialogo.GetType().GetField("_Files", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(dialogo, {New Gizmox.WebGUI.Common.Resources.HttpPostedFileHandle(caminho)})
        Dim ok = DirectCast(dialogo.GetType().GetField("FileOkEvent", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialogo), ComponentModel.CancelEventHandler)
        ok.Invoke(dialogo, New ComponentModel.CancelEventArgs())
    End Sub

    ''' <summary>The newest open dialog of the type.</summary>
    Public Function Dialogo(Of T As SWF.Form)() As T
        SWF.Application.DoEvents()
        Return SWF.Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    Private Function Caixa() As SWF.Form
        SWF.Application.DoEvents()
        Return SWF.Application.OpenForms.Cast(Of SWF.Form).LastOrDefault(Function(f) f.Text = "Aviso" OrElse f.Text = "Confirmação")
    End Function

    ''' <summary>The text of the newest message box (MyMsg) still open; "" when none.</summary>
    Public Function Aviso() As String
        Dim f = Caixa()
        Return If(f Is Nothing, "", f.Controls.OfType(Of SWF.Label)().First().Text)
    End Function

    ''' <summary>Presses a button ("Sim", "Não", "OK") of the newest message box.</summary>
    Public Sub Responde(botao As String)
        Caixa().Controls.OfType(Of SWF.Button)().First(Function(b) b.Text = botao).PerformClick()
        SWF.Application.DoEvents()
    End Sub

    Public Sub FechaTudo()
        For Each f In SWF.Application.OpenForms.Cast(Of SWF.Form).ToList()
            f.Hide()
            f.Dispose()
        Next
    End Sub
End Module

''' <summary>Tab 1 opened in the program's window for one curricular year.</summary>
Friend Class Tab1
    Implements IDisposable

    Public ReadOnly Janela As New Form1
    Public Menu As MenuCM
    Public ReadOnly Ctl As MunicipiosCentralMatriculas

    Public Sub New(anoCurricular As Integer, Optional inovar As Boolean = False)
        Janela.Show()
        Menu = Janela.Controls.OfType(Of MenuCM)().Single()
        If inovar Then
            ' The shell of a user of the maker (MenuCM's last-but-one argument).
            Janela.Controls.Remove(Menu)
            Menu = New MenuCM With {.Dock = SWF.DockStyle.Left}
            Menu.PopulateForm(1, 1105, 2025, Dados.Agr, True, "teste")
            Janela.Controls.Add(Menu)
        End If
        Ctl = Membro(Of MunicipiosCentralMatriculas)(Menu, "ctrlCandidatos")
        Membro(Of SWF.ComboBox)(Menu, "cmbAno").SelectedValue = anoCurricular
        SWF.Application.DoEvents()
    End Sub

    Public ReadOnly Property Grelha As SWF.DataGridView
        Get
            Return Membro(Of SWF.DataGridView)(Ctl, "dgMatriculas")
        End Get
    End Property

    ''' <summary>The names shown, in the grid's order.</summary>
    Public Function Nomes() As List(Of String)
        Return Grelha.Rows.Cast(Of SWF.DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToList()
    End Function

    Public Function Linha(nome As String) As SWF.DataGridViewRow
        Return Grelha.Rows.Cast(Of SWF.DataGridViewRow).Single(Function(r) CStr(r.Cells(1).Value) = nome)
    End Function

    ''' <summary>Clicks the edit icon of the pupil's row and answers the form it opens.</summary>
    Public Function Ficha(nome As String) As JMunicipiosFichaDeCandidatura
        Return Abre(Of JMunicipiosFichaDeCandidatura)(nome)
    End Function

    ''' <summary>In the application form, clicks the icon of the preference line given (0 = first).</summary>
    Public Shared Function Preferencia(Of T As SWF.Form)(ficha As JMunicipiosFichaDeCandidatura, linha As Integer) As T
        Clica(Membro(Of SWF.DataGridView)(ficha, "dgEscolas"), Membro(Of SWF.DataGridViewColumn)(ficha, "dgtImagem").Index, linha)
        Return Dialogo(Of T)()
    End Function

    Public Function Abre(Of T As SWF.Form)(nome As String) As T
        Clica(Grelha, Membro(Of SWF.DataGridViewColumn)(Ctl, "dgtEditar").Index, Linha(nome).Index)
        Return Dialogo(Of T)()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        FechaTudo()
    End Sub
End Class

''' <summary>The schools and applications the tests enter.</summary>
Friend Module Dados
    Public Const Agr = 172261, OutroAgr = 170161, ForaAgr = 990001
    Public Const Escola1 = 401001, Escola2 = 401002, EscolaOutro = 402001, EscolaFora = 403001
    Private criadas As Integer

    Public ReadOnly Property Ano As Integer
        Get
            Return SharedFunctions.GetAnoLetivoCentral()
        End Get
    End Property

    '''<summary>The central's settings: every curricular year of the school year open, except editing of those given; postal codes of 1105 starting "2750".</summary>
    Public Sub Configura(ParamArray edicaoFechada As Integer())
        Dim periodos = Listas.AnosCurricularesV2().Select(Function(a) New With {.AnoLetivo = Ano, .AnoCurricular = a.Item1, .Edicao = Not edicaoFechada.Contains(a.Item1), .Envio = True})
        IO.File.WriteAllText(IO.Path.Combine(Central.Pasta, "configuracao.json"),
                             New With {.Periodos = periodos.ToList(), .CodigosPostais = New Dictionary(Of Integer, String()) From {{1105, {"2750"}}}}.ToJson())
    End Sub

    ''' <summary>Empties the central and (again) enters the groups and schools of the municipality (1105) and one outside it.</summary>
    Public Sub Prepara()
        Central.Limpa()
        Configura()
        criadas = 0
        Db.Exec("delete from agrupamentos_misi where cod_agrupamento in (@v0, @v1, @v2)", Agr, OutroAgr, ForaAgr)
        Db.Exec("delete from escolas_misi where cod_escola in (@v0, @v1, @v2, @v3)", Escola1, Escola2, EscolaOutro, EscolaFora)
        Db.Exec("insert into agrupamentos_misi (cod_agrupamento, nome_agrupamento, concelho) values (@v0, 'Agrupamento de Escolas do Teste', '1105'), (@v1, 'Agrupamento Vizinho', '1105'), (@v2, 'Agrupamento de Fora', '1106')", Agr, OutroAgr, ForaAgr)
        Db.Exec("insert into escolas_misi (cod_escola, agrup_id, nome, freguesia) values (@v0, @v4, 'Escola Básica do Teste', '110501'), (@v1, @v4, 'Escola Básica da Ribeira', '110501'), (@v2, @v5, 'Escola Básica Vizinha', '110502'), (@v3, @v6, 'Escola Básica de Fora', '110601')",
                Escola1, Escola2, EscolaOutro, EscolaFora, Agr, OutroAgr, ForaAgr)
    End Sub

    Public Function Linha(ordem As Integer, escola As Integer, agrupamento As Integer, Optional anoCurricular As Integer = 5, Optional curso As Integer = 521) As CandidaturaLinha
        Return New CandidaturaLinha With {.OrdemPreferencia = ordem, .CodigoEscola = escola, .CodigoAgrupamento = agrupamento, .AnoCurricular = anoCurricular,
                                          .CodigoCurso = curso, .NomeCurso = CentralCandidaturasService.Cursos().First(Function(x) x.Item1 = curso).Item2, .CodigoMunicipio = 1105, .AnoLetivo = Ano, .DisciplinasDesejadas = New List(Of String)}
    End Function

    ''' <summary>A portal application (portal number "P" + id) of a pupil; answers its id at the central.</summary>
    Public Function Candidatura(nome As String, preencher As Action(Of CandidaturaCab), ParamArray linhas As CandidaturaLinha()) As Integer
        criadas += 1
        Dim c As New CandidaturaCab With {.NomeAluno = nome, .NumeroDeIdentificacao = "CC " & (1000000 + criadas), .AnoLetivo = Ano, .CodigoMunicipio = 1105,
            .IdMatriculaDoPortal = "P" & criadas, .ImportadaDoPortal = True, .DataNascimento = #2019-03-10#, .NomeEncEduc = "Rosa " & nome.Split(" "c).Last(),
            .ParentescoEncEduc = 2, .CodigoAgrupamentoAnoAnterior = Agr, .CodigoEscolaAnoAnterior = Escola1, .CodigoPostalAluno = "2750-001", .CodigoPostalResidenciaEncEduc = "2750-001", .CodigoPostalTrabalhoEncEduc = "1000-001",
            .LinhasCandidatura = linhas.ToList()}
        preencher?.Invoke(c)
        Dim r = CentralCandidaturasService.EnviaCandidaturas(1105, Ano, Agr, c, "/api/candidaturas/NovaCandidatura")
        Assert.Contains("sucesso", r.Mensagem)
        Return criadas
    End Function

    ''' <summary>A pupil enrolled last school year in the year (D_NomeAnoEscolar designation) and class given.</summary>
    Public Sub Aluno(processo As Integer, nome As String, pkAno As Integer, designacao As String, Optional ee As String = Nothing)
        Db.Exec("delete from i_identaluno where numeroprocesso = @v0", processo)
        Db.Exec("delete from d_nomeanoescolar where pk_nomeanoescolar = @v0", pkAno)
        Db.Exec("insert into d_nomeanoescolar values (@v0, @v1, @v1)", pkAno, designacao)
        Dim pk = Insert("insert into i_identaluno (numeroprocesso, nome, pai, mae) values (@v0, @v1, 'Pai', 'Mae')", processo, nome)
        Dim turma = Insert("insert into m_turma (anolectivo, fk_ano, designacao) values (@v0, @v1, 'A')", Ano - 1, pkAno)
        Dim pkEE = Insert("insert into d_encarregadoeducacao (nome) values (@v0)", If(ee, "Encarregado"))
        Insert("insert into m_matricula (fk_aluno, fk_turma, fk_situacaodamatricula, fk_encarregadoeducacao, datamatricula) values (@v0, @v1, 1, @v2, @v3)", pk, turma, pkEE, New Date(Ano - 1, 9, 10))
    End Sub

    ''' <summary>A pupil of the group's school (I_EscolasAgrupamento of MISI school Escola1) enrolled this school year (2025 for the program) in a course.</summary>
    Public Function AlunoSecundario(processo As Integer, cursoInterno As Integer) As Integer
        Db.Exec("delete from i_identaluno where numeroprocesso = @v0", processo)
        Db.Exec("delete from i_escolasagrupamento")
        Dim escola = Insert("insert into i_escolasagrupamento (codigoescolamisi, nomeescola) values (@v0, 'Escola Básica do Teste')", CStr(Escola1))
        Dim cp = Insert("insert into t_codigos_postais (codigo, cp3, localidade) values ('2750', '001', 'Cascais')")
        Dim pk = Insert("insert into i_identaluno (numeroprocesso, nome, nfiscal, residencia, id_codigo_postal, nascimento) values (@v0, 'Wilson Muda', @v1, 'Rua A', @v2, '2010-05-05')", processo, "299" & processo, cp)
        Dim turma = Insert("insert into m_turma (fk_escola, anolectivo, fk_ano, designacao) values (@v0, 2025, 14, '10B')", escola)
        Insert("insert into m_ofertacurricular (fk_turma, fk_matrizcurricular) values (@v0, @v1)", turma,
               Insert("insert into c_matrizcurricular (fk_curso) values (@v0)", Insert("insert into c_curso (codigo_interno) values (@v0)", cursoInterno)))
        Dim ee = Insert("insert into d_encarregadoeducacao (nome, nif, residencia, fk_codigopostal) values ('Zita Muda', '188000001', 'Rua A', @v0)", cp)
        Insert("insert into m_matricula (fk_aluno, fk_turma, fk_situacaodamatricula, fk_encarregadoeducacao, datamatricula) values (@v0, @v1, 1, @v2, '2025-09-10')", pk, turma, ee)
        Return pk
    End Function

    ''' <summary>The application as the central now holds it.</summary>
    Public Function NaCentral(id As Integer) As CandidaturaCab
        Return New CandidaturasController().getCandidaturaByID(id)
    End Function
End Module

Public Class Tab1Tests
    Implements IDisposable

    Public Sub New()
        Dados.Prepara()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        FechaTudo()
    End Sub

    <Fact>
    Public Sub J18_FiltrosCoresEContagem()
        Candidatura("Ana Validada", Nothing, Linha(1, Escola1, Agr))
        Candidatura("Bruno Excluido", Sub(c) c.ExcluidaDaSeriacao = True, Linha(1, Escola1, Agr), Linha(2, EscolaOutro, OutroAgr))
        Candidatura("Carla Manual", Sub(c)
                                        c.CandidaturaManual = True
                                        c.IdMatriculaDoPortal = Nothing
                                    End Sub, Linha(1, EscolaOutro, OutroAgr), Linha(2, Escola2, Agr))
        Candidatura("Duarte Nee", Sub(c) c.NEEDeclarado = True, Linha(1, Escola2, Agr), Linha(2, EscolaOutro, OutroAgr))
        Dim irmaos = Linha(1, Escola1, Agr)
        irmaos.TemIrmaosNaEscola = True
        Candidatura("Eva Irmaos", Nothing, irmaos, Linha(2, Escola2, Agr))
        Candidatura("Fora do ano", Nothing, Linha(1, Escola1, Agr, 9, 276))
        Assert.True(New CandidaturasController().MarcaCandidatura(1, True))

        Using t As New Tab1(5)
            Assert.Equal({"Ana Validada", "Bruno Excluido", "Carla Manual", "Duarte Nee", "Eva Irmaos"}, t.Nomes())
            Assert.Equal("N.º de candidatos: 5", Membro(Of SWF.Label)(t.Ctl, "Label6").Text)
            Assert.Equal(Color.MediumAquamarine, t.Linha("Ana Validada").DefaultCellStyle.BackColor)
            Assert.Equal(Color.LightPink, t.Linha("Bruno Excluido").DefaultCellStyle.BackColor)
            Assert.Equal(Color.Yellow, t.Linha("Carla Manual").DefaultCellStyle.BackColor)
            ' The edit icon sits in the edit column; the first preference of this group and its order are shown.
            Assert.IsAssignableFrom(Of Image)(t.Linha("Eva Irmaos").Cells(Membro(Of SWF.DataGridViewColumn)(t.Ctl, "dgtEditar").Index).Value)
            Assert.Equal("2ª Opção - EB da Ribeira", t.Linha("Carla Manual").Cells(4).Value)

            Dim filtros = Membro(Of SWF.ComboBox)(t.Ctl, "cmbFiltros")
            Dim esperado = {({"Bruno Excluido", "Carla Manual", "Duarte Nee", "Eva Irmaos"}), ({"Duarte Nee"}), ({"Eva Irmaos"}), ({"Ana Validada"})}
            For f = 1 To 4
                filtros.SelectedValue = f
                Assert.Equal(esperado(f - 1), t.Nomes())
                Assert.Equal("N.º de candidatos: " & esperado(f - 1).Length, Membro(Of SWF.Label)(t.Ctl, "Label6").Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub J19_ExcelComAsLinhasVisiveis()
        Candidatura("Ana Nee", Sub(c) c.NEEDeclarado = True, Linha(1, Escola1, Agr))
        Candidatura("Bruno Sem", Nothing, Linha(1, Escola1, Agr))
        Using t As New Tab1(5)
            Membro(Of SWF.ComboBox)(t.Ctl, "cmbFiltros").SelectedValue = 2
            Membro(Of SWF.Button)(t.Ctl, "btExcel").PerformClick()
            Dim ficheiro = IO.Path.GetFullPath("downloads/Candidaturas.xls")
            Assert.Contains(ficheiro, Aviso())
            Dim folha = ManageExcel.ExportFirstSheetToDataTable(ficheiro)
            Assert.Equal({"Ana Nee"}, folha.Rows.Cast(Of DataRow).Select(Function(r) r("Nome")))
            Assert.Equal("P1", folha.Rows(0)("ID portal"))
        End Using
    End Sub

    <Fact>
    Public Sub J20_AbrirEditarGravar()
        Candidatura("Gil Guardar", Nothing, Linha(1, Escola1, Agr))
        Using t As New Tab1(5)
            Dim f = t.Abre(Of JMunicipiosFichaDeCandidatura)("Gil Guardar")
            Assert.Equal("Gil Guardar", Membro(Of SWF.TextBox)(f, "txtNomeAluno").Text)
            ' A group of last year without its school is refused.
            Membro(Of SWF.ComboBox)(f, "cmbAgrupamento").SelectedValue = OutroAgr
            Membro(Of SWF.Button)(f, "btnGuardar").PerformClick()
            Assert.Equal("Tem de escolher a escola de frequência do ano anterior", Aviso())
            Responde("OK")
            Membro(Of SWF.ComboBox)(f, "cmbEscola").SelectedValue = EscolaOutro
            Membro(Of SWF.CheckBox)(f, "ckbRepetente").Checked = True
            Membro(Of SWF.ComboBox)(f, "cmbAbonoFam").SelectedValue = 2
            ' Closing with changes not saved asks first; "Não" keeps the form.
            f.Close()
            Assert.StartsWith("Os dados não foram guardados.", Aviso())
            Responde("Não")
            Assert.True(f.Visible)
            Membro(Of SWF.Button)(f, "btnGuardar").PerformClick()
            Assert.Equal("Candidatura atualizada com sucesso.", Aviso())
            Dim c = NaCentral(1)
            Assert.Equal({EscolaOutro, OutroAgr, 2}, {c.CodigoEscolaAnoAnterior, c.CodigoAgrupamentoAnoAnterior, c.EscalaoAbonoFamilia})
            Assert.True(c.Repetente)
            f.Close()
            Assert.False(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub J21_MarcarVerificada()
        Candidatura("Ana Validada", Nothing, Linha(1, Escola1, Agr))
        Candidatura("Hugo Verificar", Nothing, Linha(1, EscolaOutro, OutroAgr), Linha(2, Escola1, Agr))
        Assert.True(New CandidaturasController().MarcaCandidatura(1, True))
        Using t As New Tab1(5)
            Dim f = t.Abre(Of JMunicipiosFichaDeCandidatura)("Hugo Verificar")
            Membro(Of SWF.CheckBox)(f, "ckbValidada").Checked = True
            Assert.True(NaCentral(2).LinhasCandidatura.Single(Function(l) l.CodigoAgrupamento = Agr).Validada)
            Assert.False(NaCentral(2).LinhasCandidatura.Single(Function(l) l.CodigoAgrupamento = OutroAgr).Validada)
            Assert.Equal(Color.MediumAquamarine, t.Linha("Hugo Verificar").DefaultCellStyle.BackColor)
            ' Opening an application leaves the other rows' data as loaded.
            Membro(Of SWF.ComboBox)(t.Ctl, "cmbFiltros").SelectedValue = 1
            Membro(Of SWF.ComboBox)(t.Ctl, "cmbFiltros").SelectedValue = 0
            Assert.Equal(Color.MediumAquamarine, t.Linha("Ana Validada").DefaultCellStyle.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub J22_ExcluirComJustificacao()
        Candidatura("Ines Excluir", Nothing, Linha(1, Escola1, Agr))
        Using t As New Tab1(5)
            Dim f = t.Abre(Of JMunicipiosFichaDeCandidatura)("Ines Excluir")
            Membro(Of SWF.CheckBox)(f, "ckbExcluirDaSeriacao").Checked = True
            Membro(Of SWF.Button)(f, "btnGuardar").PerformClick()
            Assert.StartsWith("Tem de selecionar uma justificação para excluir a candidatura.", Aviso())
            Responde("OK")
            Membro(Of SWF.ComboBox)(f, "cmbMotivoDaExclusao").SelectedIndex = 2
            Membro(Of SWF.Button)(f, "btnGuardar").PerformClick()
            Assert.Equal("Candidatura atualizada com sucesso.", Aviso())
            Assert.Equal("Candidatura criada por engano", NaCentral(1).JustificacaoDaExclusao)
            Assert.True(NaCentral(1).ExcluidaDaSeriacao)
            Assert.Equal(Color.LightPink, t.Linha("Ines Excluir").DefaultCellStyle.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub J23_ReduzTurmaComComprovativo()
        Candidatura("Joao Rtp", Nothing, Linha(1, Escola1, Agr))
        Dim prova = IO.Path.Combine(IO.Path.GetTempPath(), "relatorio.pdf")
        IO.File.WriteAllText(prova, "relatorio tecnico-pedagogico")
        Using t As New Tab1(5)
            Dim f = t.Abre(Of JMunicipiosFichaDeCandidatura)("Joao Rtp")
            Escolhe(Membro(Of Gizmox.WebGUI.Forms.OpenFileDialog)(f, "OpenFileDialog1"), prova)
            Assert.True(Membro(Of SWF.CheckBox)(f, "CKBReduzTurma").Checked)
            Membro(Of SWF.Button)(f, "btnGuardar").PerformClick()
            Assert.True(NaCentral(1).NeeReduzTurma)
            f.Close()
            ' Opened again, "Consultar RTP" brings the proof from the central.
            f = t.Abre(Of JMunicipiosFichaDeCandidatura)("Joao Rtp")
            Dim link = Membro(Of SWF.LinkLabel)(f, "lblRTP")
            Assert.True(link.Visible)
            IO.File.Delete("downloads/relatorio.pdf")
            Dispara(link, "OnLinkClicked", New SWF.LinkLabelLinkClickedEventArgs(link.Links(0)))
            Assert.Equal("relatorio tecnico-pedagogico", IO.File.ReadAllText("downloads/relatorio.pdf"))
            ' Unticked and saved, the proof is deleted.
            Membro(Of SWF.CheckBox)(f, "CKBReduzTurma").Checked = False
            Membro(Of SWF.Button)(f, "btnGuardar").PerformClick()
            Assert.False(NaCentral(1).NeeReduzTurma)
            Assert.Equal("", CentralCandidaturasService.GetFile("/api/candidaturas/GetRTP/1").Item1)
        End Using
    End Sub

    <Fact>
    Public Sub J24_AreasDeInfluencia()
        Candidatura("Luis Areas", Sub(c) c.ParentescoEncEduc = 3, Linha(1, Escola1, Agr), Linha(2, Escola2, Agr), Linha(3, EscolaOutro, OutroAgr))
        Using t As New Tab1(5)
            Dim f = t.Abre(Of JMunicipiosFichaDeCandidatura)("Luis Areas")
            Membro(Of SWF.Button)(f, "btnAreaInfluencia").PerformClick()
            ' The guardian is not a parent: the legal warning comes first.
            Dim conf = Dialogo(Of JConfirmacaoAreas)()
            Assert.StartsWith("O encarregado de educação indicado não é o pai nem a mãe", Membro(Of SWF.Label)(conf, "Label1").Text)
            Membro(Of SWF.Button)(conf, "btConfirmar").PerformClick()
            Dim a = Dialogo(Of JEditarAreasInfluencia)()
            Dim dg = Membro(Of SWF.DataGridView)(a, "dg")
            Dim ree = Membro(Of SWF.DataGridViewColumn)(a, "colREE").Index, eee = Membro(Of SWF.DataGridViewColumn)(a, "colEEE").Index
            Dim estado = Function(col As Integer) dg.Rows.Cast(Of SWF.DataGridViewRow).Select(Function(r) CStr(r.Cells(col).Value)).ToArray()
            Clica(dg, ree, 0)
            Assert.Equal({"Sim", "", ""}, estado(ree))
            ' Another school of the group takes the mark over.
            Clica(dg, ree, 1)
            Assert.Equal({"", "Sim", ""}, estado(ree))
            ' A workplace outside the municipality is marked only after confirming.
            Clica(dg, eee, 0)
            Assert.StartsWith("O código postal '1000-001' não foi detetado", Aviso())
            Responde("Sim")
            Assert.Equal({"Sim", "", ""}, estado(eee))
            Clica(dg, eee, 0)
            Assert.Equal("Deseja remover a área de influência?", Aviso())
            Responde("Sim")
            Assert.Equal({"", "", ""}, estado(eee))
            Dim c = NaCentral(1)
            Assert.Equal({0, 1, 0}, c.LinhasCandidatura.OrderBy(Function(l) l.OrdemPreferencia).Select(Function(l) l.SitInfluenciaMoradaResidenciaEncEduc))
            ' Rows of another group cannot be changed.
            Clica(dg, ree, 2)
            Assert.Equal(0, NaCentral(1).LinhasCandidatura.Single(Function(l) l.OrdemPreferencia = 3).SitInfluenciaMoradaResidenciaEncEduc)
        End Using
    End Sub

    <Fact>
    Public Sub J25_EditarUmaPreferencia()
        Candidatura("Nuno Linha", Sub(c)
                                      c.CandidaturaManual = True
                                      c.ImportadaDoPortal = False
                                      c.IdMatriculaDoPortal = Nothing
                                  End Sub, Linha(1, Escola1, Agr), Linha(2, EscolaFora, ForaAgr))
        Using t As New Tab1(5)
            Dim w = Tab1.Preferencia(Of JMunicipiosInserirEscolaCandidatura)(t.Ficha("Nuno Linha"), 0)
            Dim escola = Membro(Of SWF.ComboBox)(w, "cmbEscola")
            Assert.Equal(Escola1, escola.SelectedValue)
            escola.SelectedIndex = 0
            Membro(Of SWF.Button)(w, "btnEnviar").PerformClick()
            Assert.Equal(vbCrLf & "Tem que selecionar uma escola", Aviso())
            Responde("OK")
            escola.SelectedValue = Escola2
            Membro(Of SWF.CheckBox)(w, "ckbELI").Checked = True
            Membro(Of SWF.CheckBox)(w, "ckbIPSS").Checked = True
            Membro(Of SWF.TextBox)(w, "txtNomeIrmao").Text = "Olga Linha"
            Membro(Of SWF.CheckBox)(w, "ckb3").Checked = True
            Membro(Of SWF.Button)(w, "btnEnviar").PerformClick()
            Assert.Contains("CC 1000001 - Linha da candidatura atualizada com sucesso.", Membro(Of SWF.TextBox)(Dialogo(Of EnsinoBasico.JErrosProgressBar)(), "txtErro").Text)
            Dim l = NaCentral(1).LinhasCandidatura.Single(Function(x) x.OrdemPreferencia = 1)
            Assert.Equal({Escola2, Agr}, {l.CodigoEscola, l.CodigoAgrupamento})
            Assert.True(l.IntegraUnidadeELI AndAlso l.FrequentouIpssDaArea AndAlso l.TemIrmaosNaEscola)
            Assert.Equal({"Olga Linha", "3,"}, {l.NomesIrmaos, l.AnosFreqIrmaos})
        End Using
    End Sub

    <Fact>
    Public Sub J26_PreSelecaoArtistico()
        Candidatura("Paula Artes", Nothing, Linha(1, Escola1, Agr, 9, 276), Linha(2, Escola2, Agr, 9, 276))
        Using t As New Tab1(9)
            Dim f = t.Ficha("Paula Artes")
            Dim w = Tab1.Preferencia(Of JMunicipiosInserirEscolaCandidatura)(f, 1)
            Dim ps = Membro(Of SWF.CheckBox)(w, "ckbPreSelecionado")
            ' Not on a preference below another one.
            ps.Focus()
            ps.Checked = True
            Assert.StartsWith("Não é possível marcar esta opção", Aviso())
            Responde("OK")
            w.Close()
            w = Tab1.Preferencia(Of JMunicipiosInserirEscolaCandidatura)(f, 0)
            ps = Membro(Of SWF.CheckBox)(w, "ckbPreSelecionado")
            ps.Focus()
            ps.Checked = True
            Assert.Equal("Pré-seleção da linha de candidatura feita com sucesso.", Aviso())
            Responde("OK")
            Assert.True(NaCentral(1).LinhasCandidatura.Single(Function(x) x.OrdemPreferencia = 1).ColocadaPorForcaMaior)
            ps.Focus()
            ps.Checked = False
            Assert.Equal("Deseja remover a pré-seleção?", Aviso())
            Responde("Sim")
            Assert.Equal("Remoção da pré-seleção da linha de candidatura feita com sucesso.", Aviso())
            Assert.False(NaCentral(1).LinhasCandidatura.Single(Function(x) x.OrdemPreferencia = 1).ColocadaPorForcaMaior)
        End Using
    End Sub

    <Fact>
    Public Sub J27_PesquisaDeIrmaos()
        Aluno(990201, "Pedro Sousa Lima", 95, "5")
        Aluno(990202, "Rita Lima", 94, "P4")
        Aluno(990203, "Zeca Alves", 93, "3")
        Candidatura("Marta Sousa Lima", Nothing, Linha(1, Escola1, Agr))
        Using t As New Tab1(5)
            Dim w = Tab1.Preferencia(Of JMunicipiosInserirEscolaCandidatura)(t.Ficha("Marta Sousa Lima"), 0)
            Membro(Of SWF.Button)(w, "btPesquisa").PerformClick()
            Dim p = Dialogo(Of JPesquisaIrmaos)()
            Assert.StartsWith("São listados os alunos matriculados no ano letivo anterior", Membro(Of SWF.Label)(p, "Label19").Text)
            Dim dg = Membro(Of SWF.DataGridView)(p, "DG")
            Assert.Equal({"Pedro Sousa Lima", "Rita Lima"}, dg.Rows.Cast(Of SWF.DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)).OrderBy(Function(x) x))
            Membro(Of SWF.TextBox)(p, "txtProcesso").Text = "990299"
            Membro(Of SWF.Button)(p, "btAdd").PerformClick()
            Assert.Equal("Processo inválido.", Aviso())
            Responde("OK")
            Membro(Of SWF.TextBox)(p, "txtProcesso").Text = "990203"
            Membro(Of SWF.Button)(p, "btAdd").PerformClick()
            dg.Rows.Cast(Of SWF.DataGridViewRow).Single(Function(r) CStr(r.Cells(2).Value) = "Pedro Sousa Lima").Cells(0).Value = True
            Membro(Of SWF.Button)(p, "btnAreaInfluencia").PerformClick()
            Assert.Equal("Zeca Alves; Pedro Sousa Lima", Membro(Of SWF.TextBox)(w, "txtNomeIrmao").Text)
            Assert.True(Membro(Of SWF.CheckBox)(w, "ckb3").Checked AndAlso Membro(Of SWF.CheckBox)(w, "ckb5").Checked)
            Membro(Of SWF.Button)(w, "btnEnviar").PerformClick()
            Assert.Equal({990203, 990201}, NaCentral(1).LinhasCandidatura(0).ProcessosDosIrmaos)
        End Using
    End Sub

    <Fact>
    Public Sub J28_NaoColocadoForaDoMunicipio()
        Candidatura("Rui Fora", Nothing, Linha(1, EscolaFora, ForaAgr), Linha(2, Escola1, Agr))
        Using t As New Tab1(5)
            Dim w = Tab1.Preferencia(Of JSinalizarNaoColocado)(t.Ficha("Rui Fora"), 0)
            Membro(Of SWF.CheckBox)(w, "ckbNaoColocado").Checked = True
            Membro(Of SWF.Button)(w, "btnGuardar").PerformClick()
            Assert.True(NaCentral(1).LinhasCandidatura.Single(Function(l) l.OrdemPreferencia = 1).ConfirmadoComoNaoColocado)
            Assert.False(w.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub J29_AdiarIngresso()
        Candidatura("Sara Adiar", Nothing, Linha(1, Escola1, Agr), Linha(2, Escola2, Agr))
        Using t As New Tab1(5)
            Dim f = t.Ficha("Sara Adiar")
            Membro(Of SWF.Button)(f, "btnAdiarIngresso").PerformClick()
            Assert.StartsWith("Ao adiar o ingresso serão invalidadas as linhas ao 1.º ano", Aviso())
            Responde("Sim")
            Assert.False(f.Visible)
            Dim c = NaCentral(1)
            Assert.Equal("Adiamento de ingresso aceite.", c.JustificacaoDaExclusao)
            Assert.True(c.LinhasCandidatura.Where(Function(l) l.AnoCurricular = 5).All(Function(l) l.InvalidadaPorForcaMaior))
            Assert.Equal(Escola1, c.LinhasCandidatura.Single(Function(l) l.AnoCurricular = 1).CodigoEscola)
            ' Opened again: the deferral notice instead of the exclusion.
            f = t.Ficha("Sara Adiar")
            Assert.True(Membro(Of SWF.Label)(f, "lblAvisoAdiamento").Visible)
            Assert.False(Membro(Of SWF.CheckBox)(f, "ckbExcluirDaSeriacao").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub J30_OpcaoCondicionalParaOJI()
        Candidatura("Tiago Condicional", Sub(c) c.DataNascimento = New Date(Ano - 6, 11, 10), Linha(1, Escola2, Agr))
        Using t As New Tab1(5)
            Dim f = t.Ficha("Tiago Condicional")
            Dim bt = Membro(Of SWF.Button)(f, "btCondicional")
            Assert.True(bt.Visible)
            bt.PerformClick()
            Dim l = NaCentral(1).LinhasCandidatura.Single(Function(x) x.AnoCurricular = 1)
            Assert.Equal({Escola1, 2}, {l.CodigoEscola, l.OrdemPreferencia})
            Dim escolas = Membro(Of SWF.DataGridView)(f, "dgEscolas").Rows.Cast(Of SWF.DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value))
            Assert.Equal({"EB da Ribeira", "EB do Teste"}, escolas)
            Assert.False(bt.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub J31_OpcaoParaOCursoQueFrequenta()
        Db.Exec("delete from i_identaluno where numeroprocesso = 990301")
        Dim pk = Insert("insert into i_identaluno (numeroprocesso, nome) values (990301, 'Ulisses Repete')")
        Dim turma = Insert("insert into m_turma (anolectivo, designacao) values (@v0, '10A')", Ano - 1)
        Insert("insert into m_ofertacurricular (fk_turma, fk_matrizcurricular) values (@v0, @v1)", turma,
               Insert("insert into c_matrizcurricular (fk_curso) values (@v0)", Insert("insert into c_curso (codigo_interno) values (278)")))
        Insert("insert into m_matricula (fk_aluno, fk_turma, datamatricula) values (@v0, @v1, @v2)", pk, turma, New Date(Ano - 1, 9, 10))
        Candidatura("Ulisses Repete", Sub(c)
                                          c.Repetente = True
                                          c.Processo = 990301
                                      End Sub, Linha(1, Escola1, Agr, 14, 279))
        Using t As New Tab1(14)
            Dim f = t.Ficha("Ulisses Repete")
            Dim bt = Membro(Of SWF.Button)(f, "btCondicionalSecundario")
            Assert.True(bt.Visible)
            bt.PerformClick()
            Assert.Equal({279, 278}, NaCentral(1).LinhasCandidatura.OrderBy(Function(l) l.OrdemPreferencia).Select(Function(l) l.CodigoCurso))
            Assert.Equal(2, Membro(Of SWF.DataGridView)(f, "dgEscolas").RowCount)
            Assert.False(bt.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub J32_IrmaosDeVariasCandidaturas()
        Aluno(990401, "Bruno Costa Reis", 97, "7")
        Dim comIrmaos = Function(escola As Integer)
                            Dim l = Linha(1, escola, Agr)
                            l.TemIrmaosNaEscola = True
                            Return l
                        End Function
        Candidatura("Vera Costa Reis", Nothing, comIrmaos(Escola1))
        Candidatura("Xavier Lopes", Nothing, comIrmaos(Escola2))
        Candidatura("Yara Sem", Nothing, Linha(1, Escola1, Agr))
        Using t As New Tab1(5)
            Membro(Of SWF.ComboBox)(t.Ctl, "cmbFiltros").SelectedValue = 3
            Dim j = t.Abre(Of JIrmaosGeral)("Vera Costa Reis")
            Assert.Equal("1/2 - Escola Básica do Teste", Membro(Of SWF.Label)(j, "lblCandAtual").Text)
            Dim dg = Membro(Of SWF.DataGridView)(j, "DG")
            Assert.Equal("Bruno Costa Reis", dg.Rows.Cast(Of SWF.DataGridViewRow).Single().Cells(2).Value)
            dg.Rows(0).Cells(0).Value = True
            Membro(Of SWF.Button)(j, "btnAreaInfluencia").PerformClick()
            Assert.Equal("2/2 - Escola Básica da Ribeira", Membro(Of SWF.Label)(j, "lblCandAtual").Text)
            Assert.Equal("Xavier Lopes", Membro(Of SWF.TextBox)(j, "txtAluno").Text)
            Dim l = NaCentral(1).LinhasCandidatura.Single()
            Assert.Equal({"Bruno Costa Reis", "7,"}, {l.NomesIrmaos, l.AnosFreqIrmaos})
            Assert.Equal({990401}, l.ProcessosDosIrmaos)
        End Using
    End Sub

    <Fact>
    Public Sub J33_CandidaturaMudancaDeCurso()
        AlunoSecundario(990501, 278)
        Using t As New Tab1(14, inovar:=True)
            Dim abre = Function()
                           Membro(Of SWF.Button)(t.Ctl, "btnNovasCandidaturas").PerformClick()
                           Dim j = Dialogo(Of JCandidaturasMudancaCurso)()
                           Membro(Of SWF.TextBox)(j, "txtProcesso").Text = "990501"
                           Membro(Of SWF.Button)(j, "btnProcurar").PerformClick()
                           Membro(Of SWF.ComboBox)(j, "cmbcurso").SelectedValue = 279
                           Membro(Of SWF.ComboBox)(j, "cmbEscolas").SelectedIndex = 1
                           Return j
                       End Function
            Assert.True(Membro(Of SWF.Button)(t.Ctl, "btnNovasCandidaturas").Visible)
            Dim f = abre()
            Assert.Equal({"Wilson Muda", "299990501"}, {Membro(Of SWF.TextBox)(f, "txtNome").Text, Membro(Of SWF.TextBox)(f, "txtNrID").Text})
            ' The course attended is not offered.
            Assert.DoesNotContain(Membro(Of SWF.ComboBox)(f, "cmbcurso").Items.Cast(Of Tuple(Of Integer, String)), Function(x) x.Item1 = 278)
            Dim dg = Membro(Of SWF.DataGridView)(f, "dg")
            dg.Rows(0).Cells(Membro(Of SWF.DataGridViewColumn)(f, "colSel").Index).Value = True
            Dim disciplina = CStr(dg.Rows(0).Cells(0).Value)
            Membro(Of SWF.Button)(f, "btnGuardar").PerformClick()
            Assert.StartsWith("Candidaturas enviadas com sucesso : 1", Membro(Of SWF.TextBox)(Dialogo(Of EnsinoBasico.JErrosProgressBar)(), "txtErro").Text)
            Dim c = NaCentral(1)
            Assert.Equal({"299990501", "Wilson Muda"}, {c.NumeroDeIdentificacao, c.NomeAluno})
            Dim l = c.LinhasCandidatura.Single()
            Assert.Equal({14, 279, Escola1, Agr}, {l.AnoCurricular, l.CodigoCurso, l.CodigoEscola, l.CodigoAgrupamento})
            Assert.Equal({disciplina}, l.DisciplinasDesejadas)
            ' A pupil whose application listed in the tab has the same number is refused.
            Candidatura("Wilson Portal", Sub(x) x.NumeroDeIdentificacao = "299990501", Linha(1, Escola1, Agr, 14, 280))
            Dim ano = Membro(Of SWF.ComboBox)(t.Menu, "cmbAno")
            ano.SelectedValue = 0
            ano.SelectedValue = 14
            Membro(Of SWF.Button)(abre(), "btnGuardar").PerformClick()
            Assert.Equal("Já existe uma candidatura com este número de identificação", Aviso())
        End Using
    End Sub

End Class
