Imports System.Reflection
Imports System.Drawing
Imports InovarSisoDal.CentralCandidaturas
Imports SWF = System.Windows.Forms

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

    ''' <summary>A click on a grid cell, as the user's.</summary>
    Public Sub Clica(grelha As SWF.DataGridView, coluna As Integer, linha As Integer)
        grelha.GetType().GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(grelha, {New SWF.DataGridViewCellEventArgs(coluna, linha)})
        SWF.Application.DoEvents()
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

    ''' <summary>Empties the central and (again) enters the groups and schools of the municipality (1105) and one outside it.</summary>
    Public Sub Prepara()
        Central.Limpa()
        criadas = 0
        Db.Exec("delete from agrupamentos_misi where cod_agrupamento in (@v0, @v1, @v2)", Agr, OutroAgr, ForaAgr)
        Db.Exec("delete from escolas_misi where cod_escola in (@v0, @v1, @v2, @v3)", Escola1, Escola2, EscolaOutro, EscolaFora)
        Db.Exec("insert into agrupamentos_misi (cod_agrupamento, nome_agrupamento, concelho) values (@v0, 'Agrupamento de Escolas do Teste', '1105'), (@v1, 'Agrupamento Vizinho', '1105'), (@v2, 'Agrupamento de Fora', '1106')", Agr, OutroAgr, ForaAgr)
        Db.Exec("insert into escolas_misi (cod_escola, agrup_id, nome, freguesia) values (@v0, @v4, 'Escola Básica do Teste', '110501'), (@v1, @v4, 'Escola Básica da Ribeira', '110501'), (@v2, @v5, 'Escola Básica Vizinha', '110502'), (@v3, @v6, 'Escola Básica de Fora', '110601')",
                Escola1, Escola2, EscolaOutro, EscolaFora, Agr, OutroAgr, ForaAgr)
    End Sub

    Public Function Linha(ordem As Integer, escola As Integer, agrupamento As Integer, Optional anoCurricular As Integer = 5, Optional curso As Integer = 521) As CandidaturaLinha
        Return New CandidaturaLinha With {.OrdemPreferencia = ordem, .CodigoEscola = escola, .CodigoAgrupamento = agrupamento, .AnoCurricular = anoCurricular,
                                          .CodigoCurso = curso, .CodigoMunicipio = 1105, .AnoLetivo = Ano, .DisciplinasDesejadas = New List(Of String)}
    End Function

    ''' <summary>A portal application (portal number "P" + id) of a pupil; answers its id at the central.</summary>
    Public Function Candidatura(nome As String, preencher As Action(Of CandidaturaCab), ParamArray linhas As CandidaturaLinha()) As Integer
        criadas += 1
        Dim c As New CandidaturaCab With {.NomeAluno = nome, .NumeroDeIdentificacao = "CC " & (1000000 + criadas), .AnoLetivo = Ano, .CodigoMunicipio = 1105,
            .IdMatriculaDoPortal = "P" & criadas, .ImportadaDoPortal = True, .DataNascimento = #2019-03-10#, .NomeEncEduc = "Rosa " & nome.Split(" "c).Last(),
            .ParentescoEncEduc = 2, .CodigoPostalAluno = "2750-001", .CodigoPostalResidenciaEncEduc = "2750-001", .CodigoPostalTrabalhoEncEduc = "1000-001",
            .LinhasCandidatura = linhas.ToList()}
        preencher?.Invoke(c)
        Dim r = CentralCandidaturasService.EnviaCandidaturas(1105, Ano, Agr, c, "/api/candidaturas/NovaCandidatura")
        Assert.Contains("sucesso", r.Mensagem)
        Return criadas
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

End Class
