' Edits one central application's exclusion from ranking, its special-needs flags and its
' family-allowance bracket, and sends them to the municipal central. Populate must run first,
' because it sets cand and every handler reads it. Saving runs through btnGuardar_Click, which
' checks the input, then EnviaDados, which builds a DadosDoCabecalho, posts it, and on OK closes
' the form and raises AtualizaInformacao. The validation checkbox sends its state at once through
' EnviaEstado and rolls back on failure. The postpone, merge and discard actions each close the
' form and notify the caller through events.
Imports System.Net
Imports InovarServices

Public Class JExclusaoDaSeriacao

    ''' <summary>
    ''' Set only by Populate; every handler dereferences it, so the form must not be used before
    ''' Populate.
    ''' </summary>
    Private cand As InovarSisoDal.CentralCandidaturas.CandidaturaCab


    Public Sub Populate(candidatura As InovarSisoDal.CentralCandidaturas.CandidaturaCab, CentralPermiteEdicao As Boolean)
        cand = candidatura
        ckbExcluirDaSeriacao.Checked = cand.ExcluidaDaSeriacao
        ' The merge label and button show only when the application has no portal enrolment id.
        Label1.Visible = String.IsNullOrEmpty(candidatura.IdMatriculaDoPortal)
        btFundir.Visible = String.IsNullOrEmpty(candidatura.IdMatriculaDoPortal)

        ' For a postponement the reason combo is hidden, so EnviaDados keeps the stored
        ' justification instead of reading the combo.
        If CandidaturasController.VerificaSeAdiamento(candidatura.JustificacaoDaExclusao) Then
            lblAvisoAdiamento.Text = CandidaturasController.GetTextoAdiamento()
            lblAvisoAdiamento.Visible = True
            cmbMotivoDaExclusao.Visible = False

            btnAdiarIngresso.Visible = False
        Else
            lblAvisoAdiamento.Visible = False
            cmbMotivoDaExclusao.Visible = True
            ' Because of the Or, the button is visible whenever SessionHelper.Inovar is true;
            ' otherwise it needs a line in curricular year 5 and a central that allows editing.
            btnAdiarIngresso.Visible = (cand.LinhasCandidatura.Any(Function(x) x.AnoCurricular = 5) AndAlso CentralPermiteEdicao) Or SessionHelper.Inovar
        End If
        PreencheEscalaoAbonoFamilia()
        ' Selection is by the Key column, so a stored bracket of 0 shows "--".
        cmbAbonoFam.SelectedValue = candidatura.EscalaoAbonoFamilia

        ckbCEI.Checked = candidatura.NeeCei
        CKBReduzTurma.Checked = candidatura.NeeReduzTurma
        ' The handler is detached so that loading the stored state does not call EnviaEstado and
        ' send it back to the central.
        RemoveHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged
        ' Checked if any line of the current agrupamento is validated.
        ckbValidada.Checked = candidatura.LinhasCandidatura.Any(Function(x) (x.CodigoAgrupamento = GetCodAgrupamento() AndAlso x.Validada))
        AddHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged
    End Sub

    Private Sub PreencheEscalaoAbonoFamilia()
        Dim dt As New DataTable
        dt.SetStructure

        ' Key 0 stands for no bracket; brackets 1 to 6 use the same number as key and text.
        dt.Rows.Add(0, "--")
        For escalao = 1 To 6
            dt.Rows.Add(escalao, escalao)
        Next

        dt.AcceptChanges()
        cmbAbonoFam.SetDataSource(dt, "Key", "Value")
    End Sub


    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        ' Index 0 counts as no choice, so an exclusion with the first entry selected is refused
        ' and nothing is sent.
        If ckbExcluirDaSeriacao.Checked AndAlso cmbMotivoDaExclusao.SelectedIndex = 0 Then
            MyMsg.W("Tem de selecionar uma justificação para excluir a candidatura." & vbCrLf & "Candidaturas excluídas não serão colocadas pela central.")
            Return
        End If

        EnviaDados(True)
    End Sub

    Private Sub ckbExcluirDaSeriacao_CheckedChanged(sender As Object, e As EventArgs) Handles ckbExcluirDaSeriacao.CheckedChanged
        cmbMotivoDaExclusao.Enabled = ckbExcluirDaSeriacao.Checked
        ' The list is filled on the first check; unchecking resets the combo to index 0.
        If ckbExcluirDaSeriacao.Checked Then PreencheMotivosDaExclusao() Else cmbMotivoDaExclusao.SelectedIndex = 0
    End Sub

    Private Sub PreencheMotivosDaExclusao()
        ' The list is filled only once, so later toggles keep the loaded entries.
        If Not cmbMotivoDaExclusao.Items.Any() Then
            Dim listaDeJustificacoes = CandidaturasController.GetListaDeJustificacoesExclusao(True)
            Dim dt As New DataTable
            dt.SetStructure(Of String, String)
            listaDeJustificacoes.ForEach(Sub(x) dt.Rows.Add(x, x))

            cmbMotivoDaExclusao.SetDataSource(dt, "Key", "Value")
            UiExtensions.TrySetAutoDropDownWidth(cmbMotivoDaExclusao)
            cmbMotivoDaExclusao.SelectedIndex = 0

            ' The stored justification is restored only if it is in the list; otherwise the combo
            ' stays at index 0, which saving rejects.
            If listaDeJustificacoes.Contains(cand.JustificacaoDaExclusao) Then
                cmbMotivoDaExclusao.SelectedValue = cand.JustificacaoDaExclusao
            End If
        End If
    End Sub

    Private Sub btnAdiarIngresso_Click(sender As Object, e As EventArgs) Handles btnAdiarIngresso.Click
        MyMsg.YN("Ao adiar o ingresso no 1º ano irá apagar esta candidatura." & Environment.NewLine & "A candidatura de continuação no pré-escolar, manter-se-á visivel na lista de candidatos ao pré-escolar." & Environment.NewLine & "Deseja adiar o ingresso?", AddressOf ConverterCandidatura, Nothing)

    End Sub

    Private Sub ConverterCandidatura()
        CentralCandidaturasService.EnviaAdiarIngresso(cand.Id)

        Me.Close()
        Me.Dispose()

        ' The event passes the unchanged exclusion flag of cand, since nothing here modified it.
        RaiseEvent AtualizaInformacao(cand.ExcluidaDaSeriacao, ckbCEI.Checked, CKBReduzTurma.Checked, CInt(cmbAbonoFam.SelectedValue))
    End Sub


    Public Sub EnviaDados(enviaExclusao As Boolean)


        ' With enviaExclusao False, the stored exclusion fields are sent without reading the
        ' checkbox or combo.
        If enviaExclusao Then
            cand.ExcluidaDaSeriacao = ckbExcluirDaSeriacao.Checked
            If cmbMotivoDaExclusao.Visible Then
                ' Key and text are the same string, so the item text is the justification itself.
                cand.JustificacaoDaExclusao = If(cand.ExcluidaDaSeriacao, cmbMotivoDaExclusao.GetItemText(cmbMotivoDaExclusao.SelectedItem), "")
            Else
                ' With the combo hidden, an excluded application keeps its justification and a
                ' non-excluded one has it cleared.
                If Not cand.ExcluidaDaSeriacao Then
                    cand.JustificacaoDaExclusao = ""
                End If
            End If
        End If

        ' AnoCurricular is the highest year among the lines, e.g. lines in years 4 and 5 give 5;
        ' Max throws if there are no lines.
        Dim dadosCandidatura As New DadosDoCabecalho With {.NumeroDeIdentificacao = cand.NumeroDeIdentificacao, .AnoLetivo = cand.AnoLetivo, .CodigoAgrupamento = cand.CodigoAgrupamentoAnoAnterior, .CodigoEscola = cand.CodigoEscolaAnoAnterior, .CodigoMunicipio = cand.CodigoMunicipio, .AnoCurricular = cand.LinhasCandidatura.Select(Function(x) x.AnoCurricular).Max, .NEECEI = ckbCEI.Checked, .ReduzTurma = CKBReduzTurma.Checked, .PaisMenoresEEstudantes = cand.PaisEstudantesMenores, .Repetente = cand.Repetente, .Proveniencia = cand.Proveniencia, .CodigoAgrupamentoMISIEnvio = GetCodAgrupamento(), .ExcluidaDaSeriacao = cand.ExcluidaDaSeriacao, .JustificacaoDaExclusao = cand.JustificacaoDaExclusao, .EscalaoAbonoFamilia = CInt(cmbAbonoFam.SelectedValue), .CandidaturaTardia = cand.CandidaturaTardia, .EEDelegadoNaoResidente = cand.EncarregadoDelegadoNaoResidente}

        Dim resp = CentralCandidaturasService.EnviaCandidaturas(cand.CodigoMunicipio, cand.AnoLetivo, cand.CodigoAgrupamentoMISIEnvio, dadosCandidatura, "/api/candidaturas/AtualizaDadosCandidatura", "")
        ' Only an OK status closes the form; any other status leaves it open.
        If resp.Status = HttpStatusCode.OK Then
            Me.Close()
            Me.Dispose()
            RaiseEvent AtualizaInformacao(cand.ExcluidaDaSeriacao, ckbCEI.Checked, CKBReduzTurma.Checked, CInt(cmbAbonoFam.SelectedValue))
            MyMsg.W("Candidatura atualizada com sucesso.")
        End If

    End Sub


    Public Event AtualizaInformacao(excluido As Boolean, cei As Boolean, reduz As Boolean, abono As Integer)
    Public Event AtualizaCandidatura(candidatura As InovarSisoDal.CentralCandidaturas.CandidaturaCab)
    Public Event RemoveCandidaturaAluno()

    Private Sub ckbValidada_CheckedChanged(sender As Object, e As EventArgs) Handles ckbValidada.CheckedChanged
        EnviaEstado()
    End Sub


    Private Sub EnviaEstado()
        Dim cc As New CandidaturasController
        ' The local lines change only if the central accepted the mark.
        If cc.MarcaCandidatura(cand.Id, ckbValidada.Checked) Then
            For Each linha In cand.LinhasCandidatura
                ' Only lines of the current agrupamento are updated, matching the check done in
                ' Populate.
                If linha.CodigoAgrupamento = GetCodAgrupamento() Then
                    linha.Validada = ckbValidada.Checked
                End If
            Next

            RaiseEvent AtualizaCandidatura(cand)
        Else
            MyMsg.W("Não foi possível comunicar com a central do município")
            ' On failure the checkbox is reverted with the handler detached, so the revert does
            ' not send again.
            RemoveHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged
            ckbValidada.Checked = Not ckbValidada.Checked
            AddHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged
        End If
    End Sub

    Private Sub btFundir_Click(sender As Object, e As EventArgs) Handles btFundir.Click

        Using frm As New JPesquisaCandidaturaPortal
            ' refreshCandidatura is handed over as a callback; when invoked it raises
            ' AtualizaCandidatura and closes this form.
            frm.Populate(cand, AddressOf refreshCandidatura)
            frm.ShowDialog()
        End Using
    End Sub


    Private Sub refreshCandidatura(cand As InovarSisoDal.CentralCandidaturas.CandidaturaCab)
        RaiseEvent AtualizaCandidatura(cand)
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btDescartarCandidatura_Click(sender As Object, e As EventArgs) Handles btDescartarCandidatura.Click
        MyMsg.YN("Confirma que quer remover esta candidatura da central?", AddressOf RemoveCandidatura)
    End Sub

    Private Sub RemoveCandidatura()
        ' The curricular year comes from the first line; First throws if there are no lines.
        Dim anoCurr As Integer = cand.LinhasCandidatura.First().AnoCurricular
        Dim errMsg = CentralCandidaturasService.ApagaCandidaturaDeContinuacao(cand.NumeroDeIdentificacao, cand.AnoLetivo, cand.CodigoAgrupamentoMISIEnvio, cand.CodigoMunicipio, anoCurr, SessionHelper.Username)
        Me.Close()
        Me.Dispose()
        ' The form closes and RemoveCandidaturaAluno is raised even when an error message comes
        ' back.
        If Not String.IsNullOrEmpty(errMsg) Then
            MyMsg.W(errMsg)
        End If
        RaiseEvent RemoveCandidaturaAluno()
    End Sub
End Class
