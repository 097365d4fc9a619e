Imports System.Windows.Forms

' "Candidatura manual" (JAddCandidatura) as MenuCM opens it, with the lines made in its line editor
' (JAdicionarEscolaCandidatura), against the database and the central server replacement.
Public Class JAddCandidaturaTests

    Private Const Agrupamento = 172261 ' the school record's agrupamento (db/02_escola.sql)

    ''' <summary>
    ''' Two schools of one agrupamento whose concelho '1105' is the municipality every saved line
    ''' must carry. Deleting first lets the setup rerun.
    ''' </summary>
    Private Shared Sub Escolas()
        Db.Exec("delete from agrupamentos_misi where cod_agrupamento = @v0", Agrupamento)
        Db.Exec("delete from escolas_misi where agrup_id = @v0", Agrupamento)
        Db.Exec("insert into agrupamentos_misi (cod_agrupamento, nome_agrupamento, concelho) values (@v0, 'Agrupamento de Escolas de Teste', '1105')", Agrupamento)
        Db.Exec("insert into escolas_misi (cod_escola, agrup_id, nome, freguesia) values (401001, @v0, 'Escola Básica Um', '110501'), (402002, @v0, 'Escola Básica Dois', '110501')", Agrupamento)
    End Sub

    Private Shared Function Ctl(Of T As System.Windows.Forms.Control)(f As Form, nome As String) As T
        ' Find searches nested containers, and Single fails the test when the name is missing or
        ' appears twice.
        Return DirectCast(f.Controls.Find(nome, True).Single(), T)
    End Function

    ''' <summary>Opens the form as MenuCM.NovaCandidatura does, for the 1.º ano, with the pupil's name and document.</summary>
    Private Shared Function Abre() As JAddCandidatura
        ' The schools are written and the central replacement emptied before the form is created.
        Escolas()
        Central.Limpa()
        Dim f As New JAddCandidatura
        ' The 5 passed here comes back as AnoCurricular on every saved line, and
        ' getCandidaturas(5) reads that year's applications back.
        f.Populate(5)
        f.ShowDialog()
        Ctl(Of TextBox)(f, "txtNomeAluno").Text = "Aluno Manual"
        ' The number is saved with the "CC" prefix, which is why the assertions look for "CC
        ' 12345678".
        Ctl(Of TextBox)(f, "txtDocIndAluno").Text = "12345678"
        Return f
    End Function

    Private Shared Function Mensagens() As String
        ' Warnings are found as open forms titled "Aviso"; their label texts are joined with line
        ' feeds.
        Return String.Join(vbLf, Application.OpenForms.Cast(Of Form).Where(Function(f) f.Text = "Aviso").SelectMany(Function(f) f.Controls.OfType(Of Label)).Select(Function(l) l.Text))
    End Function

    <Fact>
    Public Sub GuardarSemOpcoes_ERecusadoComAMensagem()
        Dim f = Abre()
        Try
            Ctl(Of Button)(f, "btnGuardar").PerformClick()

            Assert.Contains("Não adicionou nenhuma opção à candidatura.", Mensagens())
            ' A refused save leaves the form open for the user.
            Assert.False(f.IsDisposed)
            Assert.DoesNotContain(New CandidaturasController().getCandidaturas(5), Function(c) c.NumeroDeIdentificacao = "CC 12345678")
        Finally
            ' Closes every open form even when an assertion fails, so the next test starts without
            ' stray windows.
            FechaTodas()
        End Try
    End Sub

    <Fact>
    Public Sub CandidaturaComDuasOpcoes_ChegaACentralComoManualPelaOrdem()
        Dim f = Abre()
        Dim atualizou = 0
        ' Counts AtualizaCandidaturas; a successful save must raise it exactly once.
        AddHandler f.AtualizaCandidaturas, Sub() atualizou += 1
        Try
            ' The schools are added with the higher code first, so the check below shows that
            ' preference follows the order of adding, not the code.
            For Each escola In {402002, 401001}
                Ctl(Of Button)(f, "btnAdicionar").PerformClick()
                ' Last takes the editor that was just opened.
                Dim editor = Application.OpenForms.OfType(Of JAdicionarEscolaCandidatura).Last()
                Ctl(Of ComboBox)(editor, "cmbEscola").SelectedValue = escola
                Ctl(Of Button)(editor, "btnGuardar").PerformClick()
            Next
            Assert.Equal(2, Ctl(Of DataGridView)(f, "dgEscolas").Rows.Count)

            Ctl(Of Button)(f, "btnGuardar").PerformClick()

            ' The save both raised the event and closed the form, because IsDisposed is true.
            Assert.Equal(1, atualizou)
            Assert.True(f.IsDisposed)
            Dim cab = New CandidaturasController().getCandidaturas(5).Single(Function(c) c.NumeroDeIdentificacao = "CC 12345678")
            Assert.True(cab.CandidaturaManual)
            Assert.Equal("Aluno Manual", cab.NomeAluno)
            Dim linhas = cab.LinhasCandidatura.OrderBy(Function(l) l.OrdemPreferencia).ToList()
            Assert.Equal({1, 2}, linhas.Select(Function(l) l.OrdemPreferencia))
            Assert.Equal({402002, 401001}, linhas.Select(Function(l) l.CodigoEscola))
            Assert.All(linhas, Sub(l)
                                   Assert.Equal(5, l.AnoCurricular)
                                   Assert.Equal(1105, l.CodigoMunicipio)
                               End Sub)
        Finally
            FechaTodas()
        End Try
    End Sub
End Class
