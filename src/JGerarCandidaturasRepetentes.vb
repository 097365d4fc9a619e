' Builds a grid of students who did not pass in the previous school year so the user can tick them
' and submit new applications for the chosen curricular year. Populate fills the year list and
' loads the IDs that already have an application. PreencheDG then marks those students as invalid
' and applies the text filter. CriaCandidaturas copies the ticked rows' applications into a field
' and runs EnviaCandidaturas through a progress bar. When that task ends, ShowResult summarises
' the service's per-item replies and calls the refresh action given to Populate.
Imports EnsinoBasico
Imports Gizmox.WebGUI.Forms
Imports InovarSisoDal
Imports InovarSisoDal.CentralCandidaturas
Imports TaskBar

Public Class JGerarCandidaturasRepetentes
    Inherits InovarMais.Core.Web.FormBase

    ' Variáveis a preencher durante a execução da janela
    Private Const marcaAguaPesquisa As String = "Procurar por nome, processo ou NIF (se vários itens, separar por espaço)"
    ''' <summary>
    ''' Identification numbers that already have a non-excluded application or belong to a leaving
    ''' student. It is rebuilt on each year change, not when the filter is applied, and may hold
    ''' duplicates, which Contains tolerates.
    ''' </summary>
    Private lIDsComCandidatura As List(Of String)
    ''' <summary>
    ''' Set by Populate and invoked after every submission, so Populate must run before the first
    ''' submission finishes.
    ''' </summary>
    Private _refreshMenu As Action
    Private PBar As ProgrBar
    ''' <summary>
    ''' Filled by the background task and read by ShowResult once the progress bar reports
    ''' completion.
    ''' </summary>
    Private resultadoExportacao As Dictionary(Of String, String)
    ''' <summary>
    ''' Applications ticked for sending, snapshotted before the task starts so EnviaCandidaturas
    ''' does not read the grid.
    ''' </summary>
    Private lCand As List(Of CandidaturaCab)

    Public Sub Populate(pkAno As Integer, refreshMenu As Action)

        _refreshMenu = refreshMenu

        '+++++++++++++++++++++++++++++++++++++++++
        '*** Carrega dropdown de anos lectivos ***

        Dim lAno As List(Of Tuple(Of Integer, String)) = CentralCandidaturasService.AnosCurriculares()

        RemoveHandler cmbAno.SelectedIndexChanged, AddressOf Me.cmbAno_SelectedIndexChanged

        With cmbAno
            .DisplayMember = "Item2"
            .ValueMember = "Item1"
            .DataSource = lAno
            .SelectedValue = pkAno
        End With

        AddHandler cmbAno.SelectedIndexChanged, AddressOf Me.cmbAno_SelectedIndexChanged

        LoadCandidaturas()

    End Sub

    Private Sub ShowMsg()
        ' *********************************************************************************************
        ' Data de Criação: 05/02/2024
        ' *********************************************************************************************
        ' Descrição:
        'PMT-32
        MyMsg.W("ATENÇÃO!" & Environment.NewLine & "Apenas alunos com averbamento preenchido serão apresentados nesta janela. Garanta que os averbamentos estão devidamente calculados antes de gerar a candidatura.")
    End Sub

    Private Sub cmbAno_SelectedIndexChanged(sender As Object, e As EventArgs)

        LoadCandidaturas()

    End Sub

    Private Sub LoadCandidaturas()

        '++++++++++++++++++++++++++++++++++++++++++++
        '*** Vai buscar a lista de candidaturas ***

        Dim idAno As Integer = cmbAno.SelectedValue
        ' A year of 0 means nothing usable is selected, so the grid is only emptied.
        If idAno = 0 Then
            DG.Clear()
            Exit Sub
        End If
        Dim sCtr As New CandidaturasController
        ' This local list is separate from the lCand field used for submission.
        Dim lCand As List(Of CandidaturaCab) = sCtr.getCandidaturas(idAno)
        lCand.RemoveAll(Function(x) x.ExcluidaDaSeriacao)

        Dim alunosQueSaem As New AlunosQueSaemController
        Dim lAluno As List(Of AlunosQueSaemController.AlunoQueSai) = alunosQueSaem.GetAlunosQueSaem(idAno)

        lIDsComCandidatura = lCand.Select(Function(x) x.NumeroDeIdentificacao).Distinct().ToList()
        lIDsComCandidatura.AddRange(lAluno.Select(Function(x) x.cabecalhoCentral.NumeroDeIdentificacao).Distinct().ToList())

        PreencheDG(idAno)

        ' The warning about records needing a note only appears for year identifiers above 5; the
        ' same check is repeated in ckbAll_CheckedChanged.
        If idAno > 5 Then
            ShowMsg()
        End If

    End Sub

    Private Sub PreencheDG(idAno As Integer)
        DG.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True

        DG.Clear()

        ' The source is the previous school year (central year minus 1) for the current school
        ' group, sorted by student name. Each tuple carries validity, reason and application.
        For Each dr As Tuple(Of Boolean, String, CandidaturaCab) In CentralCandidaturasService.DaCandidaturasAlunosReprovados(SharedFunctions.GetAnoLetivoCentral - 1, SharedFunctions.GetCodAgrupamento, idAno).OrderBy(Function(x) x.Item3.NomeAluno)

            Dim cand As CandidaturaCab = dr.Item3
            Dim isValido As Boolean = dr.Item1
            Dim motivo As String = dr.Item2
            Dim anoSelCurricular As Integer


            ' An existing application overrides whatever validity the service returned, replacing
            ' its reason.
            If lIDsComCandidatura.Contains(cand.NumeroDeIdentificacao) Then
                isValido = False
                motivo = "Aluno com candidatura no portal com o n.º de identificação: " & cand.NumeroDeIdentificacao
            End If

            anoSelCurricular = cand.LinhasCandidatura.FirstOrDefault().AnoCurricular

            ' Rows are kept if the student is flagged as repeating, or if the first line's
            ' curricular year is anything other than 16.
            If cand.Repetente OrElse anoSelCurricular <> 16 Then
                '------ Filtro -----
                ' A lista é montada sem filtros, e depois são eliminadas as linhas que não contêm informação pesquisada
                Dim txtAnoCurricular As String = ""
                ' Prepara texto do ano curricular, para pesquisa
                If anoSelCurricular > 0 Then
                    Dim AnoCurTxt = CentralCandidaturasService.AnosCurriculares.FirstOrDefault(Function(x) x.Item1 = anoSelCurricular)
                    If AnoCurTxt IsNot Nothing Then txtAnoCurricular = AnoCurTxt.Item2
                End If

                ' The placeholder text counts as an empty filter. Matching is by exact whole
                ' token, not substring: the filter "silva 123" keeps a student with the name word
                ' SILVA or process 123, but not one named SILVANA.
                If Not String.IsNullOrEmpty(txtFiltro.Text) AndAlso txtFiltro.Text.Trim <> marcaAguaPesquisa Then
                    Dim lxxFilter As List(Of String) = InovarMais.Core.Extensions.StringExt.StripAccents(txtFiltro.Text.ToUpper).Split(" ").ToList()
                    lxxFilter.RemoveAll(Function(x) x.Trim = "")
                    ' Nome, nº processo, nº identificação e ano eurricular
                    Dim lxxAluno As New List(Of String)
                    lxxAluno.AddRange(InovarMais.Core.Extensions.StringExt.StripAccents(cand.NomeAluno).ToUpper.Split(" "))
                    lxxAluno.Add(cand.Processo.ToString)
                    lxxAluno.Add(cand.NumeroDeIdentificacao.ToUpper)
                    lxxAluno.Add(txtAnoCurricular.ToUpper)
                    ' Se não houver interseção cancela o add
                    If Not lxxAluno.Intersect(lxxFilter).Any Then Continue For
                End If
                '-------------------

                Dim strRepetente As String = "NA"
                ' Below curricular year 5 the repeating column shows "NA" rather than Sim/Não.
                If anoSelCurricular >= 5 Then
                    strRepetente = If(cand.Repetente, "Sim", "Não")
                End If

                Dim NomeAlunoDG As String = cand.NomeAluno
                If Not isValido Then
                    NomeAlunoDG &= Environment.NewLine & "     * " & motivo
                End If
                ' Column order must match the grid's columns: process, ID, name (with reason),
                ' repeating.
                DG.Rows.Add(
                    {cand.Processo,
                    cand.NumeroDeIdentificacao,
                    NomeAlunoDG,
                    strRepetente})
                ' Tag
                DG.LastRow.Tag = cand

                ' Invalid rows get a read-only, red checkbox so they cannot be ticked by hand or
                ' by ckbAll.
                If Not isValido Then
                    DG.LastRow().Cells(ckbSelect.Index).ReadOnly = True
                    DG.LastRow().Cells(ckbSelect.Index).Style.BackColor = Color.Red
                End If
            End If
        Next

        DG.AutoResizeRows()

    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        MyMsg.YN("Confirma a criação das candidaturas?", AddressOf CriaCandidaturas)
    End Sub

    Private Sub CriaCandidaturas()

        ' The completion callback must be registered before RunTask, because ShowResult is what
        ' reports the outcome and refreshes the menu.
        PBar = New ProgrBar("CentralM_ImportaPortalEscolas", False, True)
        PBar.SetTitle("A enviar candidaturas...")
        PBar.Terminou(Sub()
                          Me.ShowResult()
                      End Sub)
        PBar.ProgressBarValueChanged(AddressOf Me.ProgressBarValueChanged)
        PBar.DataReceived(AddressOf Me.DataReceived)


        lCand = New List(Of CandidaturaCab)
        ' Reset so a previous run's replies never show if the new task fails before assigning.
        resultadoExportacao = New Dictionary(Of String, String)


        For Each row As DataGridViewRow In DG.Rows
            ' Only ticked rows are sent; the Tag holds the CandidaturaCab set in PreencheDG.
            If row.Cells(ckbSelect.Index).Value Then
                lCand.Add(row.Tag)
            End If
        Next


        Try
            ' The catch covers only exceptions thrown by the RunTask call itself on this thread.
            PBar.RunTask(AddressOf Me.EnviaCandidaturas)
        Catch ex As Exception
            MyMsg.W(ex.ToString)
        End Try

    End Sub

    Private Sub EnviaCandidaturas()
        ' The progress bar is handed to the service so it can report progress while sending.
        resultadoExportacao = CentralCandidaturasService.EnviaCandidaturasV2(SharedFunctions.GetCodMunicipio(), SharedFunctions.GetCodAgrupamento(), lCand, SharedFunctions.GetAnoLetivoCentral, SessionHelper.Username, PBar)
    End Sub

    Private Sub ProgressBarValueChanged(sender As Object, e As MProgressValueEventArgs)

    End Sub

    Private Sub DataReceived(sender As Object, e As MDataReceivedEventArgs)

    End Sub

    Private Sub ShowResult()
        MyMsg.W(TrataResultadoExportacao(resultadoExportacao))

        _refreshMenu.Invoke()
    End Sub

    ''' <summary>
    ''' Takes one reply per key. Case-insensitive "sucesso" or "gravadas" counts as success;
    ''' anything else is listed as "key - value". For example, {A: "Gravadas", B: "Erro"} gives
    ''' "...sucesso : 1" followed by a separator block and "B - Erro".
    ''' </summary>
    Private Function TrataResultadoExportacao(resultadoExportacao As Dictionary(Of String, String)) As String

        Dim txt As String

        ' An empty dictionary means nothing was sent, including when no row was ticked.
        If resultadoExportacao.Count = 0 Then
            Return "Não existem candidaturas a enviar."
        End If


        '' trata resultado exportação
        Dim erros As String = ""
        Dim cntSucesso As Integer = 0
        Dim RelErro As New System.Text.StringBuilder

        For Each item In resultadoExportacao
            If item.Value.Trim.ToLower.Contains("sucesso") OrElse
            item.Value.Trim.ToLower.Contains("gravadas") Then
                cntSucesso += 1
            Else
                erros &= item.Key & " - " & item.Value & vbCrLf
            End If
        Next

        txt = "Candidaturas enviadas com sucesso : " & cntSucesso

        If erros <> "" Then
            RelErro.AppendLine("")
            RelErro.AppendLine("")
            RelErro.AppendLine("##############################")
            RelErro.AppendLine("")
            RelErro.AppendLine("")
            RelErro.AppendLine("")
            RelErro.AppendLine("")
            RelErro.AppendLine(erros)
        End If

        Return txt & RelErro.ToString
    End Function


    ''' <summary>
    ''' Also triggered by Enter in the filter box. It only rebuilds the grid from current data,
    ''' without refreshing the existing-application IDs.
    ''' </summary>
    Private Sub btnFiltro_Click(sender As Object, e As EventArgs) Handles btnFiltro.Click, txtFiltro.EnterKeyDown

        Dim idAno As Integer = cmbAno.SelectedValue

        If idAno = 0 Then
            DG.Clear()
            Exit Sub
        End If

        PreencheDG(idAno)

    End Sub

    Private Sub btnLimpar_Click(sender As Object, e As EventArgs) Handles btnLimpar.Click

        ' Restoring the placeholder makes PreencheDG skip filtering.
        txtFiltro.Text = marcaAguaPesquisa

        Dim idAno As Integer = cmbAno.SelectedValue

        If idAno = 0 Then
            DG.Clear()
            Exit Sub
        End If

        PreencheDG(idAno)

    End Sub

    Private Sub ckbAll_CheckedChanged(sender As Object, e As EventArgs) Handles ckbAll.CheckedChanged
        ' The grid is hidden during the bulk update so it is not redrawn for every row.
        DG.Visible = False
        For Each row As DataGridViewRow In DG.Rows
            ' Read-only rows stay unticked, as a click on them leaves them.
            row.Cells(ckbSelect.Index).Value = ckbAll.Checked AndAlso Not row.Cells(ckbSelect.Index).ReadOnly
        Next
        DG.Visible = True

        Dim idAno As Integer = cmbAno.SelectedValue
        If ckbAll.Checked AndAlso idAno > 5 Then
            ShowMsg()
        End If

    End Sub

End Class
