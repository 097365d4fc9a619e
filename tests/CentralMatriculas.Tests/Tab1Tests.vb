Imports System.Reflection
Imports System.Drawing
Imports InovarSisoDal.CentralCandidaturas
Imports ServiceStack
Imports CentralMatriculas.Tests.Escolaridade
Imports CentralMatriculas.Tests.Tab1
Imports SWF = System.Windows.Forms

' Tab 1 (MunicipiosCentralMatriculas) and the application form, driven as the program opens them
' (Form1 → MenuCM → year → grid → edit icon), against the database and the central replacement, with
' the schools, pupils and applications each test enters; then the rules underneath.

''' <summary>Tab 1 in the program's window for one curricular year; the data and screen helpers as Shared members.</summary>
Public Class Tab1
    Implements IDisposable

    ''' <summary>
    ''' The window is built when a Tab1 is created, before the constructor body runs. Dispose hides
    ''' and disposes it along with every other open form, so each test starts without forms left
    ''' over from the one before.
    ''' </summary>
    Public ReadOnly Janela As New Form1
    ''' <summary>
    ''' Not ReadOnly because the constructor can swap in a fresh MenuCM when inovar is set. Tests
    ''' reach the menu's year combo through this field, so it must name the menu that is actually in
    ''' the window.
    ''' </summary>
    Public Menu As MenuCM
    ''' <summary>
    ''' The candidates tab is taken from the menu's ctrlCandidatos field only after the menu is
    ''' settled. With inovar it therefore belongs to the replacement menu, not the one the form
    ''' built.
    ''' </summary>
    Public ReadOnly Ctl As MunicipiosCentralMatriculas

    ''' <param name="inovar">The shell of a user of the maker (MenuCM's last-but-one argument).</param>
    Public Sub New(anoCurricular As Integer, Optional inovar As Boolean = False)
        ' The form must be shown before its controls are searched. Single throws unless exactly
        ' one MenuCM sits directly among the window's controls.
        Janela.Show()
        Menu = Janela.Controls.OfType(Of MenuCM)().Single()
        ' The menu the form builds is taken out and replaced by one populated with municipality
        ' 1105, year 2025 and group Agr. These match the data helpers below; AlunoSecundario
        ' enrols its pupil in 2025.
        If inovar Then
            Janela.Controls.Remove(Menu)
            Menu = New MenuCM With {.Dock = SWF.DockStyle.Left}
            ' The last-but-one argument True gives the maker's shell. CandidaturaMudancaDeCurso
            ' relies on it for the btnNovasCandidaturas button to be visible.
            Menu.PopulateForm(1, 1105, 2025, Agr, True, "teste")
            Janela.Controls.Add(Menu)
        End If
        ' Read after any menu swap, so Ctl and Grelha refer to the tab that is actually in the
        ' window.
        Ctl = Membro(Of MunicipiosCentralMatriculas)(Menu, "ctrlCandidatos")
        ' Choosing the curricular year in the menu fills the tab for that year. DoEvents lets the
        ' work queued by the selection run, so the grid is filled before the test reads it right
        ' after construction.
        Membro(Of SWF.ComboBox)(Menu, "cmbAno").SelectedValue = anoCurricular
        SWF.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Looked up again on each read, so it follows whatever grid the control holds in dgMatriculas
    ''' at that moment.
    ''' </summary>
    Public ReadOnly Property Grelha As SWF.DataGridView
        Get
            Return Membro(Of SWF.DataGridView)(Ctl, "dgMatriculas")
        End Get
    End Property

    ''' <summary>
    ''' Cell 1 holds the pupil's name. Rows come in display order, so tests comparing this list to
    ''' an array also check the grid's ordering and the effect of the active filter.
    ''' </summary>
    Public Function Nomes() As List(Of String)
        Return Grelha.Rows.Cast(Of SWF.DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToList()
    End Function

    ''' <summary>
    ''' Single throws when the name is missing or shown twice. Each test therefore gives its pupils
    ''' distinct names within the curricular year on screen.
    ''' </summary>
    Public Function Fila(nome As String) As SWF.DataGridViewRow
        Return Grelha.Rows.Cast(Of SWF.DataGridViewRow).Single(Function(r) CStr(r.Cells(1).Value) = nome)
    End Function

    ''' <summary>Clicks the edit icon of the pupil's row; answers the form it opens.</summary>
    Public Function Abre(Of T As SWF.Form)(nome As String) As T
        ' The click goes to the edit column at the row's current index. Dialogo then picks the
        ' newest open form of type T, or Nothing if the click opened none of that type.
        Clica(Grelha, Coluna(Ctl, "dgtEditar"), Fila(nome).Index)
        Return Dialogo(Of T)()
    End Function

    ''' <summary>
    ''' The form the edit icon opens for an ordinary application. JIrmaosGeral opens instead under
    ''' the siblings filter, as IrmaosDeVariasCandidaturas shows through Abre.
    ''' </summary>
    Public Function Ficha(nome As String) As JMunicipiosFichaDeCandidatura
        Return Abre(Of JMunicipiosFichaDeCandidatura)(nome)
    End Function

    ''' <summary>In the application form, clicks the icon of a preference line (0 = first).</summary>
    Public Shared Function Preferencia(Of T As SWF.Form)(ficha As JMunicipiosFichaDeCandidatura, linha As Integer) As T
        ' The icon in dgtImagem opens a form whose type depends on the preference. For a line in
        ' the municipality it is JMunicipiosInserirEscolaCandidatura; for one in a group outside
        ' it, JSinalizarNaoColocado. The caller names the type it expects.
        Clica(Membro(Of SWF.DataGridView)(ficha, "dgEscolas"), Coluna(ficha, "dgtImagem"), linha)
        Return Dialogo(Of T)()
    End Function

    ''' <summary>
    ''' ToList takes a snapshot first, because disposing a form removes it from OpenForms while the
    ''' loop is running. Hiding and disposing every form means Dialogo and Caixa in the next test
    ''' cannot pick up a window or message box left open by an earlier failure.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In SWF.Application.OpenForms.Cast(Of SWF.Form).ToList()
            f.Hide()
            f.Dispose()
        Next
    End Sub

#Region "Screen"

    ''' <summary>
    ''' DeclaredOnly makes each lookup see only the members declared on one type. Membro climbs
    ''' BaseType itself, which is how it reaches private fields declared in base classes that a
    ''' single GetField call would not return.
    ''' </summary>
    Private Const Membros = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly

    ''' <summary>A control or field of a form or user control, by its name in the code.</summary>
    Public Shared Function Membro(Of T)(dono As Object, nome As String) As T
        ' Searching starts at the runtime type and climbs to Object, trying a property before a
        ' field at each level, with names matched exactly. It throws MissingMemberException when
        ' no level has the name, and CType fails if the member holds something other than T.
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

    ''' <summary>
    ''' PerformClick raises the button's Click as a press would. DoEvents then processes what the
    ''' handler queued, so a message box or dialog it opens is in OpenForms when the next helper
    ''' looks.
    ''' </summary>
    Public Shared Sub Prime(dono As Object, botao As String)
        Membro(Of SWF.Button)(dono, botao).PerformClick()
        SWF.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The column object is a field of the form or control. Its Index is its position in the grid,
    ''' which Clica and Cells take as a column number.
    ''' </summary>
    Public Shared Function Coluna(dono As Object, nome As String) As Integer
        Return Membro(Of SWF.DataGridViewColumn)(dono, nome).Index
    End Function

    ''' <summary>Raises a control's event as the user's action does (OnCellClick, OnLinkClicked).</summary>
    Public Shared Sub Dispara(controlo As Object, metodo As String, args As EventArgs)
        ' The protected On* method is found by name among non-public instance methods and invoked
        ' with the single args object. If no such method exists, GetMethod yields Nothing and the
        ' Invoke call fails.
        controlo.GetType().GetMethod(metodo, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(controlo, {args})
        SWF.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' DataGridViewCellEventArgs takes the column before the row. Only CellClick is raised; the
    ''' grid's current cell and selection stay as they were.
    ''' </summary>
    Public Shared Sub Clica(grelha As SWF.DataGridView, coluna As Integer, linha As Integer)
        Dispara(grelha, "OnCellClick", New SWF.DataGridViewCellEventArgs(coluna, linha))
    End Sub

    ''' <summary>The user picks a file in the upload dialog (what follows the choice).</summary>
    Public Shared Sub Escolhe(dialogo As Gizmox.WebGUI.Forms.OpenFileDialog, caminho As String)
        ' The dialog is never shown. Its private file list is set to one posted-file handle for
        ' the path, then the FileOk delegate stored in its private field is called directly, as
        ' the dialog does once the user confirms a file.
        Const f = BindingFlags.Instance Or BindingFlags.NonPublic
        dialogo.GetType().GetField("_Files", f).SetValue(dialogo, {New Gizmox.WebGUI.Common.Resources.HttpPostedFileHandle(caminho)})
        ' If the form attached no FileOk handler, the field holds Nothing and this Invoke fails.
        ' Unlike Prime and Dispara, no DoEvents follows, so the handler's effects must be
        ' synchronous for callers to see them.
        DirectCast(dialogo.GetType().GetField("FileOkEvent", f).GetValue(dialogo), ComponentModel.CancelEventHandler).Invoke(dialogo, New ComponentModel.CancelEventArgs())
    End Sub

    ''' <summary>
    ''' Each test's forms open one after another, so the last of type T in OpenForms is the newest.
    ''' When none is open the result is Nothing, and the caller's next Membro call on it fails.
    ''' </summary>
    Public Shared Function Dialogo(Of T As SWF.Form)() As T
        SWF.Application.DoEvents()
        Return SWF.Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    ''' <summary>
    ''' A form counts as a message box when its caption is "Aviso" or "Confirmação". The newest one
    ''' wins when several are stacked, for example a confirmation over the form that raised it.
    ''' </summary>
    Private Shared Function Caixa() As SWF.Form
        SWF.Application.DoEvents()
        Return SWF.Application.OpenForms.Cast(Of SWF.Form).LastOrDefault(Function(f) f.Text = "Aviso" OrElse f.Text = "Confirmação")
    End Function

    ''' <summary>The text of the newest message box (MyMsg) still open; "" when none.</summary>
    Public Shared Function Aviso() As String
        Dim f = Caixa()
        ' Reading the text leaves the box open. A test that expects a later message must press a
        ' button with Responde first, or Aviso would return the same box again.
        Return If(f Is Nothing, "", f.Controls.OfType(Of SWF.Label)().First().Text)
    End Function

    ''' <summary>Presses "Sim", "Não" or "OK" in the newest message box.</summary>
    Public Shared Sub Responde(botao As String)
        ' Fails when no message box is open (Caixa gives Nothing) or when the box has no button
        ' whose text is exactly botao (First throws). Dispose clears anything left open.
        Caixa().Controls.OfType(Of SWF.Button)().First(Function(b) b.Text = botao).PerformClick()
        SWF.Application.DoEvents()
    End Sub

#End Region

#Region "Data"

    ''' <summary>
    ''' Agr and OutroAgr are inserted by Prepara in municipality 1105 and ForaAgr in 1106. Agr is
    ''' also a code SharedFunctionsTests expects ListaAgrupamentos to contain.
    ''' </summary>
    Public Const Agr = 172261, OutroAgr = 170161, ForaAgr = 990001
    ''' <summary>
    ''' Escola1 and Escola2 belong to Agr, EscolaOutro to OutroAgr and EscolaFora to ForaAgr, so
    ''' preference lines can mix schools of the tab's group, a neighbouring group and one outside
    ''' the municipality.
    ''' </summary>
    Public Const Escola1 = 401001, Escola2 = 401002, EscolaOutro = 402001, EscolaFora = 403001
    ''' <summary>
    ''' Counts the applications sent since the last Prepara. It is both the id Envia answers and the
    ''' suffix of the document number and portal id. Tests assume the emptied central numbers its
    ''' applications 1, 2, ... in the same order, so NaCentral(1) is the first one sent.
    ''' </summary>
    Private Shared criadas As Integer

    Public Shared ReadOnly Property Ano As Integer
        Get
            ' Read on every access rather than cached. Per SharedFunctionsTests, the value is
            ' forcarAnoCentral when that setting is numeric, otherwise the current year.
            Return SharedFunctions.GetAnoLetivoCentral()
        End Get
    End Property

    ''' <summary>The central's settings: every curricular year open but editing of those given; postal codes of 1105 start "2750".</summary>
    Public Shared Sub Configura(ParamArray edicaoFechada As Integer())
        ' There is one period per curricular year of Listas.AnosCurricularesV2, with sending
        ' always on and editing off only for the years passed. Configura(5) closes editing of year
        ' 5 alone; Configura() with no arguments opens every year.
        Dim periodos = Listas.AnosCurricularesV2().Select(Function(a) New With {.AnoLetivo = Ano, .AnoCurricular = a.Item1, .Edicao = Not edicaoFechada.Contains(a.Item1), .Envio = True})
        ' The file in Central.Pasta is overwritten as JSON by ServiceStack. Municipality 1105's
        ' single prefix "2750" is why "2750-001" counts as inside it and "1000-001" and "0000-000"
        ' do not.
        IO.File.WriteAllText(IO.Path.Combine(Central.Pasta, "configuracao.json"),
                             New With {.Periodos = periodos.ToList(), .CodigosPostais = New Dictionary(Of Integer, String()) From {{1105, {"2750"}}}}.ToJson())
    End Sub

    ''' <summary>An empty central, and the groups and schools of municipality 1105 and one outside it.</summary>
    Public Shared Sub Prepara()
        ' The central is emptied before criadas is reset, so the next application sent gets id 1
        ' on both sides.
        Central.Limpa()
        Configura()
        criadas = 0
        ' Rows left behind by an earlier run, even a failed one, are deleted before being inserted
        ' again. The @v0, @v1, ... placeholders take Db.Exec's extra arguments in order.
        Db.Exec("delete from agrupamentos_misi where cod_agrupamento in (@v0, @v1, @v2)", Agr, OutroAgr, ForaAgr)
        Db.Exec("delete from escolas_misi where cod_escola in (@v0, @v1, @v2, @v3)", Escola1, Escola2, EscolaOutro, EscolaFora)
        Db.Exec("insert into agrupamentos_misi (cod_agrupamento, nome_agrupamento, concelho) values (@v0, 'Agrupamento do Teste', '1105'), (@v1, 'Agrupamento Vizinho', '1105'), (@v2, 'Agrupamento de Fora', '1106')", Agr, OutroAgr, ForaAgr)
        ' @v4 to @v6 are the three groups, linked to schools through agrup_id. Escola1 and Escola2
        ' share parish 110501, EscolaOutro is in 110502 and EscolaFora in 110601.
        Db.Exec("insert into escolas_misi (cod_escola, agrup_id, nome, freguesia) values (@v0, @v4, 'Escola Básica do Teste', '110501'), (@v1, @v4, 'Escola Básica da Ribeira', '110501'), (@v2, @v5, 'Escola Básica Vizinha', '110502'), (@v3, @v6, 'Escola Básica de Fora', '110601')",
                Escola1, Escola2, EscolaOutro, EscolaFora, Agr, OutroAgr, ForaAgr)
    End Sub

    ''' <summary>
    ''' The defaults of curricular year 5 and course 521 are what Tab1(5) lists. Tests pass 9 with
    ''' 276, or 14 with 278, for the other screens. DisciplinasDesejadas starts as an empty list
    ''' rather than Nothing.
    ''' </summary>
    Public Shared Function Linha(ordem As Integer, escola As Integer, agrupamento As Integer, Optional anoCurricular As Integer = 5, Optional curso As Integer = 521) As CandidaturaLinha
        Return New CandidaturaLinha With {.OrdemPreferencia = ordem, .CodigoEscola = escola, .CodigoAgrupamento = agrupamento, .AnoCurricular = anoCurricular, .CodigoCurso = curso,
            .CodigoMunicipio = 1105, .AnoLetivo = Ano, .DisciplinasDesejadas = New List(Of String)}
    End Function

    ''' <summary>A portal application ("P" + id; last year in Escola1) sent to the central as the import does; answers its id there.</summary>
    Public Shared Function Envia(nome As String, preencher As Action(Of CandidaturaCab), ParamArray linhas As CandidaturaLinha()) As Integer
        ' Incremented before use, so the first call in a test builds "CC 1000001" with portal id
        ' "P1" and answers 1; the third gets "CC 1000003", "P3" and 3. The guardian is "Rosa" plus
        ' the pupil's last word, so "Ana Validada" gives "Rosa Validada". Home codes fall in 2750,
        ' inside 1105, and the work code 1000-001 outside it.
        criadas += 1
        Dim c As New CandidaturaCab With {.NomeAluno = nome, .NumeroDeIdentificacao = "CC " & (1000000 + criadas), .AnoLetivo = Ano, .CodigoMunicipio = 1105,
            .IdMatriculaDoPortal = "P" & criadas, .ImportadaDoPortal = True, .DataNascimento = #2019-03-10#, .NomeEncEduc = "Rosa " & nome.Split(" "c).Last(),
            .ParentescoEncEduc = 2, .CodigoAgrupamentoAnoAnterior = Agr, .CodigoEscolaAnoAnterior = Escola1, .CodigoPostalAluno = "2750-001",
            .CodigoPostalResidenciaEncEduc = "2750-001", .CodigoPostalTrabalhoEncEduc = "1000-001", .LinhasCandidatura = linhas.ToList()}
        ' Runs after every default is set, so it may overwrite any of them, including fields of
        ' the lines already attached. Nothing skips it.
        preencher?.Invoke(c)
        ' The application goes through the same service call and route the import uses. If the
        ' reply lacks "sucesso" the test stops here, with criadas already incremented.
        Assert.Contains("sucesso", CentralCandidaturasService.EnviaCandidaturas(1105, Ano, Agr, c, "/api/candidaturas/NovaCandidatura").Mensagem)
        Return criadas
    End Function

    Public Shared Function NaCentral(id As Integer) As CandidaturaCab
        ' A new controller each time reads what the central holds now, not the object Envia built.
        ' Tests can therefore check what a screen actually saved.
        Return New CandidaturasController().getCandidaturaByID(id)
    End Function

    ''' <summary>A pupil enrolled last school year in a year whose designation is its number.</summary>
    Public Shared Sub Inscrito(processo As Integer, nome As String, nivel As Integer)
        ' Removing any pupil with this process number first lets the helper run again on the same
        ' database without duplicates.
        Db.Exec("delete from i_identaluno where numeroprocesso = @v0", processo)
        ' The level's designation row is created with its number's text as both name and
        ' designation. PostgreSQL's on conflict do nothing keeps an existing row.
        Db.Exec("insert into d_nomeanoescolar values (@v0, @v1, @v1) on conflict do nothing", nivel, nivel.ToString())
        ' The enrolment is in Ano - 1, the year before the central's, which is the year the
        ' sibling search lists. A new guardian row named 'EE' is inserted for it, and its key is
        ' passed as the guardian.
        Matricula(Escolaridade.Aluno(nome, processo), Ano - 1, nivel, ee:=Insert("insert into d_encarregadoeducacao (nome) values ('EE')"))
    End Sub

    ''' <summary>A 10.º ano pupil of the group's school (MISI Escola1) in school year 2025 (the program's), in a course, with guardian.</summary>
    Public Shared Sub AlunoSecundario(processo As Integer, curso As Integer)
        ' The group's school is found by its MISI code as text. FirstOrDefault gives 0 when it has
        ' no row, and one is then created.
        Db.Exec("delete from i_identaluno where numeroprocesso = @v0", processo)
        Dim escola = Db.Exec("select pk_escolaagrupamento from i_escolasagrupamento where codigoescolamisi = @v0", CStr(Escola1)).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).FirstOrDefault()
        If escola = 0 Then escola = Insert("insert into i_escolasagrupamento (codigoescolamisi, nomeescola) values (@v0, 'EB Teste')", CStr(Escola1))
        Dim cp = Insert("insert into t_codigos_postais (codigo, cp3, localidade) values ('2750', '001', 'Cascais')")
        Dim pk = Escolaridade.Aluno("Wilson Muda", processo, codigoPostal:=cp)
        ' The tax number is "299" followed by the process, so 990501 gives "299990501". This is
        ' the identification number the change-of-course screen shows and sends.
        Db.Exec("update i_identaluno set nfiscal = @v0 where pk_identaluno = @v1", "299" & processo, pk)
        Dim ee = Insert("insert into d_encarregadoeducacao (nome, nif, residencia, fk_codigopostal) values ('Zita Muda', '188000001', 'Rua A', @v0)", cp)
        ' Enrolled in 2025, the year the inovar menu is populated with, at level 14. Level 14 is
        ' the one the screens treat as the 10.º ano.
        Matricula(pk, 2025, 14, escola, curso, ee:=ee)
    End Sub

#End Region
End Class

''' <summary>
''' xUnit builds a new instance for each test, so Prepara runs before every test and Dispose after
''' it.
''' </summary>
Public Class Tab1Tests
    Implements IDisposable

    Public Sub New()
        ' Every test starts with an empty central, all editing open, criadas at zero and freshly
        ' inserted groups and schools.
        Prepara()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Reopens editing for every year. AreasInfluencia_ReclamacaoERecusasDaCentral closes year
        ' 5 with Configura(5), and later tests need it open.
        Configura()
    End Sub

    <Fact>
    Public Sub FiltrosCoresEContagem()
        ' Six applications are sent with ids 1 to 6. Only the first five are for curricular year
        ' 5.
        Envia("Ana Validada", Nothing, Linha(1, Escola1, Agr))
        Envia("Bruno Excluido", Sub(c) c.ExcluidaDaSeriacao = True, Linha(1, Escola1, Agr), Linha(2, EscolaOutro, OutroAgr))
        Envia("Carla Manual", Sub(c)
                                        c.CandidaturaManual = True
                                        c.IdMatriculaDoPortal = Nothing
                                    End Sub, Linha(1, EscolaOutro, OutroAgr), Linha(2, Escola2, Agr))
        Envia("Duarte Nee", Sub(c) c.NEEDeclarado = True, Linha(1, Escola2, Agr), Linha(2, EscolaOutro, OutroAgr))
        Envia("Eva Irmaos", Sub(c) c.LinhasCandidatura(0).TemIrmaosNaEscola = True, Linha(1, Escola1, Agr), Linha(2, Escola2, Agr))
        ' This one is for year 9, course 276, so the year-5 tab leaves it out and the count reads
        ' 5.
        Envia("Fora do ano", Nothing, Linha(1, Escola1, Agr, 9, 276))
        ' Id 1 is "Ana Validada", marked verified at the central before the tab opens, which gives
        ' her row its MediumAquamarine colour.
        Assert.True(New CandidaturasController().MarcaCandidatura(1, True))
        Using t As New Tab1(5)
            Dim contagem = Membro(Of SWF.Label)(t.Ctl, "Label6")
            Assert.Equal({"Ana Validada", "Bruno Excluido", "Carla Manual", "Duarte Nee", "Eva Irmaos"}, t.Nomes())
            Assert.Equal("N.º de candidatos: 5", contagem.Text)
            Assert.Equal({Color.MediumAquamarine, Color.LightPink, Color.Yellow}, {"Ana Validada", "Bruno Excluido", "Carla Manual"}.Select(Function(n) t.Fila(n).DefaultCellStyle.BackColor))
            ' The edit icon sits in the edit column; the group's first preference shows with its order.
            Assert.IsAssignableFrom(Of Image)(t.Fila("Eva Irmaos").Cells(Coluna(t.Ctl, "dgtEditar")).Value)
            ' Carla's order-1 preference is in OutroAgr, so this cell names her order-2 line, the
            ' first in Agr, with "Escola Básica" shown as "EB".
            Assert.Equal("2ª Opção - EB da Ribeira", t.Fila("Carla Manual").Cells(4).Value)
            ' Not verified, NEE, siblings, a single preference.
            Dim esperado = {({"Bruno Excluido", "Carla Manual", "Duarte Nee", "Eva Irmaos"}), ({"Duarte Nee"}), ({"Eva Irmaos"}), ({"Ana Validada"})}
            ' Filter values 1 to 4 select esperado(f - 1). The count label must follow each
            ' filter, for example 4 for the not-verified list, which excludes only Ana.
            For f = 1 To 4
                Membro(Of SWF.ComboBox)(t.Ctl, "cmbFiltros").SelectedValue = f
                Assert.Equal(esperado(f - 1), t.Nomes())
                Assert.Equal("N.º de candidatos: " & esperado(f - 1).Length, contagem.Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ExcelComAsLinhasVisiveis()
        Envia("Ana Nee", Sub(c) c.NEEDeclarado = True, Linha(1, Escola1, Agr))
        Envia("Bruno Sem", Nothing, Linha(1, Escola1, Agr))
        Using t As New Tab1(5)
            ' Filter 2 keeps only NEE applications, so the export is expected to hold Ana's row
            ' and not Bruno's.
            Membro(Of SWF.ComboBox)(t.Ctl, "cmbFiltros").SelectedValue = 2
            Prime(t.Ctl, "btExcel")
            ' The full path is resolved against the current directory. The message box is expected
            ' to name that path.
            Dim ficheiro = IO.Path.GetFullPath("downloads/Candidaturas.xlsx")
            Assert.Contains(ficheiro, Aviso())
            Dim folha = ManageExcel.ExportFirstSheetToDataTable(ficheiro)
            ' The sheet's "ID portal" column holds the portal id Envia set, so Ana, sent first,
            ' reads "P1".
            Assert.Equal({"P1 Ana Nee"}, folha.Rows.Cast(Of DataRow).Select(Function(r) r("ID portal") & " " & r("Nome")))
        End Using
    End Sub

    <Fact>
    Public Sub AbrirEditarGravar()
        Envia("Gil Guardar", Nothing, Linha(1, Escola1, Agr))
        Using t As New Tab1(5)
            Dim f = t.Ficha("Gil Guardar")
            Assert.Equal("Gil Guardar", Membro(Of SWF.TextBox)(f, "txtNomeAluno").Text)
            ' Last year's group without its school is refused.
            Membro(Of SWF.ComboBox)(f, "cmbAgrupamento").SelectedValue = OutroAgr
            Prime(f, "btnGuardar")
            Assert.Equal("Tem de escolher a escola de frequência do ano anterior", Aviso())
            Responde("OK")
            Membro(Of SWF.ComboBox)(f, "cmbEscola").SelectedValue = EscolaOutro
            Membro(Of SWF.CheckBox)(f, "ckbRepetente").Checked = True
            ' Changes are made only on the form; nothing reaches the central until btnGuardar,
            ' which the close below then warns about.
            Membro(Of SWF.ComboBox)(f, "cmbAbonoFam").SelectedValue = 2
            ' Closing with changes not saved asks; "Não" keeps the form.
            f.Close()
            Assert.StartsWith("Os dados não foram guardados.", Aviso())
            Responde("Não")
            Assert.True(f.Visible)
            Prime(f, "btnGuardar")
            Assert.Equal("Candidatura atualizada com sucesso.", Aviso())
            Dim c = NaCentral(1)
            ' CInt(True) is -1 in Visual Basic, so negating it lets Repetente be compared as 1 in
            ' the same integer array.
            Assert.Equal({EscolaOutro, OutroAgr, 2, 1}, {c.CodigoEscolaAnoAnterior, c.CodigoAgrupamentoAnoAnterior, c.EscalaoAbonoFamilia, -CInt(c.Repetente)})
            ' After a successful save, closing raises no question and the form is hidden.
            f.Close()
            Assert.False(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub MarcarVerificada()
        Envia("Ana Validada", Nothing, Linha(1, Escola1, Agr))
        Envia("Hugo Verificar", Nothing, Linha(1, EscolaOutro, OutroAgr), Linha(2, Escola1, Agr))
        Assert.True(New CandidaturasController().MarcaCandidatura(1, True))
        Using t As New Tab1(5)
            ' Ticking the box saves without btnGuardar. Only the line in Agr, the tab's group, is
            ' marked verified; the first preference, in OutroAgr, is not.
            Membro(Of SWF.CheckBox)(t.Ficha("Hugo Verificar"), "ckbValidada").Checked = True
            Assert.Equal({False, True}, NaCentral(2).LinhasCandidatura.Select(Function(l) l.Validada))
            Assert.Equal(Color.MediumAquamarine, t.Fila("Hugo Verificar").DefaultCellStyle.BackColor)
            ' The edited row is found by a school of its preferences.
            t.Ctl.FiltraOferta("Escola Básica do Teste", "")
            Assert.Equal({"Ana Validada", "Hugo Verificar"}, t.Nomes())
            t.Ctl.FiltraOferta("", "")
            ' Opening an application leaves the other rows' data as loaded.
            Membro(Of SWF.ComboBox)(t.Ctl, "cmbFiltros").SelectedValue = 1
            ' Switching to filter 1 and back to 0 reloads the rows. Ana's colour afterwards shows
            ' her loaded data is intact.
            Membro(Of SWF.ComboBox)(t.Ctl, "cmbFiltros").SelectedValue = 0
            Assert.Equal(Color.MediumAquamarine, t.Fila("Ana Validada").DefaultCellStyle.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub ExcluirComJustificacao()
        Envia("Ines Excluir", Nothing, Linha(1, Escola1, Agr))
        Using t As New Tab1(5)
            Dim f = t.Ficha("Ines Excluir")
            Membro(Of SWF.CheckBox)(f, "ckbExcluirDaSeriacao").Checked = True
            Prime(f, "btnGuardar")
            Assert.StartsWith("Tem de selecionar uma justificação para excluir a candidatura.", Aviso())
            Responde("OK")
            ' Index 2 of the motives is the one the central stores as "Candidatura criada por
            ' engano".
            Membro(Of SWF.ComboBox)(f, "cmbMotivoDaExclusao").SelectedIndex = 2
            Prime(f, "btnGuardar")
            Assert.Equal("Candidatura atualizada com sucesso.", Aviso())
            Assert.True(NaCentral(1).ExcluidaDaSeriacao)
            Assert.Equal("Candidatura criada por engano", NaCentral(1).JustificacaoDaExclusao)
            Assert.Equal(Color.LightPink, t.Fila("Ines Excluir").DefaultCellStyle.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub ReduzTurmaComComprovativo()
        Envia("Joao Rtp", Nothing, Linha(1, Escola1, Agr))
        ' The proof is a plain text file in the temp folder. Its content is compared after
        ' downloading it back from the central.
        Dim prova = IO.Path.Combine(IO.Path.GetTempPath(), "relatorio.pdf")
        IO.File.WriteAllText(prova, "relatorio tecnico-pedagogico")
        Using t As New Tab1(5)
            Dim f = t.Ficha("Joao Rtp")
            ' Choosing a file in the first upload dialog is enough to tick CKBReduzTurma; no click
            ' on the box is made.
            Escolhe(Membro(Of Gizmox.WebGUI.Forms.OpenFileDialog)(f, "OpenFileDialog1"), prova)
            Assert.True(Membro(Of SWF.CheckBox)(f, "CKBReduzTurma").Checked)
            Prime(f, "btnGuardar")
            Assert.True(NaCentral(1).NeeReduzTurma)
            f.Close()
            ' Opened again, "Consultar RTP" brings the proof from the central.
            f = t.Ficha("Joao Rtp")
            Dim link = Membro(Of SWF.LinkLabel)(f, "lblRTP")
            ' The earlier copy is deleted, so the read below sees what this click downloaded.
            ' File.Delete does nothing when the file is absent.
            IO.File.Delete("downloads/relatorio.pdf")
            Dispara(link, "OnLinkClicked", New SWF.LinkLabelLinkClickedEventArgs(link.Links(0)))
            Assert.Equal("relatorio tecnico-pedagogico", IO.File.ReadAllText("downloads/relatorio.pdf"))
            ' Unticked and saved, the proof goes.
            Membro(Of SWF.CheckBox)(f, "CKBReduzTurma").Checked = False
            Prime(f, "btnGuardar")
            Assert.False(NaCentral(1).NeeReduzTurma)
            ' Item1 of GetFile is the stored file's name, "" once no proof is held for application
            ' 1.
            Assert.Equal("", CentralCandidaturasService.GetFile("/api/candidaturas/GetRTP/1").Item1)
            ' The proof of a CEI alone is kept too.
            Escolhe(Membro(Of Gizmox.WebGUI.Forms.OpenFileDialog)(f, "OpenFileDialog3"), prova)
            Prime(f, "btnGuardar")
            Assert.True(NaCentral(1).NeeCei)
            Assert.Equal("relatorio.pdf", CentralCandidaturasService.GetFile("/api/candidaturas/GetRTP/1").Item1)
        End Using
    End Sub

    <Fact>
    Public Sub AreasDeInfluencia()
        Envia("Luis Areas", Sub(c) c.ParentescoEncEduc = 3, Linha(1, Escola1, Agr), Linha(2, Escola2, Agr), Linha(3, EscolaOutro, OutroAgr))
        Using t As New Tab1(5)
            Prime(t.Ficha("Luis Areas"), "btnAreaInfluencia")
            ' The guardian is not a parent: the legal warning comes first.
            Dim conf = Dialogo(Of JConfirmacaoAreas)()
            Assert.StartsWith("O encarregado de educação indicado não é o pai nem a mãe", Membro(Of SWF.Label)(conf, "Label1").Text)
            Prime(conf, "btConfirmar")
            Dim a = Dialogo(Of JEditarAreasInfluencia)()
            Dim dg = Membro(Of SWF.DataGridView)(a, "dg")
            Dim ree = Coluna(a, "colREE"), eee = Coluna(a, "colEEE")
            ' Before the 10.º ano the pupil's own address does not count.
            Assert.True(Membro(Of SWF.DataGridViewColumn)(a, "colRA").ReadOnly)
            ' Gives one string per row for the column, so {"Sim", "", ""} means only the first
            ' preference is marked.
            Dim estado = Function(col As Integer) dg.Rows.Cast(Of SWF.DataGridViewRow).Select(Function(r) CStr(r.Cells(col).Value)).ToArray()
            Clica(dg, ree, 0)
            Assert.Equal({"Sim", "", ""}, estado(ree))
            ' Another school of the group takes the mark over.
            Clica(dg, ree, 1)
            Assert.Equal({"", "Sim", ""}, estado(ree))
            ' A workplace outside the municipality is marked once confirmed.
            Clica(dg, eee, 0)
            ' The guardian's work code 1000-001 from Envia lies outside 1105's prefix 2750, so
            ' marking asks for confirmation.
            Assert.StartsWith("O código postal '1000-001' não foi detetado", Aviso())
            Responde("Sim")
            Assert.Equal({"Sim", "", ""}, estado(eee))
            Clica(dg, eee, 0)
            Assert.Equal("Deseja remover a área de influência?", Aviso())
            Responde("Sim")
            Assert.Equal({"", "", ""}, estado(eee))
            ' The other group's row cannot be changed.
            Clica(dg, ree, 2)
            Assert.Equal({0, 1, 0}, NaCentral(1).LinhasCandidatura.Select(Function(l) l.SitInfluenciaMoradaResidenciaEncEduc))
        End Using
    End Sub

    <Fact>
    Public Sub EditarUmaPreferencia()
        ' A manual application not from the portal, with a second preference outside the
        ' municipality.
        Envia("Nuno Linha", Sub(c)
                                      c.CandidaturaManual = True
                                      c.ImportadaDoPortal = False
                                      c.IdMatriculaDoPortal = Nothing
                                  End Sub, Linha(1, Escola1, Agr), Linha(2, EscolaFora, ForaAgr))
        Using t As New Tab1(5)
            Dim f = t.Ficha("Nuno Linha")
            Dim w = Preferencia(Of JMunicipiosInserirEscolaCandidatura)(f, 0)
            Dim escola = Membro(Of SWF.ComboBox)(w, "cmbEscola")
            Assert.Equal(Escola1, escola.SelectedValue)
            ' Index 0 counts as no school chosen, which btnEnviar refuses.
            escola.SelectedIndex = 0
            Prime(w, "btnEnviar")
            Assert.Equal(vbCrLf & "Tem que selecionar uma escola", Aviso())
            Responde("OK")
            escola.SelectedValue = Escola2
            Membro(Of SWF.CheckBox)(w, "ckbELI").Checked = True
            Membro(Of SWF.CheckBox)(w, "ckbIPSS").Checked = True
            Membro(Of SWF.TextBox)(w, "txtNomeIrmao").Text = "Olga Linha"
            ' The year-3 box is stored in AnosFreqIrmaos as "3,", with the trailing comma.
            Membro(Of SWF.CheckBox)(w, "ckb3").Checked = True
            Prime(w, "btnEnviar")
            ' The result appears in a progress window's text, prefixed with the pupil's
            ' identification number "CC 1000001".
            Assert.Contains("CC 1000001 - Linha da candidatura atualizada com sucesso.", Membro(Of SWF.TextBox)(Dialogo(Of EnsinoBasico.JErrosProgressBar)(), "txtErro").Text)
            Dim l = NaCentral(1).LinhasCandidatura(0)
            Assert.Equal({Escola2, Agr}, {l.CodigoEscola, l.CodigoAgrupamento})
            Assert.True(l.IntegraUnidadeELI AndAlso l.FrequentouIpssDaArea AndAlso l.TemIrmaosNaEscola)
            Assert.Equal({"Olga Linha", "3,"}, {l.NomesIrmaos, l.AnosFreqIrmaos})
            ' The open form shows the new school, and the line is saved again from it.
            Assert.Equal("EB da Ribeira", Membro(Of SWF.DataGridView)(f, "dgEscolas").Rows(0).Cells(1).Value)
            ' Sending the line again unchanged from a reopened preference must also succeed.
            Prime(Preferencia(Of JMunicipiosInserirEscolaCandidatura)(f, 0), "btnEnviar")
            Assert.Contains("CC 1000001 - Linha da candidatura atualizada com sucesso.", Membro(Of SWF.TextBox)(Dialogo(Of EnsinoBasico.JErrosProgressBar)(), "txtErro").Text)
        End Using
    End Sub

    <Fact>
    Public Sub PreSelecaoArtistico()
        ' Both preferences are in Agr for year 9, course 276, so pre-selection applies to a line
        ' that has another of the same group.
        Envia("Paula Artes", Nothing, Linha(1, Escola1, Agr, 9, 276), Linha(2, Escola2, Agr, 9, 276))
        Using t As New Tab1(9)
            Dim f = t.Ficha("Paula Artes")
            Dim marca = Sub(w As JMunicipiosInserirEscolaCandidatura, v As Boolean)
                            Dim ps = Membro(Of SWF.CheckBox)(w, "ckbPreSelecionado")
                            ' The checkbox takes focus before its value changes, as it would when
                            ' a user clicks it, and the form's reaction is checked in that state.
                            ps.Focus()
                            ps.Checked = v
                        End Sub
            ' Not on a preference below another one.
            marca(Preferencia(Of JMunicipiosInserirEscolaCandidatura)(f, 1), True)
            Assert.StartsWith("Não é possível marcar esta opção", Aviso())
            Responde("OK")
            Dim w1 = Preferencia(Of JMunicipiosInserirEscolaCandidatura)(f, 0)
            marca(w1, True)
            Assert.Equal("Pré-seleção da linha de candidatura feita com sucesso.", Aviso())
            Responde("OK")
            Assert.True(NaCentral(1).LinhasCandidatura(0).ColocadaPorForcaMaior)
            ' The other preference of the group stays in the form.
            Assert.Equal(2, Membro(Of SWF.DataGridView)(f, "dgEscolas").Rows.Count)
            marca(w1, False)
            Assert.Equal("Deseja remover a pré-seleção?", Aviso())
            Responde("Sim")
            Assert.Equal("Remoção da pré-seleção da linha de candidatura feita com sucesso.", Aviso())
            Assert.False(NaCentral(1).LinhasCandidatura(0).ColocadaPorForcaMaior)
        End Using
    End Sub

    <Fact>
    Public Sub PesquisaDeIrmaos()
        ' Three pupils are enrolled in the year before the central's, at levels 5, 7 and 3.
        Inscrito(990201, "Pedro Sousa Lima", 5)
        Inscrito(990202, "Rita Lima", 7)
        Inscrito(990203, "Zeca Alves", 3)
        Envia("Marta Sousa Lima", Nothing, Linha(1, Escola1, Agr))
        Using t As New Tab1(5)
            Dim w = Preferencia(Of JMunicipiosInserirEscolaCandidatura)(t.Ficha("Marta Sousa Lima"), 0)
            Prime(w, "btPesquisa")
            Dim p = Dialogo(Of JPesquisaIrmaos)()
            Assert.StartsWith("São listados os alunos matriculados no ano letivo anterior", Membro(Of SWF.Label)(p, "Label19").Text)
            Dim dg = Membro(Of SWF.DataGridView)(p, "DG")
            Dim nomes = Function() dg.Rows.Cast(Of SWF.DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)).ToList()
            ' Only the two sharing the applicant's surnames are listed at first; Zeca Alves is
            ' not. Sorting the names lets the check ignore the grid's order.
            Assert.Equal({"Pedro Sousa Lima", "Rita Lima"}, nomes().OrderBy(Function(x) x))
            ' No pupil has process 990299, so adding it is refused.
            Membro(Of SWF.TextBox)(p, "txtProcesso").Text = "990299"
            Prime(p, "btAdd")
            Assert.Equal("Processo inválido.", Aviso())
            Responde("OK")
            Membro(Of SWF.TextBox)(p, "txtProcesso").Text = "990203"
            Prime(p, "btAdd")
            ' Pedro's row is found by name, since the grid's order was not fixed above.
            dg.Rows(nomes().IndexOf("Pedro Sousa Lima")).Cells(0).Value = True
            Prime(p, "btnAreaInfluencia")
            ' The pupil added by number comes before the ticked one, and the year boxes 3 and 5
            ' follow their levels.
            Assert.Equal("Zeca Alves; Pedro Sousa Lima", Membro(Of SWF.TextBox)(w, "txtNomeIrmao").Text)
            Assert.True(Membro(Of SWF.CheckBox)(w, "ckb3").Checked AndAlso Membro(Of SWF.CheckBox)(w, "ckb5").Checked)
            Prime(w, "btnEnviar")
            ' The central keeps the process numbers in the same order as the names.
            Assert.Equal({990203, 990201}, NaCentral(1).LinhasCandidatura(0).ProcessosDosIrmaos)
        End Using
    End Sub

    <Fact>
    Public Sub NaoColocadoForaDoMunicipio()
        ' Preference 0 is in ForaAgr, outside municipality 1105, so its icon opens the not-placed
        ' form instead of the line editor.
        Envia("Rui Fora", Nothing, Linha(1, EscolaFora, ForaAgr), Linha(2, Escola1, Agr))
        Using t As New Tab1(5)
            Dim w = Preferencia(Of JSinalizarNaoColocado)(t.Ficha("Rui Fora"), 0)
            Membro(Of SWF.CheckBox)(w, "ckbNaoColocado").Checked = True
            ' Not recorded by the central, the form stays open.
            Central.Inacessivel(Sub() Prime(w, "btnGuardar"))
            Assert.Equal("Não foi possível comunicar com a central do município", Aviso())
            Responde("OK")
            Assert.True(w.Visible)
            Prime(w, "btnGuardar")
            Assert.True(NaCentral(1).LinhasCandidatura(0).ConfirmadoComoNaoColocado)
            Assert.False(w.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AdiarIngresso()
        Envia("Sara Adiar", Nothing, Linha(1, Escola1, Agr), Linha(2, Escola2, Agr))
        Using t As New Tab1(5)
            Dim f = t.Ficha("Sara Adiar")
            Prime(f, "btnAdiarIngresso")
            ' Year 5 lines are the 1.º ano ones the warning speaks of.
            Assert.StartsWith("Ao adiar o ingresso serão invalidadas as linhas ao 1.º ano", Aviso())
            Responde("Sim")
            Assert.False(f.Visible)
            Dim c = NaCentral(1)
            Assert.Equal("Adiamento de ingresso aceite.", c.JustificacaoDaExclusao)
            ' Both year 5 lines are invalidated, and a year 1 line is added at Escola1, the school
            ' Envia sets as last year's.
            Assert.Equal({True, True}, c.LinhasCandidatura.Where(Function(l) l.AnoCurricular = 5).Select(Function(l) l.InvalidadaPorForcaMaior))
            Assert.Equal(Escola1, c.LinhasCandidatura.Single(Function(l) l.AnoCurricular = 1).CodigoEscola)
            ' Opened again: the deferral notice instead of the exclusion.
            f = t.Ficha("Sara Adiar")
            Assert.True(Membro(Of SWF.Label)(f, "lblAvisoAdiamento").Visible)
            Assert.False(Membro(Of SWF.CheckBox)(f, "ckbExcluirDaSeriacao").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub OpcaoCondicionalParaOJI()
        ' A birth date of 10 November, six years before the central's year, falls in the range the
        ' rule test below shows the button for.
        Envia("Tiago Condicional", Sub(c) c.DataNascimento = New Date(Ano - 6, 11, 10), Linha(1, Escola2, Agr))
        Using t As New Tab1(5)
            Dim f = t.Ficha("Tiago Condicional")
            Dim bt = Membro(Of SWF.Button)(f, "btCondicional")
            Assert.True(bt.Visible)
            Prime(f, "btCondicional")
            Dim l = NaCentral(1).LinhasCandidatura.Single(Function(x) x.AnoCurricular = 1)
            ' The conditional year 1 line goes to Escola1, last year's school, as order 2 after
            ' the applicant's Escola2 line. The form's grid lists them in that order.
            Assert.Equal({Escola1, 2}, {l.CodigoEscola, l.OrdemPreferencia})
            Assert.Equal({"EB da Ribeira", "EB do Teste"}, Membro(Of SWF.DataGridView)(f, "dgEscolas").Rows.Cast(Of SWF.DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)))
            Assert.False(bt.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub OpcaoParaOCursoQueFrequenta()
        Db.Exec("delete from i_identaluno where numeroprocesso = 990301")
        ' Enrolled last year at level 14 in local course 636, the course the button offers again.
        Matricula(Escolaridade.Aluno("Ulisses Repete", 990301), Ano - 1, 14, curso:=636)
        Envia("Ulisses Repete", Sub(c)
                                          c.Repetente = True
                                          c.Processo = 990301
                                      End Sub, Linha(1, Escola1, Agr, 14, 278))
        Using t As New Tab1(14)
            Dim f = t.Ficha("Ulisses Repete")
            Dim bt = Membro(Of SWF.Button)(f, "btCondicionalSecundario")
            Assert.True(bt.Visible)
            ' It lies over the options grid, where the user clicks it.
            Assert.Same(bt, bt.Parent.GetChildAtPoint(New Point(bt.Left + 5, bt.Top + 5), SWF.GetChildAtPointSkip.Invisible))
            Prime(f, "btCondicionalSecundario")
            ' The local course 636 is the lines' 279.
            Assert.Equal({278, 279}, NaCentral(1).LinhasCandidatura.Select(Function(l) l.CodigoCurso))
            Assert.EndsWith("/ Ciências Socioeconómicas", CStr(Membro(Of SWF.DataGridView)(f, "dgEscolas").Rows(1).Cells(2).Value))
            Assert.False(bt.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub IrmaosDeVariasCandidaturas()
        Inscrito(990401, "Bruno Costa Reis", 7)
        Envia("Vera Costa Reis", Sub(c) c.LinhasCandidatura(0).TemIrmaosNaEscola = True, Linha(1, Escola1, Agr))
        Envia("Xavier Lopes", Sub(c) c.LinhasCandidatura(0).TemIrmaosNaEscola = True, Linha(1, Escola2, Agr))
        Envia("Yara Sem", Nothing, Linha(1, Escola1, Agr))
        Using t As New Tab1(5)
            Membro(Of SWF.ComboBox)(t.Ctl, "cmbFiltros").SelectedValue = 3
            Dim j = t.Abre(Of JIrmaosGeral)("Vera Costa Reis")
            Assert.Equal("1/2 - Escola Básica do Teste", Membro(Of SWF.Label)(j, "lblCandAtual").Text)
            Dim dg = Membro(Of SWF.DataGridView)(j, "DG")
            Assert.Equal("Bruno Costa Reis", dg.Rows.Cast(Of SWF.DataGridViewRow).Single().Cells(2).Value)
            dg.Rows(0).Cells(0).Value = True
            Prime(j, "btnAreaInfluencia")
            Assert.Equal("2/2 - Escola Básica da Ribeira", Membro(Of SWF.Label)(j, "lblCandAtual").Text)
            Assert.Equal("Xavier Lopes", Membro(Of SWF.TextBox)(j, "txtAluno").Text)
            Dim l = NaCentral(1).LinhasCandidatura.Single()
            Assert.Equal({"Bruno Costa Reis", "7,"}, {l.NomesIrmaos, l.AnosFreqIrmaos})
            Assert.Equal({990401}, l.ProcessosDosIrmaos)
        End Using
    End Sub

    <Fact>
    Public Sub CandidaturaMudancaDeCurso()
        AlunoSecundario(990501, 278)
        Using t As New Tab1(14, inovar:=True)
            ' Each call opens the change-of-course dialog, finds pupil 990501, and picks course
            ' 279 at Escola1. The dialog is returned for the caller to check or send.
            Dim abre = Function()
                           Prime(t.Ctl, "btnNovasCandidaturas")
                           Dim j = Dialogo(Of JCandidaturasMudancaCurso)()
                           Membro(Of SWF.TextBox)(j, "txtProcesso").Text = "990501"
                           Prime(j, "btnProcurar")
                           Membro(Of SWF.ComboBox)(j, "cmbcurso").SelectedValue = 279
                           Membro(Of SWF.ComboBox)(j, "cmbEscolas").SelectedValue = Escola1
                           Return j
                       End Function
            Assert.True(Membro(Of SWF.Button)(t.Ctl, "btnNovasCandidaturas").Visible)
            Dim f = abre()
            Assert.Equal({"Wilson Muda", "299990501"}, {Membro(Of SWF.TextBox)(f, "txtNome").Text, Membro(Of SWF.TextBox)(f, "txtNrID").Text})
            ' The course attended is not offered.
            Assert.DoesNotContain(Membro(Of SWF.ComboBox)(f, "cmbcurso").Items.Cast(Of Tuple(Of Integer, String)), Function(x) x.Item1 = 278)
            Dim dg = Membro(Of SWF.DataGridView)(f, "dg")
            dg.Rows(0).Cells(Coluna(f, "colSel")).Value = True
            ' The ticked row's column 0 holds the discipline's text, which the central must store
            ' as the only desired discipline.
            Dim disciplina = CStr(dg.Rows(0).Cells(0).Value)
            Prime(f, "btnGuardar")
            Assert.StartsWith("Candidaturas enviadas com sucesso : 1", Membro(Of SWF.TextBox)(Dialogo(Of EnsinoBasico.JErrosProgressBar)(), "txtErro").Text)
            Dim c = NaCentral(1)
            ' The identification number sent is the pupil's tax number set by AlunoSecundario, not
            ' a document number.
            Assert.Equal({"299990501", "Wilson Muda"}, {c.NumeroDeIdentificacao, c.NomeAluno})
            Dim l = c.LinhasCandidatura.Single()
            Assert.Equal({14, 279, Escola1, Agr}, {l.AnoCurricular, l.CodigoCurso, l.CodigoEscola, l.CodigoAgrupamento})
            Assert.Equal({disciplina}, l.DisciplinasDesejadas)
            ' A pupil whose application listed in the tab has the same number is refused.
            Envia("Wilson Portal", Sub(x) x.NumeroDeIdentificacao = "299990501", Linha(1, Escola1, Agr, 14, 280))
            Dim ano = Membro(Of SWF.ComboBox)(t.Menu, "cmbAno")
            ' Choosing 0 and then 14 reloads the tab, so the new application is in the list the
            ' duplicate check consults.
            ano.SelectedValue = 0
            ano.SelectedValue = 14
            Prime(abre(), "btnGuardar")
            Assert.Equal("Já existe uma candidatura com este número de identificação", Aviso())
        End Using
    End Sub

    ' ---- The rules underneath ----

    <Fact>
    Public Sub AreasInfluencia_ReclamacaoERecusasDaCentral()
        ' The second preference is created already holding the pupil's home area, at value 1.
        Dim outra = Linha(2, EscolaOutro, OutroAgr)
        outra.SitInfluenciaMoradaAluno = 1
        Envia("Alice Regras", Nothing, Linha(1, Escola1, Agr), outra)
        ' c is read once. The controller updates this object as well as the central, which the
        ' check of both values after the claim relies on.
        Dim ctl As New CandidaturasController, c = NaCentral(1)
        Dim sit = Function() NaCentral(1).LinhasCandidatura(0).SitInfluenciaMoradaAluno
        ' Nobody holds the guardian's home area: nothing to claim.
        Assert.False(ctl.ReclamaAreaInfluenciaResidenciaEE(Escola1, 5, c))
        ' Another group's preference holds the pupil's home area: marking is refused, claiming is not (once).
        Assert.False(ctl.SetAreaInfluenciaResidenciaAluno(Escola1, 5, c))
        Assert.Equal(0, c.LinhasCandidatura(0).SitInfluenciaMoradaAluno)
        Assert.True(ctl.ReclamaAreaInfluenciaResidenciaAluno(Escola1, 5, c))
        ' A claim sets the value to 2, both in c and at the central.
        Assert.Equal({2, 2}, {c.LinhasCandidatura(0).SitInfluenciaMoradaAluno, sit()})
        Assert.False(ctl.ReclamaAreaInfluenciaResidenciaAluno(Escola1, 5, c))
        Assert.True(ctl.RemoveAreaInfluenciaResidenciaEReclamacaoAluno(Escola1, 5, c))
        Assert.Equal(0, sit())
        ' Editing closed at the central: refused, nothing changes.
        Configura(5)
        Assert.False(ctl.SetAreaInfluenciaTrabalhoEE(Escola1, 5, c))
        Assert.Equal(0, NaCentral(1).LinhasCandidatura(0).SitInfluenciaMoradaTrabalhoEncEduc)
        ' Postal codes of the municipality.
        Assert.Equal({True, False, False}, {"2750-001", "1000-001", "0000-000"}.Select(AddressOf CentralCandidaturasService.CodigoPostalValidoNoMunicipio))
    End Sub

    <Fact>
    Public Sub Condicional_CincoAnosEm15DeSetembroQueMudamAte1DeJaneiro()
        ' The dates run from 15 and 16 September, six years before the central's year, to 1 and 2
        ' January of the year after. The expected values show the button from 16 September through
        ' 1 January inclusive.
        Dim nascidos = {New Date(Ano - 6, 9, 15), New Date(Ano - 6, 9, 16), New Date(Ano - 5, 1, 1), New Date(Ano - 5, 1, 2)}
        For i = 0 To 3
            Dim d = nascidos(i)
            Envia("Crianca " & i, Sub(c) c.DataNascimento = d, Linha(1, Escola1, Agr))
        Next
        ' Six preferences, orders 1 to 6 all at Escola1, born 16 September, inside the range; the
        ' button stays hidden even so.
        Envia("Crianca 6 opcoes", Sub(c) c.DataNascimento = nascidos(1), Enumerable.Range(1, 6).Select(Function(o) Linha(o, Escola1, Agr)).ToArray())
        Using t As New Tab1(5)
            Dim visivel = Function(f As JMunicipiosFichaDeCandidatura) Membro(Of SWF.Button)(f, "btCondicional").Visible
            Assert.Equal({False, True, True, False, False}, {0, 1, 2, 3}.Select(Function(i) "Crianca " & i).Concat({"Crianca 6 opcoes"}).Select(Function(n) visivel(t.Ficha(n))))
            ' Only while this group is last year's.
            Dim f1 = t.Ficha("Crianca 1")
            Membro(Of SWF.ComboBox)(f1, "cmbAgrupamento").SelectedValue = OutroAgr
            Assert.False(visivel(f1))
        End Using
    End Sub

    <Fact>
    Public Sub MudancaCurso_VerificacoesDoControladorEDoEcra()
        AlunoSecundario(990501, 278)
        Db.Exec("delete from i_identaluno where numeroprocesso = 990502")
        Escolaridade.Aluno("Sem Matricula", 990502)
        Dim ctl As New CandidaturasMudancaCursoController
        ' Process and year are checked in that order before any lookup: process 0 gives the first
        ' message, and year 0 the second.
        Assert.Equal("Número de processo em falta", ctl.LoadProcesso(0, 2025, 1105, "").Mensagem)
        Assert.Equal("Ano letivo em falta", ctl.LoadProcesso(990501, 0, 1105, "").Mensagem)
        ' The session year set here is the one the message for a pupil without enrolment names as
        ' 2025/2026.
        SessionHelper.AnoLetivo = 2025
        Assert.Equal("Aluno sem matrícula no ano letivo 2025/2026", ctl.LoadProcesso(990502, 2025, 1105, "").Mensagem)
        ' The questionnaire's guardian addresses win over the guardian record's.
        Dim pk = CInt(Db.Exec("select pk_identaluno from i_identaluno where numeroprocesso = 990501").Rows(0)(0))
        ' The code and locality come in either order: "2765-123 Estoril" and "Lisboa 1100-200"
        ' both split into code and place, as the second assertion below shows.
        Db.Exec("insert into m_matriculadadosencedu (fk_aluno, anolectivo, morada, codpostal, moradatrabalho, codpostaltrabalho) values (@v0, 2025, 'Rua B', '2765-123 Estoril', 'Av. C', 'Lisboa 1100-200')", pk)
        Assert.True(ctl.LoadProcesso(990501, 2025, 1105, "").Sucesso)
        Dim c = ctl.Candidatura
        ' The application's school year is 2026, one past the enrolment year 2025. The pupil's
        ' postal code still comes from AlunoSecundario's 2750-001 row.
        Assert.Equal({"2026", "1105", CStr(Escola1), CStr(Agr), "2750-001", "Zita Muda", "188000001"},
                     {CStr(c.AnoLetivo), CStr(c.CodigoMunicipio), CStr(c.CodigoEscolaAnoAnterior), CStr(c.CodigoAgrupamentoAnoAnterior), c.CodigoPostalAluno, c.NomeEncEduc, c.DocumentoIDEncEduc})
        Assert.Equal({"Rua B", "2765-123", "Estoril", "Av. C", "1100-200", "Lisboa"},
                     {c.MoaradaResidenciaEncEduc, c.CodigoPostalResidenciaEncEduc, c.LocalidadeResidenciaEncEduc, c.MoaradaTrabalhoEncEduc, c.CodigoPostalTrabalhoEncEduc, c.LocalidadeTrabalhoEncEduc})
        ' Course 278 is the one the pupil attends, so sending it is refused with this exact text.
        Assert.Equal("Curso de candiatura igual ao curso frequentado pelo aluno.", ctl.AtribuirCursoEEnviar(278, "", New List(Of String), Escola1).Mensagem)
        ' The screen: only from the 10.º ano, and a process number that is a number.
        Using t As New Tab1(5, inovar:=True)
            Prime(t.Ctl, "btnNovasCandidaturas")
            Assert.StartsWith("Deve ter selecionado o 10.º ano", Aviso())
        End Using
        Using t As New Tab1(14, inovar:=True)
            Prime(t.Ctl, "btnNovasCandidaturas")
            Dim f = Dialogo(Of JCandidaturasMudancaCurso)()
            Prime(f, "btnProcurar")
            Assert.Equal("Número de processo em falta", Aviso())
            ' "12a" is not a number, which gives a different message from an empty field.
            Membro(Of SWF.TextBox)(f, "txtProcesso").Text = "12a"
            Prime(f, "btnProcurar")
            Assert.Equal("Número de processo inválido", Aviso())
            ' After a search that fails there is no pupil to send.
            Membro(Of SWF.TextBox)(f, "txtProcesso").Text = "990502"
            Prime(f, "btnProcurar")
            ' The search for 990502 fails because the pupil has no enrolment. Its message is
            ' dismissed before sending.
            Responde("OK")
            Prime(f, "btnGuardar")
            Assert.Equal("Número de processo em falta", Aviso())
        End Using
    End Sub
End Class
