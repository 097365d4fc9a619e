' Event handlers of the candidature form copy what the user edits into the shared candidatura
' object and send it to the municipal central through CentralCandidaturasService or
' CandidaturasController. Saving runs from btnGuardar_Click to EnviaDados, which uploads or
' deletes the shared attachment, posts the header and, on HTTP OK, clears dirtyWarning and raises
' AtualizaCandidatura. dirtyWarning.IsInEditMode is the shared flag that blocks closing and
' decides whether the work address is copied before the influence-area dialog opens. Checkbox
' handlers that change their own checkbox detach themselves first, so the change does not run them
' again. Actions that add lines rerun JMunicipiosFichaDeCandidatura_Load to redraw the form.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarDal
Imports InovarSisoDal
Imports InovarSisoDal.CentralCandidaturas
Imports System.IO
Imports System.Drawing
Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarMais.Core
Imports System.Net
Imports InovarAlunos.Commons
Imports EnsinoBasico

Partial Public Class JMunicipiosFichaDeCandidatura
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Rebuilds the school list for the newly chosen group, then recomputes the conditional
    ''' buttons, since GereCondicional compares the selected group with the session's group.
    ''' </summary>
    Private Sub cmbAgrupamento_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbAgrupamento.SelectedValueChanged

        PreencheCMBEscolas()
        If CInt(cmbAgrupamento.SelectedValue) = 999999 Then 'agrupamento nao pertencente ao concelho
            ' Index 1 is chosen so that the school check in btnGuardar_Click, which rejects index
            ' 0 or less, passes.
            cmbEscola.SelectedIndex = 1 ' "..."
        End If

        GereCondicional()

    End Sub

    ''' <summary>
    ''' Closing with unsaved edits is cancelled and a yes/no prompt is shown instead; answering yes
    ''' calls Fecha.
    ''' </summary>
    Private Sub JMunicipiosFichaDeCandidatura_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If dirtyWarning.IsInEditMode Then
            MyMsg.YN("Os dados não foram guardados." & vbCrLf & "Deseja sair sem gravar?", AddressOf Fecha, Nothing)
            e.Cancel = True
        End If
    End Sub

    Private Sub Fecha()
        ' The flag must be cleared before Close, or FormClosing would cancel the close and prompt
        ' again.
        dirtyWarning.IsInEditMode = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' The guardian's residence locality follows the pupil's only when both postal code boxes hold
    ''' exactly the same text.
    ''' </summary>
    Private Sub txtLocalidadeAluno_Leave(sender As Object, e As EventArgs) Handles txtLocalidadeAluno.Leave
        If txtCodPostalAluno.Text = txtCodPostalResidenciaEE.Text Then
            txtLocalidadeResidenciaEE.Text = txtLocalidadeAluno.Text
        End If
    End Sub

#Region "Areas de influencia"

    ''' <summary>
    ''' While editing, the guardian's work address typed on the form is pushed into candidatura so
    ''' the influence-area editor, which receives candidatura, sees unsaved values. Kinship codes 1
    ''' and 2 open the editor directly; any other code first shows JConfirmacaoAreas, which is
    ''' handed OpenAreasInfluencia to call back.
    ''' </summary>
    Private Sub btnAreaInfluencia_Click(sender As Object, e As EventArgs) Handles btnAreaInfluencia.Click
        If dirtyWarning.IsInEditMode Then
            candidatura.LocalidadeTrabalhoEncEduc = txtLocalidadeEmpregoEE.Text
            candidatura.CodigoPostalTrabalhoEncEduc = txtCodPostalEmpregoEE.Text
            candidatura.MoaradaTrabalhoEncEduc = txtMoradaEmpregoEE.Text
        End If
        If candidatura.ParentescoEncEduc.IsIn(1, 2) Then
            OpenAreasInfluencia()
        Else
            Using f = New JConfirmacaoAreas()
                f.Populate(AddressOf OpenAreasInfluencia)
                f.ShowDialog()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The editor works on candidatura and reports changes through AtualizaAreas, which replaces
    ''' this form's object with the one it receives; this form's edit permission is passed on.
    ''' </summary>
    Private Sub OpenAreasInfluencia()
        Using f As New JEditarAreasInfluencia
            f.PopulateForm(candidatura)
            AddHandler f.AtualizaAreas, AddressOf AtualizaAreas
            f.CentralPermiteEdicao = CentralPermiteEdicao
            f.ShowDialog()
        End Using
    End Sub

    Private Sub AtualizaAreas(_candidatura As CandidaturaCab)
        candidatura = _candidatura
    End Sub

#End Region

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click

        ' The school check applies only when both combos are enabled and a group past index 0 is
        ' chosen; with no group chosen, saving goes ahead without a school.
        If cmbAgrupamento.Enabled Then
            If cmbAgrupamento.SelectedIndex > 0 Then
                If cmbEscola.Enabled Then
                    If cmbEscola.SelectedIndex <= 0 Then
                        MyMsg.W("Tem de escolher a escola de frequência do ano anterior")
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' Index 0 of the reason list counts as no reason, so an excluded candidature with index 0
        ' is not sent; otherwise EnviaDados runs with enviaExclusao True.
        If ckbExcluirDaSeriacao.Visible AndAlso ckbExcluirDaSeriacao.Checked AndAlso cmbMotivoDaExclusao.SelectedIndex = 0 Then
            MyMsg.W("Tem de selecionar uma justificação para excluir a candidatura." & vbCrLf & "Candidaturas excluídas não serão colocadas pela central.")
        Else
            EnviaDados(True)
        End If

    End Sub

    ''' <summary>
    ''' Copies the checkboxes and combos into candidatura, builds a DadosDoCabecalho from both and
    ''' posts it. With enviaExclusao False, the exclusion fields of candidatura keep their old
    ''' values but are still sent.
    ''' </summary>
    Public Sub EnviaDados(enviaExclusao As Boolean)

        candidatura.NeeCei = ckbCEI.Checked
        candidatura.MilitarAtivoEncEduc = ckbMilitar.Checked
        candidatura.NeeReduzTurma = CKBReduzTurma.Checked
        candidatura.PaisEstudantesMenores = CKBPaisMenoresEEstudantes.Checked
        candidatura.Repetente = ckbRepetente.Checked
        candidatura.CandidaturaTardia = ckbTardia.Checked
        candidatura.EscalaoAbonoFamilia = CInt(cmbAbonoFam.SelectedValue)
        If enviaExclusao AndAlso ckbExcluirDaSeriacao.Visible Then
            candidatura.ExcluidaDaSeriacao = ckbExcluirDaSeriacao.Checked
            ' The justification is the displayed text of the chosen reason, or empty when the
            ' candidature is not excluded.
            candidatura.JustificacaoDaExclusao = If(candidatura.ExcluidaDaSeriacao, cmbMotivoDaExclusao.GetItemText(cmbMotivoDaExclusao.SelectedItem), "")
        End If

        Dim codigoEscolaAnoAnterior As Integer = 0
        Dim codigoAgrupamentoAnoAnterior = 0

        ' The stored previous-year codes are kept when either combo is disabled or either
        ' selection is 0; otherwise both come from the combos and are written back into
        ' candidatura. For example, group 0 keeps the stored codes even if a school was picked.
        If (Not cmbAgrupamento.Enabled OrElse Not cmbEscola.Enabled) OrElse CInt(cmbAgrupamento.SelectedValue) = 0 OrElse CInt(cmbEscola.SelectedValue) = 0 Then
            codigoAgrupamentoAnoAnterior = candidatura.CodigoAgrupamentoAnoAnterior
            codigoEscolaAnoAnterior = candidatura.CodigoEscolaAnoAnterior
        Else
            codigoEscolaAnoAnterior = CInt(cmbEscola.SelectedValue)
            candidatura.CodigoEscolaAnoAnterior = CInt(cmbEscola.SelectedValue)
            codigoAgrupamentoAnoAnterior = CInt(cmbAgrupamento.SelectedValue)
            candidatura.CodigoAgrupamentoAnoAnterior = CInt(cmbAgrupamento.SelectedValue)
        End If

        Dim dadosCandidatura As New DadosDoCabecalho()
        dadosCandidatura.MilitarAtivoEncEduc = ckbMilitar.Checked
        dadosCandidatura.NumeroDeIdentificacao = candidatura.NumeroDeIdentificacao
        dadosCandidatura.AnoLetivo = candidatura.AnoLetivo
        dadosCandidatura.CodigoAgrupamento = codigoAgrupamentoAnoAnterior
        dadosCandidatura.CodigoEscola = codigoEscolaAnoAnterior
        dadosCandidatura.CodigoMunicipio = candidatura.CodigoMunicipio
        ' The curricular year sent is the highest among the lines, so at least one line is needed,
        ' as Max of an empty sequence throws.
        dadosCandidatura.AnoCurricular = (From x In candidatura.LinhasCandidatura Select x.AnoCurricular).Max
        dadosCandidatura.NEECEI = ckbCEI.Checked
        dadosCandidatura.ReduzTurma = CKBReduzTurma.Checked
        dadosCandidatura.PaisMenoresEEstudantes = CKBPaisMenoresEEstudantes.Checked
        dadosCandidatura.Repetente = ckbRepetente.Checked
        dadosCandidatura.Proveniencia = cmbProveniencia.Text
        ' The sending group is the session's group, not the one selected on the form.
        dadosCandidatura.CodigoAgrupamentoMISIEnvio = SharedFunctions.GetCodAgrupamento()
        dadosCandidatura.ExcluidaDaSeriacao = candidatura.ExcluidaDaSeriacao
        dadosCandidatura.JustificacaoDaExclusao = candidatura.JustificacaoDaExclusao
        dadosCandidatura.CandidaturaTardia = candidatura.CandidaturaTardia
        dadosCandidatura.EEDelegadoNaoResidente = candidatura.EncarregadoDelegadoNaoResidente
        dadosCandidatura.EscalaoAbonoFamilia = candidatura.EscalaoAbonoFamilia
        dadosCandidatura.Processo = candidatura.Processo

        ' The attachment (the proof of a reduced class or of a CEI, which share it) is uploaded
        ' only when a file was picked on this form. Unticking both deletes the server copy. Both
        ' happen before the header is sent and do not depend on its result.
        If (CKBReduzTurma.Checked OrElse ckbCEI.Checked) AndAlso Not String.IsNullOrEmpty(nomeFicheiroRTP) Then
            CentralCandidaturasService.EnviaAnexoRTP(candidatura.Id, ficheiroRTP, nomeFicheiroRTP, "/api/candidaturas/SaveRTP")
        End If
        ' With both boxes unticked, the delete request is sent on every save, whether or not an
        ' attachment exists.
        If Not CKBReduzTurma.Checked AndAlso Not ckbCEI.Checked Then
            CentralCandidaturasService.DeleteAnexoRTP("/api/candidaturas/DeleteRTP/{0}".FormatWith(candidatura.Id))
        End If

        Dim resp = CentralCandidaturasService.EnviaCandidaturas(Of DadosDoCabecalho)(candidatura.CodigoMunicipio, candidatura.AnoLetivo, candidatura.CodigoAgrupamentoMISIEnvio, dadosCandidatura, "/api/candidaturas/AtualizaDadosCandidatura", "")
        ' Any status other than OK leaves the edit flag set and shows no message here.
        If resp.Status = HttpStatusCode.OK Then
            dirtyWarning.IsInEditMode = False
            RaiseEvent AtualizaCandidatura(candidatura)
            MyMsg.W("Candidatura atualizada com sucesso.")
        End If

    End Sub

    Private Sub AvisoFechado(sender As Object, e As Gizmox.WebGUI.Forms.FormClosedEventArgs)
        Fecha()
    End Sub

    Private Sub btnCei_Click(sender As Object, e As EventArgs) Handles btnCei.Click
        MyMsg.W(ToolTip1.GetToolTip(btnCei))
    End Sub

    Private Sub ckbValidada_CheckedChanged(sender As Object, e As EventArgs) Handles ckbValidada.CheckedChanged
        EnviaEstado()
    End Sub

    ''' <summary>
    ''' On success, only lines of the session's group get the new Validada value before listeners
    ''' are told. On failure the checkbox is flipped back with its handler detached, so the revert
    ''' is not sent as a new change.
    ''' </summary>
    Private Sub EnviaEstado()
        Dim ctl = New CandidaturasController()
        If ctl.MarcaCandidatura(candidatura.Id, ckbValidada.Checked) Then
            For Each x In candidatura.LinhasCandidatura
                If x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento() Then
                    x.Validada = ckbValidada.Checked
                End If
            Next
            RaiseEvent AtualizaCandidatura(candidatura)
        Else
            MyMsg.W("Não foi possível comunicar com a central do município")
            RemoveHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged
            ckbValidada.Checked = Not ckbValidada.Checked
            AddHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged
        End If
    End Sub

    Private Sub btnAdiarIngresso_Click(sender As Object, e As EventArgs) Handles btnAdiarIngresso.Click
        MyMsg.YN("Ao adiar o ingresso serão invalidadas as linhas ao 1.º ano e adicionada, se não presente, uma linha para o JI que o candidato já frequenta." & Environment.NewLine & Environment.NewLine & "Deseja adiar o ingresso?", AddressOf ConverterCandidatura, Nothing)
    End Sub

    ''' <summary>
    ''' After the central converts the candidature, it is reloaded by id and the form closes;
    ''' listeners then get the server's copy, not this form's object.
    ''' </summary>
    Private Sub ConverterCandidatura()
        CentralCandidaturasService.EnviaAdiarIngresso(candidatura.ID)

        Dim cc As New CandidaturasController
        Dim cand = cc.getCandidaturaByID(candidatura.ID)
        Me.Close()
        Me.Dispose()
        RaiseEvent AtualizaCandidatura(cand)
    End Sub

    Private Sub ckbExcluirDaSeriacao_CheckedChanged(sender As Object, e As EventArgs) Handles ckbExcluirDaSeriacao.CheckedChanged
        ' Unticking resets the reason to index 0; ticking loads the reasons the first time.
        cmbMotivoDaExclusao.Enabled = ckbExcluirDaSeriacao.Checked
        If ckbExcluirDaSeriacao.Checked Then
            PreencheMotivosDaExclusao()
        Else
            cmbMotivoDaExclusao.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Fills the list only while it is empty. Each reason is both key and value, so SelectedValue
    ''' can be set from the saved justification text; a saved text not in the list leaves index 0
    ''' selected.
    ''' </summary>
    Private Sub PreencheMotivosDaExclusao()
        If Not cmbMotivoDaExclusao.Items.Any() Then
            Dim lst = CandidaturasController.GetListaDeJustificacoesExclusao(False)

            Dim s = New DataTable()
            s.SetStructure(Of String, String)()
            lst.ForEach(Sub(x) s.AddRow(x, x))

            cmbMotivoDaExclusao.SetDataSource(s, "Key", "Value")
            cmbMotivoDaExclusao.TrySetAutoDropDownWidth()
            cmbMotivoDaExclusao.SelectedIndex = 0
            If lst.Contains(candidatura.JustificacaoDaExclusao) Then
                cmbMotivoDaExclusao.SelectedValue = candidatura.JustificacaoDaExclusao
            End If
        End If
    End Sub

    Private Sub OpenFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' Reads the posted file into ficheiroRTP and keeps only its bare name. The box is ticked
        ' with its handler detached, since the handler would otherwise untick it and reopen the
        ' dialog.
        Dim f As Gizmox.WebGUI.Common.Resources.HttpPostedFileHandle = OpenFileDialog1.Files(0)
        Using streamDocumento As FileStream = New FileStream(f.FileName, FileMode.Open)
            ficheiroRTP = streamDocumento.ToByteArray(8192)
            nomeFicheiroRTP = Path.GetFileName(f.PostedFileName)
            RemoveHandler CKBReduzTurma.CheckedChanged, AddressOf CKBReduzTurma_CheckedChanged
            CKBReduzTurma.Checked = True
            lblRTP.Visible = True
            AddHandler CKBReduzTurma.CheckedChanged, AddressOf CKBReduzTurma_CheckedChanged
        End Using
    End Sub
    ''' <summary>
    ''' Same as OpenFileDialog1_FileOk but for the CEI box; both write ficheiroRTP and
    ''' nomeFicheiroRTP, so the last file picked in either dialog is the one uploaded.
    ''' </summary>
    Private Sub OpenFileDialog3_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog3.FileOk
        Dim f As Gizmox.WebGUI.Common.Resources.HttpPostedFileHandle = OpenFileDialog3.Files(0)
        Using streamDocumento As FileStream = New FileStream(f.FileName, FileMode.Open)
            ficheiroRTP = streamDocumento.ToByteArray(8192)
            nomeFicheiroRTP = Path.GetFileName(f.PostedFileName)
            RemoveHandler ckbCEI.CheckedChanged, AddressOf ckbCEI_CheckedChanged
            ckbCEI.Checked = True
            lblRTP.Visible = True
            AddHandler ckbCEI.CheckedChanged, AddressOf ckbCEI_CheckedChanged
        End Using
    End Sub

    ''' <summary>
    ''' A file picked during this session is sent from memory; otherwise the stored copy is fetched
    ''' from the central, and an empty name in the reply counts as not found.
    ''' </summary>
    Private Sub lblRTP_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblRTP.LinkClicked
        If ficheiroRTP IsNot Nothing AndAlso ficheiroRTP.Length > 0 Then
            SendFile(ficheiroRTP, nomeFicheiroRTP)
        Else
            Dim resp = CentralCandidaturasService.GetFile("/api/candidaturas/GetRTP/{0}".FormatWith(candidatura.Id))
            If String.IsNullOrEmpty(resp.Item1) Then
                MyMsg.W("Não foi possivel recuperar o anexo. Por favor submeta-o novamente (usando o visto correspondente).")
            Else
                SendFile(resp.Item2, resp.Item1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ticking is undone at once and the file dialog opens; the box becomes ticked only in
    ''' OpenFileDialog1_FileOk once a file is chosen. When the session municipality code is 1503,
    ''' the tick stays and no file is asked for. Unticking hides the attachment link.
    ''' </summary>
    Private Sub CKBReduzTurma_CheckedChanged(sender As Object, e As EventArgs)
        If CKBReduzTurma.Checked Then
            If SessionHelper.CodigoMunicipio <> 1503 Then
                RemoveHandler CKBReduzTurma.CheckedChanged, AddressOf CKBReduzTurma_CheckedChanged
                CKBReduzTurma.Checked = False
                AddHandler CKBReduzTurma.CheckedChanged, AddressOf CKBReduzTurma_CheckedChanged
                OpenFileDialog1.Title = "Anexar comprovativo da sinalização"
                OpenFileDialog1.ShowDialog()
            End If
        Else
            lblRTP.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Same flow as CKBReduzTurma_CheckedChanged, using OpenFileDialog3 for the CEI box.
    ''' </summary>
    Private Sub ckbCEI_CheckedChanged(sender As Object, e As EventArgs)
        If ckbCEI.Checked Then
            If SessionHelper.CodigoMunicipio <> 1503 Then
                RemoveHandler ckbCEI.CheckedChanged, AddressOf ckbCEI_CheckedChanged
                ckbCEI.Checked = False
                AddHandler ckbCEI.CheckedChanged, AddressOf ckbCEI_CheckedChanged
                OpenFileDialog3.Title = "Anexar comprovativo da sinalização"
                OpenFileDialog3.ShowDialog()
            End If
        Else
            lblRTP.Visible = False
        End If
    End Sub

    Private Sub pnlAnotacao_Click(sender As Object, e As EventArgs) Handles pnlAnotacao.Click

    End Sub
    ''' <summary>
    ''' The central creates the conditional line. Its school name is filled in only when the
    ''' returned school list contains its code, then the line is added locally and the load handler
    ''' redraws the form.
    ''' </summary>
    Private Sub btCondicional_Click(sender As Object, e As EventArgs) Handles btCondicional.Click
        Dim linha = CentralCandidaturasService.CriaLinhaCondicional(candidatura.ID, "")
        Dim escola = CentralCandidaturasService.DaEscolas(New List(Of Integer) From {linha.CodigoEscola}).Find(Function(x) x.CODIGO = linha.CodigoEscola)
        If escola IsNot Nothing Then
            linha.NomeEscola = escola.Nome
        End If
        candidatura.LinhasCandidatura.Add(linha)
        Me.JMunicipiosFichaDeCandidatura_Load(Me, Nothing)
    End Sub

    ''' <summary>
    ''' The first-year conditional button shows only when the number of lines is not 6, no line is
    ''' for year 1, the session's group is selected, and CalculaIdade gives 5 for 15 September of
    ''' the central year but another value for 1 January of the next year. Results of 5 and 6 show
    ''' it; 5 and 5 hide it.
    ''' </summary>
    Private Sub GereCondicional()
        Dim jaExisteAno1 = candidatura.LinhasCandidatura.Any(Function(x) x.AnoCurricular = 1)
        Dim mesmoAgrupamento = EnsinoBasico.Utils.CInteger(cmbAgrupamento.SelectedValue) = SharedFunctions.GetCodAgrupamento()
        Dim idade = (New UtilService).CalculaIdade(candidatura.DataNascimento, New DateTime(SharedFunctions.GetAnoLetivoCentral(), 9, 15))
        Dim idadeEm1Janeiro = (New UtilService).CalculaIdade(candidatura.DataNascimento, New DateTime(SharedFunctions.GetAnoLetivoCentral() + 1, 1, 1))
        Dim visibilidadeCondicional = False
        If candidatura.LinhasCandidatura.Count <> 6 Then
            If Not jaExisteAno1 Then
                If mesmoAgrupamento Then
                    If idade = 5 AndAlso idade <> idadeEm1Janeiro Then
                        visibilidadeCondicional = True
                    End If
                End If
            End If
        End If
        btCondicional.Visible = visibilidadeCondicional

        ' The secondary button needs a line with curricular year 14 and a repeating pupil. It also
        ' needs the session's group selected, a line of that group to copy and a known process number.
        Dim existeNivelSecundario = candidatura.LinhasCandidatura.Any(Function(x) x.AnoCurricular = 14) AndAlso candidatura.Repetente() AndAlso
            candidatura.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento())
        btCondicionalSecundario.Visible = False
        If existeNivelSecundario Then
            ' The button stays hidden when a line of any group in
            ' SharedFunctions.ListaAgrupamentos already has the pupil's last course, after mapping
            ' by CodigoCursoDaLinha.
            If mesmoAgrupamento AndAlso candidatura.Processo > 0 Then
                Dim ultimoCurso = CodigoCursoDaLinha(CurriculoHelper.GetUltimoCursoDoAluno(candidatura.Processo))
                Dim jaIngressouNesseCurso = candidatura.LinhasCandidatura.Any(Function(x) SharedFunctions.ListaAgrupamentos.Contains(x.CodigoAgrupamento) AndAlso x.CodigoCurso = ultimoCurso)
                btCondicionalSecundario.Visible = Not jaIngressouNesseCurso
            End If
        End If
    End Sub

    Private Shared Function CodigoCursoDaLinha(ultimoCurso As Integer) As Integer
        ' This maps the pupil's last course code to the code used on application lines.
        ' Codes not listed here are kept unchanged.
        Select Case ultimoCurso
            ' For example, 637 becomes 280 and 646 becomes 347, while 700 would come back as 700.
            Case 635
                ultimoCurso = 278 'ciencias e tecnologias
            Case 636
                ultimoCurso = 279 'cientifico humanisticos
            Case 637
                ultimoCurso = 280 'LInguas
            Case 638
                ultimoCurso = 281 'Artes visuais
            Case 639
                ultimoCurso = 340
            Case 640
                ultimoCurso = 341
            Case 641
                ultimoCurso = 342
            Case 642
                ultimoCurso = 343
            Case 643
                ultimoCurso = 344
            Case 644
                ultimoCurso = 345
            Case 645
                ultimoCurso = 346
            Case 646
                ultimoCurso = 347
        End Select
        Return ultimoCurso
    End Function

    Private Sub btCondicionalSecundario_Click(sender As Object, e As EventArgs) Handles btCondicionalSecundario.Click
        ' Copies the first line of the session's group and gives it the last course, an empty
        ' subject list and a preference one past the current highest. The course name is empty
        ' when the central returns no course for that code.
        Dim ultimoCurso = CodigoCursoDaLinha(CurriculoHelper.GetUltimoCursoDoAluno(candidatura.Processo))

        Dim linha1 = candidatura.LinhasCandidatura.FirstOrDefault(Function(x) x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento()).DeepClone()
        linha1.CodigoCurso = ultimoCurso
        linha1.NomeCurso = If(CentralCandidaturasService.CursosPorCodigo(ultimoCurso).FirstOrDefault()?.Item2, "")
        linha1.DisciplinasDesejadas = New List(Of String)
        linha1.OrdemPreferencia = (From x In candidatura.LinhasCandidatura Select x.OrdemPreferencia).Max() + 1
        candidatura.LinhasCandidatura.Add(linha1)

        ' The whole candidature, new line included, is sent as a new candidature, and then
        ' reloaded from the central by id so the form shows the server's state before it is
        ' redrawn.
        CentralCandidaturasService.EnviaCandidaturas(SharedFunctions.GetCodMunicipio(), SharedFunctions.GetAnoLetivoCentral(),
                                                 SharedFunctions.GetCodAgrupamento(), candidatura, "/api/candidaturas/NovaCandidatura", SessionHelper.Username)
        Me.candidatura = New CandidaturasController().getCandidaturaByID(candidatura.ID)
        Me.JMunicipiosFichaDeCandidatura_Load(Me, Nothing)
    End Sub

End Class
