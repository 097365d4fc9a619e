' Form for reviewing and resending one candidature line: its school, sibling data, IPSS, ELI,
' option-subject coverage and pre-selection. The caller sets PodeEditar and ImportadaDoPortal,
' then calls PopulateForm, which stores the line and its header, binds the agrupamentos and copies
' the line's fields into the controls through PreencheDados. The send button checks the combos in
' badData, builds the DTO and updates the local line in EnviaDados, then FinalizaTarefa shows the
' service's message. Pre-selection changes go through MarcaColocacao, and the sibling search popup
' returns its choices to RecebeIrmaos. AtualizaDados hands the changed line back to the listener
' after each of these.
Imports System.Runtime.CompilerServices
Imports System.Text
Imports CentralMatriculas.PesquisaIrmaosService
Imports EnsinoBasico
Imports Gizmox.WebGUI.Forms
Imports InovarDal.DALMISI
Imports InovarMais.Core.Web
Imports InovarSisoDal.CentralCandidaturas
Imports InovarSisoDal.GestaoMatriculas

Public Class JMunicipiosInserirEscolaCandidatura
    Inherits FormBase

    Private candidatura As CandidaturaLinha
    Public DoPortalDasEscolas As Boolean
    ''' <summary>
    ''' Watches the form's controls for edits; MarcaColocacao turns its edit mode off again.
    ''' </summary>
    Private dirtyWarning As New WarningOnDirty

    Public Property CodigoConcelho As Integer
    Public DesAno As String
    Public PodeEditar As Boolean
    Public ImportadaDoPortal As Boolean
    Private cab As CandidaturaCab
    Public Event AtualizaDados(candidatura As CandidaturaLinha)
    ''' <summary>
    ''' Lines supplied by the caller; their lowest OrdemPreferencia can block marking this line as
    ''' pre-selected.
    ''' </summary>
    Public ordemMenor As List(Of CandidaturaLinha)

    ''' <summary>
    ''' Service messages keyed by the header's identification number, so a second send from the same
    ''' form overwrites the earlier entry instead of adding one.
    ''' </summary>
    Private resultadoExportacao As New Dictionary(Of String, String)

    ''' <summary>
    ''' PodeEditar and ImportadaDoPortal are read here and in PreencheDados, so they must be set
    ''' before this call.
    ''' </summary>
    Public Sub PopulateForm(_candidatura As CandidaturaLinha, cab As CandidaturaCab)
        Me.candidatura = _candidatura
        Me.cab = cab
        ' Pre-selection can only be toggled for the two listed course codes; the box still shows
        ' the stored value for other courses.
        ckbPreSelecionado.Enabled = candidatura.CodigoCurso.IsIn(276, 277)
        ' The coverage box is shown only when the line has desired subjects and its curricular
        ' year is 14, 15 or 16.
        ckbCobreAsOfertas.Visible = candidatura.DisciplinasDesejadas.Any AndAlso candidatura.AnoCurricular.IsIn(14, 15, 16)
        CodigoConcelho = SharedFunctions.GetCodMunicipio()
        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
        dirtyWarning.SetWarningCostumeTemplate("AlertGravarGrande")
        dirtyWarning.SetWarningsToEnableTo(False)
        '-----------------------------------------------
        PreencheAgrupamentos()
        btnEnviar.Enabled = PodeEditar
        ToolTip1.SetToolTip(btnEnviar, If(PodeEditar, "Enviar alterações para a central de matriculas", "A central de matriculas não está disponível para receber modificações na candidatura"))
        PreencheDados()
        ' Runs after PreencheDados, which may have enabled it, so the agrupamento combo always
        ' ends up locked.
        cmbAgrupamento.Enabled = False
        cmbEscola.Enabled = Not ImportadaDoPortal
        lblCurso.Text = _candidatura.NomeCurso
        lblDisciplinas.Text = String.Join(", ", _candidatura.DisciplinasDesejadas)
    End Sub

    Private Sub PreencheDados()
        cmbAgrupamento.SelectedValue = candidatura.CodigoAgrupamento
        cmbEscola.SelectedValue = candidatura.CodigoEscola
        grpIrmaos.Text = If(candidatura.TemIrmaosNaEscola, "O EE declarou haver irmãos a frequentar o agrupamento", "O EE não declarou haver irmãos a frequentar o agrupamento")
        ckbIPSS.Checked = candidatura.FrequentouIpssDaArea
        txtNomeIrmao.Text = candidatura.NomesIrmaos
        ckbCobreAsOfertas.Checked = candidatura.DisciplinasDeOpcaoSuportadas
        ckbELI.Checked = candidatura.IntegraUnidadeELI
        '-----------------------------------------------------------------------------------------------------
        If candidatura.AnosFreqIrmaos IsNot Nothing Then
            ' Only runs when the stored years are not Nothing; otherwise the tags stay unset until
            ' RecebeIrmaos fills them.
            Dim anos As List(Of String) = candidatura.AnosFreqIrmaos.Split(","c).ToList
            ' Each year box gets its name without the "ckb" prefix plus a comma as its tag. With a
            ' stored value of "5,7," the split yields "5", "7" and an empty entry, so ckb5 and
            ' ckb7 are checked.
            For Each ctrl As Control In FlowLayoutPanel1.Controls
                Dim ck = TryCast(ctrl, CheckBox)
                If ck IsNot Nothing Then
                    Dim ano = ck.Name.Replace("ckb", "")
                    ck.Tag = ano & ","
                    ' An empty stored string leaves the boxes' checked state untouched and only
                    ' sets the tags.
                    If Not String.IsNullOrEmpty(candidatura.AnosFreqIrmaos) Then
                        ck.Checked = anos.Any(Function(x) x = ano)
                    End If
                End If
            Next
        End If
        '-----------------------------------------------------------------------------------------------------
        ckbPreSelecionado.Checked = candidatura.ColocadaPorForcaMaior
        ckbIPSS.Enabled = True
        txtNomeIrmao.Enabled = True
        If Not ImportadaDoPortal Then
            cmbAgrupamento.Enabled = True
            cmbEscola.Enabled = True
        End If
        '-----------------------------------------------------------------------------------------------------
        ckbIPSS.Visible = cab.LinhasCandidatura.Any(Function(x) x.AnoCurricular = 5)
    End Sub

    ''' <summary>
    ''' Index 0 counts as no choice, matching the empty school list bound for it below. Both
    ''' messages are collected so one warning names every missing combo, and True means the send
    ''' must not go ahead.
    ''' </summary>
    Private Function badData() As Boolean
        Dim ret As Boolean
        Dim c As String = ""
        If cmbAgrupamento.SelectedIndex <= 0 Then c &= vbNewLine & "Tem que selecionar um agrupamento"
        If cmbEscola.SelectedIndex <= 0 Then c &= vbNewLine & "Tem que selecionar uma escola"
        If Not String.IsNullOrWhiteSpace(c) Then
            MyMsg.W(c)
            ret = True
        Else
            ret = False
        End If
        Return ret
    End Function

    Private Sub PreencheAgrupamentos()
        Dim agr = CentralCandidaturasService.DaAgrupamentosConcelho(CodigoConcelho)
        cmbAgrupamento.ValueMember = "Cod_Agrupamento"
        cmbAgrupamento.DisplayMember = "Nome_Agrupamento"
        cmbAgrupamento.DataSource = agr
    End Sub

    Private Sub cmbAgrupamento_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbAgrupamento.SelectedValueChanged
        ' Index -1 means nothing is selected, for example while the data source is being bound,
        ' and is ignored. Index 0 binds an empty list, which clears the school combo.
        If cmbAgrupamento.SelectedIndex >= 0 Then
            Dim codigoAgrupamento = CInt(cmbAgrupamento.SelectedValue)
            Dim escolas As New List(Of Escolas_Misi)
            If cmbAgrupamento.SelectedIndex > 0 Then
                escolas.AddRange(CentralCandidaturasService.DaEscolaAgrupamento(codigoAgrupamento))
            End If
            cmbEscola.ValueMember = "Cod_Escola"
            cmbEscola.DisplayMember = "Nome"
            cmbEscola.DataSource = escolas
        End If
    End Sub

    Private Sub TrancarFormPorImportacao()
        If Not cab.LinhasCandidatura.All(Function(x) x.AnoCurricular >= 14) Then
            For Each c As Control In Controls
                c.Enabled = False
            Next
            ckbIPSS.Enabled = True
            txtNomeIrmao.Enabled = True
        End If
    End Sub

    Private Sub FinalizaTarefa()
        ' Nothing is shown when no send has produced a message.
        If resultadoExportacao.Count <> 0 Then
            Dim sb As New StringBuilder
            resultadoExportacao.ForEach(Sub(x) sb.AppendLine(x.Key & " - " & x.Value))
            ' A message containing "atualizada", in any case, counts as an applied update and
            ' notifies the listener.
            If resultadoExportacao.Any(Function(x) x.Value.ToLower.Contains("atualizada")) Then
                RaiseEvent AtualizaDados(candidatura)
            End If
            Using popUp = New JErrosProgressBar()
                popUp.SetTitulo("RESULTADO DO ENVIO")
                popUp.Erro = sb.ToString
                popUp.PopulateForm()
                popUp.ShowDialog()
            End Using

        End If
    End Sub

    Private Sub EnviaDados()
        ' badData has already ensured a school beyond index 0, so the cast item is not Nothing.
        Dim selectedItem = DirectCast(cmbEscola.SelectedItem, Escolas_Misi)
        Dim s As String = ""
        ' Years are read in Controls order (Pre, 9, 8, 10, 7, 11, 6, 12, 5, 4, 3, 2, 1), not
        ' numeric order, and each tag ends with a comma; a box with no tag yet gives its year the
        ' same way.
        For Each c As Control In FlowLayoutPanel1.Controls
            Dim ck = TryCast(c, CheckBox)
            ' With ckb9 and ckb5 checked, s becomes "9,5,", keeping the trailing comma.
            If Not ck Is Nothing AndAlso ck.Checked Then s &= If(ck.Tag, ck.Name.Replace("ckb", "") & ",").ToString()
        Next
        Dim dados As New DadosDaLinhaDaCandidatura
        dados.Fk_CandidaturasCab = candidatura.Fk_CandidaturaCab
        dados.AnoCurricular = candidatura.AnoCurricular
        dados.AnoLetivo = candidatura.AnoLetivo
        dados.CodigoCurso = candidatura.CodigoCurso
        dados.NomeCurso = candidatura.NomeCurso
        dados.CodigoEscola = selectedItem.Cod_Escola
        ' The school the line had before this send; the local line takes the new one below.
        dados.CodigoEscolaAntiga = candidatura.CodigoEscola
        dados.CodigoMunicipio = candidatura.CodigoMunicipio
        dados.CodigoAgrupamento = CInt(cmbAgrupamento.SelectedValue)
        ' Siblings count as present when a name was typed or any year box is checked.
        Dim temIrmaoNaEscola = (Not String.IsNullOrEmpty(txtNomeIrmao.Text.Trim) OrElse Not String.IsNullOrEmpty(s))
        dados.AnosEscolariedadeDosIrmaos = s
        dados.NomeDosIrmaos = txtNomeIrmao.Text
        dados.IPSS = ckbIPSS.Checked
        dados.TemIrmaoNaEscola = temIrmaoNaEscola
        dados.ProcessosDosIrmaos = candidatura.ProcessosDosIrmaos
        dados.DisciplinasDeOpcaoSuportadas = ckbCobreAsOfertas.Checked
        dados.IntegraUnidadeELI = ckbELI.Checked
        dados.Disciplinas = candidatura.DisciplinasDesejadas

        ' The local line takes the new values before the service answers, so it holds them even if
        ' the send is refused.
        candidatura.TemIrmaosNaEscola = temIrmaoNaEscola
        candidatura.AnosFreqIrmaos = s
        candidatura.NomesIrmaos = txtNomeIrmao.Text
        candidatura.FrequentouIpssDaArea = ckbIPSS.Checked
        candidatura.DisciplinasDeOpcaoSuportadas = ckbCobreAsOfertas.Checked
        candidatura.CodigoEscola = selectedItem.Cod_Escola
        candidatura.NomeEscola = selectedItem.Nome
        candidatura.IntegraUnidadeELI = ckbELI.Checked
        ' The endpoint path selects the line update on the central service. Only the response's
        ' Mensagem is kept for FinalizaTarefa.
        resultadoExportacao(cab.NumeroDeIdentificacao) = CentralCandidaturasService.EnviaCandidaturas(candidatura.CodigoMunicipio, candidatura.AnoLetivo, SharedFunctions.GetCodAgrupamento(), dados, "/api/candidaturas/AtualizaDadosDaLinhaDaCandidatura", "").Mensagem
        Me.FinalizaTarefa()
    End Sub

    Private Sub btnEnviar_Click(sender As Object, e As EventArgs) Handles btnEnviar.Click
        If Not badData() Then
            EnviaDados()
            ' Raised whether or not the send succeeded, so the listener can be notified twice when
            ' FinalizaTarefa also raised it.
            RaiseEvent AtualizaDados(candidatura)
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles ckbPreSelecionado.CheckedChanged
        ' Only user clicks act here; the programmatic assignment in PreencheDados happens while
        ' the box is not focused.
        If ckbPreSelecionado.Focused = True Then
            ' Unchecking an existing pre-selection asks for confirmation; answering no runs
            ' cancela, which puts the tick back.
            If candidatura.ColocadaPorForcaMaior Then
                MyMsg.YN("Deseja remover a pré-seleção?", AddressOf RemoverMarcacao, AddressOf cancela)
            Else
                If ordemMenor IsNot Nothing AndAlso ordemMenor.Any Then
                    ' For example, a lowest OrdemPreferencia of 1 among ordemMenor and 3 on this
                    ' line triggers the warning and nothing is sent.
                    If ordemMenor.Min(Function(x) x.OrdemPreferencia) < candidatura.OrdemPreferencia Then
                        MyMsg.W("Não é possível marcar esta opção, uma vez que existe pelo menos uma escola com ordem de preferência maior")
                        Return
                    End If
                End If
                Me.MarcaColocacao(candidatura.Id, True)
            End If
        End If
    End Sub

    Private Sub cancela()
        ' The handler is detached so that restoring the tick does not re-enter the confirmation
        ' flow.
        RemoveHandler ckbPreSelecionado.CheckedChanged, AddressOf CheckBox1_CheckedChanged
        ckbPreSelecionado.Checked = True
        AddHandler ckbPreSelecionado.CheckedChanged, AddressOf CheckBox1_CheckedChanged
    End Sub

    Private Sub RemoverMarcacao()
        MarcaColocacao(candidatura.Id, False)
    End Sub

    ''' <summary>
    ''' Sends the flag through CandidaturasController. Only on success is the local line updated and
    ''' the listener notified; on failure the stored flag stays as it was.
    ''' </summary>
    Private Sub MarcaColocacao(idLinha As Integer, colocado As Boolean)
        Dim controller As New CandidaturasController
        If controller.MarcaColocacao(idLinha, colocado) Then
            Dim s As String = "Remoção da pré-seleção da linha de candidatura feita com sucesso."
            If (colocado) Then s = "Pré-seleção da linha de candidatura feita com sucesso."
            MyMsg.W(s)
            candidatura.ColocadaPorForcaMaior = colocado
            RaiseEvent AtualizaDados(candidatura)
        Else
            MyMsg.W("Não foi possível comunicar com a central do município")
        End If
        ' Runs after both outcomes, so the marker change never leaves the form flagged as having
        ' unsaved edits.
        dirtyWarning.IsInEditMode = False
    End Sub

    ''' <summary>
    ''' Clicking the panel also opens the search. The popup calls RecebeIrmaos with the chosen
    ''' siblings before it closes.
    ''' </summary>
    Private Sub btPesquisa_Click(sender As Object, e As EventArgs) Handles btPesquisa.Click, Panel1.Click
        Using popup = New JPesquisaIrmaos()
            popup.Populate(cab, candidatura, AddressOf RecebeIrmaos)
            popup.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Replaces rather than merges the names, year boxes and process numbers. TemIrmaosNaEscola on
    ''' the line is only recalculated at the next send.
    ''' </summary>
    Private Sub RecebeIrmaos(irmaos As List(Of Irmao))
        txtNomeIrmao.Text = String.Join("; ", irmaos.Select(Function(x) x.Nome))
        Dim anos = irmaos.Select(Function(x) x.Ano).ToList
        For Each ctrl As Control In FlowLayoutPanel1.Controls
            Dim ck = TryCast(ctrl, CheckBox)
            If Not ck Is Nothing Then
                Dim ano = ck.Name.Replace("ckb", "")
                ck.Tag = ano & ","
                If ano.ToLower = "pre" Then
                    ' The Pre box is checked when any sibling year is P3, P4, P5 or P6; every
                    ' other box needs an exact match, so a sibling year "7" checks only ckb7.
                    ck.Checked = anos.Contains("P3") Or anos.Contains("P4") Or anos.Contains("P5") Or anos.Contains("P6")
                Else
                    ck.Checked = anos.Contains(ano)
                End If
            End If
        Next
        candidatura.ProcessosDosIrmaos = irmaos.Select(Function(x) x.Processo).ToList
    End Sub
End Class
