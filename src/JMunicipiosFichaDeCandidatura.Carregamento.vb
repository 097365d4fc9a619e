' Prepares the candidature form for display by filling its lists and the schools grid from the
' `candidatura` object, then deciding whether it may be saved. On load, the school-year captions
' are set first and the dirty-warning tracking is configured but left switched off. The lookup
' combos are then filled, followed by `PreencheDados`, `GereCondicional` and the preferences grid.
' Only after all of that does the warning tracking start, so values set by code are not taken as
' user edits.
Option Explicit On
Option Strict On

Imports Gizmox.WebGUI.Forms
Imports InovarAlunos.EmbeddedResources
Imports InovarServices.EnsinoBasicoNovoModelo.SubModels
Imports InovarSisoDal.CentralCandidaturas

Partial Public Class JMunicipiosFichaDeCandidatura
    Inherits InovarMais.Core.Web.FormBase

    Private WithEvents lblIDMatricula As Label

    Public Property candidatura As CandidaturaCab

    Private Sub JMunicipiosFichaDeCandidatura_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Utilizador = SessionHelper.Username

        btnCei.BorderStyle = BorderStyle.None

        Dim ano = SharedFunctions.GetAnoLetivoCentral()
        ' Worked example: with `ano` = 2024 the labels read "2023/2024" and the title gains " PARA
        ' 2024/2025".
        Dim anoS = (ano - 1).ToString() + "/" + ano.ToString()

        Label8.Text = "Agrupamento em " & anoS
        Label9.Text = "Escola em " & anoS
        Me.Text = Me.Text + " PARA " & ano.ToString() & "/" & (ano + 1).ToString()

        dirtyWarning.SetControlsToHandlerWhenDirty({GroupBox3})
        dirtyWarning.RemoveControlToHandlerWhenDirty(ckbValidada)
        dirtyWarning.SetWarningCostumeTemplate("AlertGravarGrande")
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()

        ' Gives the fill methods below an object to read when the caller did not assign one.
        If candidatura Is Nothing Then
            candidatura = New CandidaturaCab
        End If

        ' The options group stays disabled while it is filled and is enabled again once the data
        ' and conditional logic are in place.
        grpOpcoes.Enabled = False

        preencheTipoIdent(cmbDocIdenEE)

        PreencheAgrupamentos()
        PreencheProveniencia()
        PreencheEscolas()
        PreencheEscalaoAbonoFamilia()

        PreencheDados()
        GereCondicional()

        grpOpcoes.Enabled = True
        btnAreaInfluencia.Enabled = True

        ' Edit permission is checked for the highest curricular year among the lines, for example
        ' 7 when lines have years 5 and 7. With no lines, `CentralPermiteEdicao` keeps whatever
        ' value it already had.
        If candidatura.LinhasCandidatura.Any Then
            CentralPermiteEdicao = SharedFunctions.CentralPermiteEdicao(candidatura.LinhasCandidatura.Max(Function(x As CandidaturaLinha) x.AnoCurricular))
        End If
        btnGuardar.Enabled = CentralPermiteEdicao
        ToolTip1.SetToolTip(btnGuardar, IIf(CentralPermiteEdicao, "", "Central de matriculas não está disponível para receber modificações na candidatura").ToString())
        ' Tracking is enabled last, after every programmatic change above.
        dirtyWarning.IsInEditMode = False
        dirtyWarning.SetWarningsToEnableTo(True)
    End Sub

    Private Sub UpdateAnotacao(anotacao As String)
        candidatura.Anotacoes = anotacao
        ' The tooltip and icon switch between two states according to whether the annotation is
        ' null or empty.
        ToolTip1.SetToolTip(pnlAnotacao, If(String.IsNullOrEmpty(candidatura.Anotacoes), "Sem anotações", "Com anotações"))
        pnlAnotacao.BackgroundImage =
            If(String.IsNullOrEmpty(candidatura.Anotacoes), MyResources.GetIcon(MyResourcesIcons.Fichas20Png), MyResources.GetIcon(MyResourcesIcons.Fichas19Png))
    End Sub

    Public Sub SetReadOnly()
        ' Disabling the form disables every child control at once.
        Me.Enabled = False
    End Sub

    Private Sub PreencheEscolas()


        dgEscolas.Rows.Clear()

        If candidatura.LinhasCandidatura.Any Then

            ' The grid title shows the year description of the first line only.
            grpOpcoes.Text &= " (" & candidatura.LinhasCandidatura.FirstOrDefault().AnoDescricao & ")"

            Dim anosCurriculares = CentralCandidaturasService.AnosCurriculares()

            For Each l In candidatura.LinhasCandidatura.OrderBy(Function(x) x.OrdemPreferencia)

                ' Maps the line's curricular year to its description through `Item1`/`Item2`.
                Dim at As Tuple(Of Integer, String) = anosCurriculares.FirstOrDefault(Function(x) x.Item1 = l.AnoCurricular)

                dgEscolas.Rows.Add(
                        l.OrdemPreferencia,
                        l.NomeEscola.ReduzNomeEscolaMunicipio(SharedFunctions.GetNomeMunicipio()),
                        at.Item2 & " / " & l.NomeCurso.ReduzNomeCursoMunicipio(),
                        l.Disciplinas(),
                        BoolToPT(l.FrequentouIpssDaArea),
                        GetStatusIrmaos(l),
                        BoolToPT(l.SitInfluenciaMoradaResidenciaEncEduc = SitsInfluencia.Influencia),
                        BoolToPT(l.SitInfluenciaMoradaTrabalhoEncEduc = SitsInfluencia.Influencia),
                        BoolToPT(l.SitInfluenciaMoradaAluno = SitsInfluencia.Influencia),
                        BoolToPT(l.ColocadaPorForcaMaior)
                    )

                ' Rows get the icon and carry their `CandidaturaLinha` in `Tag` only for the
                ' current agrupamento or for one outside `ListaAgrupamentos`.
                If l.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento() OrElse Not SharedFunctions.ListaAgrupamentos().Contains(l.CodigoAgrupamento) Then

                    dgEscolas.LastRow().Cells(dgtImagem.Index).Value = MyResources.GetIcon(MyResourcesIcons.Fichas32Png)
                    dgEscolas.LastRow().Tag = l

                End If

                If l.CodigoAgrupamento <> SharedFunctions.GetCodAgrupamento() Then
                    ' Rows from other agrupamentos are greyed.
                    dgEscolas.LastRow().DefaultCellStyle.BackColor = Color.FromArgb(241, 241, 241)
                End If

                ' The colour checks run in order, so a later match overrides an earlier one. An
                ' invalidated line turns pink even when it is also green or grey.
                If l.BeneficiaFrequencia Then
                    dgEscolas.LastRow().ToolTipText("Beneficia de equivalência a frequência (artigo 12º, ponto 3)")
                    dgEscolas.LastRow().DefaultCellStyle.BackColor = ColorTranslator.FromHtml("#c2fac0")
                End If

                If l.InvalidadaPorForcaMaior Then
                    dgEscolas.LastRow().ToolTipText(l.JustificacaoForcaMaior)
                    dgEscolas.LastRow().DefaultCellStyle.BackColor = Color.LightPink
                End If

                If l.ColocadaPorForcaMaior Then
                    dgEscolas.LastRow().Cells(dgtPS.Index).ToolTipText = "Candidato pré-selecionado para esta oferta"
                End If
            Next
        End If
    End Sub

    Private Function GetStatusIrmaos(l As CandidaturaLinha) As String


        ' Returns "Sim" when the years attended by siblings are filled in, "Talvez" when only the
        ' sibling flag is set, and an empty string otherwise.
        If Not String.IsNullOrEmpty(l.AnosFreqIrmaos) Then
            Return "Sim"
        ElseIf l.TemIrmaosNaEscola Then
            Return "Talvez"
        End If

        Return ""

    End Function

    ''' <summary>
    ''' False maps to an empty string, so the grid shows only positive answers.
    ''' </summary>
    Private Function BoolToPT(val As Boolean) As String
        If val Then
            Return "Sim"
        Else
            Return ""
        End If
    End Function

    Private Sub PreencheEscalaoAbonoFamilia()

        Dim table As New DataTable
        table.SetStructure()

        ' Key 0 with "--" is the no-selection entry, followed by keys 1 to 6.
        table.Rows.Add(0, "--")
        For i = 1 To 6
            table.Rows.Add(i, i)
        Next
        ' Marks the added rows as unchanged before binding.
        table.AcceptChanges()
        cmbAbonoFam.SetDataSource(table, "Key", "Value")
    End Sub

    Private Sub preencheTipoIdent(combo As ComboBox)
        Dim serv As New InovarServices.GLOBAL_.UtilService
        Dim itens = serv.DaTipoIdentificacao(False)
        combo.DataSource = itens
        combo.ValueMember = "PKTipoIdent"
        combo.DisplayMember = "TipoIdent"
    End Sub

    Public Sub PreencheProveniencia()
        Dim itens As List(Of Tuple(Of Integer, String)) = CentralCandidaturasService.Proveniencia()

        ' The members point to the `Tuple` properties and are set before the data source is bound.
        cmbProveniencia.ValueMember = "Item1"
        cmbProveniencia.DisplayMember = "Item2"
        cmbProveniencia.DataSource = itens

    End Sub

End Class
