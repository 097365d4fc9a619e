' Lets the user set, claim or remove a school's area of influence for each preference line of one
' candidature. Each line is handled separately for the guardian's work address, the guardian's
' home address and, for curricular years 14 to 16, the student's address. PopulateForm must be
' called first: it creates the controller, stores the candidature and builds the grid, which
' PopulateGrid rebuilds from a freshly loaded copy after every change. A cell click stores the row
' index and passes control to one of three parallel Marca methods, which either ask to remove an
' existing area or claim, or check the postal code and then call a TentaMarcar method directly or
' from a confirmation dialog. Dialog callbacks find their line again through indexSelecionado, and
' closing the form raises AtualizaAreas with the last loaded candidature.
Imports CentralMatriculas.EnsinoBasico
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Forms.Layout
Imports InovarSisoDal.CentralCandidaturas
Imports InovarMais.Core.Web
Public Class JEditarAreasInfluencia
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Replaced by a freshly loaded copy on every PopulateGrid call, so any reference kept from
    ''' before a refresh is stale; it is also the object sent with AtualizaAreas.
    ''' </summary>
    Private oCandidatura As CandidaturaCab
    Public Event AtualizaAreas(candidaturaCab As CandidaturaCab)
    ''' <summary>
    ''' Row of the grid cell being edited; dialog callbacks read it later to find their
    ''' CandidaturaLinha. It is reset to -1 at the start of each click and set to a row index only
    ''' when the clicked cell and row are both editable.
    ''' </summary>
    Private indexSelecionado As Integer = -1
    Private CandidaturaCtrl As CandidaturasController
    ''' <summary>
    ''' Obtained once in PopulateForm. Lines whose own agrupamento code differs are shown read-only,
    ''' and this code is passed when building each line's situation text.
    ''' </summary>
    Private CodigoAgrupamento As Integer

    ''' <summary>
    ''' Checked on every cell click. At its Boolean default of False, every click only shows a
    ''' warning, so the caller must set it to allow editing.
    ''' </summary>
    Public CentralPermiteEdicao As Boolean

    ''' <summary>
    ''' Must run before any click, since it creates CandidaturaCtrl and sets oCandidatura, and every
    ''' other method uses both.
    ''' </summary>
    Public Sub PopulateForm(_oCandidatura As CandidaturaCab)

        Me.lblTitulo.BackColor = SystemColors.Control

        CodigoAgrupamento = GetCodAgrupamento()

        oCandidatura = _oCandidatura
        CandidaturaCtrl = New CandidaturasController()

        txtMoradaResidenciaAluno.Text = oCandidatura.GetMoradaCompletaResidenciaAluno()
        txtMoradaResidenciaEncEdu.Text = oCandidatura.GetMoradaCompletaResidenciaEncEdu()
        txtMoradaTrabalhoEncEdu.Text = oCandidatura.GetMoradaCompletaTrabalhoEncEdu()

        ' The grid is filled before the column layout below is applied.
        PopulateGrid()

        ' Curricular years 14, 15 and 16 enable the student-address column. For example, year 14
        ' makes colRA editable and widens the title over three columns, while year 9 leaves colRA
        ' read-only, so dg_CellClick ignores clicks on it.
        If CandidaturaCtrl.CodigoAnoCurricular.IsIn(14, 15, 16) Then 'Secundário
            colRA.ReadOnly = False
            txtMoradaResidenciaAluno.Visible = True
            lblMoradaAluno.Visible = True
            lblTitulo.Width = colEEE.Width + colREE.Width + colRA.Width
        Else
            colRA.ReadOnly = True
            txtMoradaResidenciaAluno.Visible = False
            lblMoradaAluno.Visible = False
            lblTitulo.Width = colEEE.Width + colREE.Width
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds every row from scratch; it is called after each change so the grid shows the state
    ''' the controller stored.
    ''' </summary>
    Private Sub PopulateGrid()
        ' Reloading by Id makes the grid show the result of the controller calls rather than the
        ' in-memory copy.
        Me.oCandidatura = CandidaturaCtrl.getCandidaturaByID(Me.oCandidatura.Id)

        Me.dg.Rows.Clear()

        ' Sorting by OrdemPreferencia keeps row positions the same between refreshes. This lets
        ' indexSelecionado still point at the same line after a rebuild, as long as the
        ' candidature's lines do not change.
        For Each linha In Me.oCandidatura.LinhasCandidatura.OrderBy(Function(x) x.OrdemPreferencia)
            ' Rows.Add fills cells by position, so the order here must match the designer's column
            ' order: Opção, Escola, REE, EEE, RA.
            Dim sitEncEduResid As String = linha.RetornaDescricaoSitAreaInfluencia(CodigoAgrupamento, linha.SitInfluenciaMoradaResidenciaEncEduc)
            Dim sitEncEduEmpr As String = linha.RetornaDescricaoSitAreaInfluencia(CodigoAgrupamento, linha.SitInfluenciaMoradaTrabalhoEncEduc)
            Dim sitEncEduAlu As String = linha.RetornaDescricaoSitAreaInfluencia(CodigoAgrupamento, linha.SitInfluenciaMoradaAluno)
            Me.dg.Rows.Add(linha.OrdemPreferencia, linha.NomeEscola, sitEncEduResid, sitEncEduEmpr, sitEncEduAlu)

            ' The line is kept on the row's Tag; click handlers and dialog callbacks read it back
            ' from here.
            Me.dg.LastRow.Tag = linha
            ' Lines of another agrupamento are locked and tinted, so dg_CellClick skips them.
            If (CodigoAgrupamento <> linha.CodigoAgrupamento) Then
                Me.dg.LastRow.ReadOnly = True
                Me.dg.LastRow.DefaultCellStyle.BackColor = Drawing.Color.FromArgb(255, 255, 204)
            Else
                removeLink(Me.dg.LastRow.Cells(Me.colEEE.Index))
                removeLink(Me.dg.LastRow.Cells(Me.colREE.Index))
                removeLink(Me.dg.LastRow.Cells(Me.colRA.Index))
            End If
        Next
    End Sub

    Private Sub dg_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dg.CellClick
        ' Cleared first so that an aborted click leaves no stale row for later callbacks.
        Me.indexSelecionado = -1
        ' Header clicks arrive with RowIndex -1.
        If e.RowIndex < 0 Then Exit Sub

        Dim escola As CandidaturaLinha = Me.dg.Rows(e.RowIndex).Tag

        If CentralPermiteEdicao = False Then
            MyMsg.W("A central de municipal de candidaturas, não está a permitir a edição das candidaturas")
            Exit Sub
        End If


        ' Both the cell (such as colRA outside years 14 to 16) and the row (a line of another
        ' agrupamento) must be editable.
        If (Not Me.dg.Rows(e.RowIndex).Cells(e.ColumnIndex).ReadOnly) Then
            If (Not Me.dg.Rows(e.RowIndex).ReadOnly) Then
                Me.indexSelecionado = e.RowIndex
                If (e.ColumnIndex = Me.colEEE.Index) Then
                    MarcaAreaInfluenciaResidenciaTrabalhoEE(escola)
                End If
                If (e.ColumnIndex = Me.colREE.Index) Then
                    MarcaAreaInfluenciaResidenciaMoradaEE(escola)
                End If
                If (e.ColumnIndex = Me.colRA.Index) Then
                    MarcaAreaInfluenciaResidenciaAluno(escola)
                End If
                ' Runs as soon as the Marca method returns, before any question it opened is
                ' answered; that is why each dialog callback calls PopulateGrid again.
                PopulateGrid()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggle for the guardian's work address. An existing influence or claim leads only to a
    ''' removal question; otherwise the postal code decides whether to mark directly or only after
    ''' confirmation.
    ''' </summary>
    Private Sub MarcaAreaInfluenciaResidenciaTrabalhoEE(escola As CandidaturaLinha)
        ' Both Influencia and Reclamado offer the same removal callback, which clears the area and
        ' the claim in one call.
        If escola.SitInfluenciaMoradaTrabalhoEncEduc = SitsInfluencia.Influencia Then
            MyMsg.PrintYN("Deseja remover a área de influência?", AddressOf RemoveAreaInfluenciaEReclamacaoResidenciaTrabalhoEE, Nothing)
            Exit Sub
        End If
        If (escola.SitInfluenciaMoradaTrabalhoEncEduc = SitsInfluencia.Reclamado) Then
            MyMsg.PrintYN("Deseja remover a reclamação?", AddressOf RemoveAreaInfluenciaEReclamacaoResidenciaTrabalhoEE, Nothing)
            Exit Sub
        End If


        ' Confirmation only bypasses the postal-code check; the marking rules in TentaMarcar still
        ' apply.
        If CentralCandidaturasService.CodigoPostalValidoNoMunicipio(oCandidatura.CodigoPostalTrabalhoEncEduc) = True Then
            TentaMarcarAreaInfluenciaResidenciaTrabalhoEE()
        Else
            MyMsg.YN("O código postal '" + oCandidatura.CodigoPostalTrabalhoEncEduc + "' não foi detetado como um código postal válido dentro do município." + vbNewLine +
                    "Deseja continuar com a marcação?", AddressOf TentaMarcarAreaInfluenciaResidenciaTrabalhoEE)
        End If
    End Sub

    ''' <summary>
    ''' Called either directly or as a dialog callback, so it reads the line back through
    ''' indexSelecionado instead of taking a parameter.
    ''' </summary>
    Private Sub TentaMarcarAreaInfluenciaResidenciaTrabalhoEE()
        Dim escola As CandidaturaLinha = Me.dg.Rows(Me.indexSelecionado).Tag
        ' True means the controller set the area itself; False falls through to the two fallbacks
        ' below.
        If CandidaturaCtrl.SetAreaInfluenciaTrabalhoEE(escola.CodigoEscola, escola.AnoCurricular, oCandidatura) Then
            'Já é feito dentro da chamada acima
        Else
            ' First fallback: another preference in the same agrupamento already holds this
            ' address's area, so the agrupamento-level variant is called with the line's
            ' agrupamento code.
            If oCandidatura.TenhoAreaDefinidaMoradaTrabalhoEENoutraPreferenciaNoAgrupamento(escola.OrdemPreferencia, escola.CodigoAgrupamento) Then
                CandidaturaCtrl.SetAreaDeInfluenciaTrabalhoEERemoveInfluenciaDoAgrupamento(escola.CodigoEscola, escola.AnoCurricular, escola.CodigoAgrupamento, oCandidatura)
            Else
                ' Second fallback: another preference anywhere holds the area, so the user may
                ' claim instead. If no other preference holds it, nothing is changed.
                If oCandidatura.TenhoAreaDefinidaMoradaTrabalhoEENoutraPreferencia(escola.OrdemPreferencia) Then
                    MyMsg.PrintYN("Não é possivel atribuir-lhe área de influência. Deseja reclamar?", AddressOf ReclamaAreaInfluenciaResidenciaTrabalhoEE, Nothing)
                End If
            End If
        End If
        ' After the postal-code question the click's own refresh has already run.
        PopulateGrid()
    End Sub

    ''' <summary>
    ''' Dialog callback; the refresh shows the state the controller stored for the claim.
    ''' </summary>
    Private Sub ReclamaAreaInfluenciaResidenciaTrabalhoEE()
        Dim escola As CandidaturaLinha = Me.dg.Rows(Me.indexSelecionado).Tag
        CandidaturaCtrl.ReclamaAreaInfluenciaTrabalhoEE(escola.CodigoEscola, escola.AnoCurricular, oCandidatura)
        PopulateGrid()
    End Sub

    Private Sub RemoveAreaInfluenciaEReclamacaoResidenciaTrabalhoEE()
        Dim escola As CandidaturaLinha = Me.dg.Rows(Me.indexSelecionado).Tag
        CandidaturaCtrl.RemoveAreaInfluenciaResidenciaEReclamacaoTrabalhoEE(escola.CodigoEscola, escola.AnoCurricular, oCandidatura)
        PopulateGrid()
    End Sub

    ''' <summary>
    ''' Same flow as the work-address toggle, applied to the guardian's home address and its postal
    ''' code.
    ''' </summary>
    Private Sub MarcaAreaInfluenciaResidenciaMoradaEE(escola As CandidaturaLinha)
        If escola.SitInfluenciaMoradaResidenciaEncEduc = SitsInfluencia.Influencia Then
            MyMsg.PrintYN("Deseja remover a área de influência?", AddressOf RemoveAreaInfluenciaEReclamacaoResidenciaMoradaEE, Nothing)
            Exit Sub
        End If
        If (escola.SitInfluenciaMoradaResidenciaEncEduc = SitsInfluencia.Reclamado) Then
            MyMsg.PrintYN("Deseja remover a reclamação?", AddressOf RemoveAreaInfluenciaEReclamacaoResidenciaMoradaEE, Nothing)
            Exit Sub
        End If


        If CentralCandidaturasService.CodigoPostalValidoNoMunicipio(oCandidatura.CodigoPostalResidenciaEncEduc) = True Then
            TentaMarcarAreaInfluenciaResidenciaMoradaEE()
        Else
            MyMsg.YN("O código postal '" + oCandidatura.CodigoPostalResidenciaEncEduc + "' não foi detetado como um código postal válido dentro do município." + vbNewLine +
                    "Deseja continuar com a marcação?", AddressOf TentaMarcarAreaInfluenciaResidenciaMoradaEE)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the work-address attempt for the guardian's home address, in the same order: direct
    ''' set, then the agrupamento fallback, then the offer to claim.
    ''' </summary>
    Private Sub TentaMarcarAreaInfluenciaResidenciaMoradaEE()
        Dim escola As CandidaturaLinha = Me.dg.Rows(Me.indexSelecionado).Tag
        If CandidaturaCtrl.SetAreaInfluenciaResidenciaEE(escola.CodigoEscola, escola.AnoCurricular, oCandidatura) Then
            'Já é feito dentro da chamada acima
        Else
            If Me.oCandidatura.TenhoAreaDefinidaMoradaResidenciaEENoutraPreferenciaNoAgrupamento(escola.OrdemPreferencia, escola.CodigoAgrupamento) Then
                CandidaturaCtrl.SetAreaDeInfluenciaResidenciaEERemoveInfluenciaDoAgrupamento(escola.CodigoEscola, escola.AnoCurricular, escola.CodigoAgrupamento, oCandidatura)
            Else
                If Me.oCandidatura.TenhoAreaDefinidaMoradaResidenciaEENoutraPreferencia(escola.OrdemPreferencia) Then
                    MyMsg.PrintYN("Não é possivel atribuir-lhe área de influência. Deseja reclamar?", AddressOf ReclamaAreaInfluenciaResidenciaMoradaEE, Nothing)
                End If
            End If
        End If
        ' After the postal-code question the click's own refresh has already run.
        PopulateGrid()
    End Sub

    Private Sub ReclamaAreaInfluenciaResidenciaMoradaEE()
        Dim escola As CandidaturaLinha = Me.dg.Rows(Me.indexSelecionado).Tag
        CandidaturaCtrl.ReclamaAreaInfluenciaResidenciaEE(escola.CodigoEscola, escola.AnoCurricular, oCandidatura)
        PopulateGrid()
    End Sub

    Private Sub RemoveAreaInfluenciaEReclamacaoResidenciaMoradaEE()
        Dim escola As CandidaturaLinha = Me.dg.Rows(Me.indexSelecionado).Tag
        CandidaturaCtrl.RemoveAreaInfluenciaEReclamacaoResidenciaEE(escola.CodigoEscola, escola.AnoCurricular, oCandidatura)
        PopulateGrid()
    End Sub


    ''' <summary>
    ''' Reached only when colRA is editable, that is for curricular years 14 to 16; same flow, using
    ''' the student's postal code.
    ''' </summary>
    Private Sub MarcaAreaInfluenciaResidenciaAluno(escola As CandidaturaLinha)
        If escola.SitInfluenciaMoradaAluno = SitsInfluencia.Influencia Then
            MyMsg.PrintYN("Deseja remover a área de influência?", AddressOf RemoveAreaInfluenciaEReclamacaoResidenciaMoradaAluno, Nothing)
            Exit Sub
        End If
        If (escola.SitInfluenciaMoradaAluno = SitsInfluencia.Reclamado) Then
            MyMsg.PrintYN("Deseja remover a reclamação?", AddressOf RemoveAreaInfluenciaEReclamacaoResidenciaMoradaAluno, Nothing)
            Exit Sub
        End If

        If CentralCandidaturasService.CodigoPostalValidoNoMunicipio(oCandidatura.CodigoPostalAluno) = True Then
            TentaMarcarAreaInfluenciaResidenciaAluno()
        Else
            MyMsg.YN("O código postal '" + oCandidatura.CodigoPostalAluno + "' não foi detetado como um código postal válido dentro do município." + vbNewLine +
                    "Deseja continuar com a marcação?", AddressOf TentaMarcarAreaInfluenciaResidenciaAluno)
        End If
    End Sub

    ''' <summary>
    ''' Same order of attempts as the other two TentaMarcar methods, using the student-address
    ''' checks.
    ''' </summary>
    Private Sub TentaMarcarAreaInfluenciaResidenciaAluno()
        Dim escola As CandidaturaLinha = Me.dg.Rows(Me.indexSelecionado).Tag
        If CandidaturaCtrl.SetAreaInfluenciaResidenciaAluno(escola.CodigoEscola, escola.AnoCurricular, oCandidatura) Then
            'Já é feito dentro da chamada acima
        Else
            If Me.oCandidatura.TenhoAreaDefinidaMoradaAlunoNoutraPreferenciaNoAgrupamento(escola.OrdemPreferencia, escola.CodigoAgrupamento) Then
                CandidaturaCtrl.SetAreaDeInfluenciaResidenciaAlunoRemoveInfluenciaDoAgrupamento(escola.CodigoEscola, escola.AnoCurricular, escola.CodigoAgrupamento, oCandidatura)
            Else
                If Me.oCandidatura.TenhoAreaDefinidaMoradaAlunoNoutraPreferencia(escola.OrdemPreferencia) Then
                    MyMsg.PrintYN("Não é possivel atribuir-lhe área de influência. Deseja reclamar?", AddressOf ReclamaAreaInfluenciaResidenciaAluno, Nothing)
                End If
            End If
        End If
        ' After the postal-code question the click's own refresh has already run.
        PopulateGrid()
    End Sub

    Private Sub ReclamaAreaInfluenciaResidenciaAluno()
        Dim escola As CandidaturaLinha = Me.dg.Rows(Me.indexSelecionado).Tag
        CandidaturaCtrl.ReclamaAreaInfluenciaResidenciaAluno(escola.CodigoEscola, escola.AnoCurricular, oCandidatura)
        PopulateGrid()
    End Sub

    ''' <summary>
    ''' Removal callback for the student's address; like the others, it acts on the line at
    ''' indexSelecionado.
    ''' </summary>
    Private Sub RemoveAreaInfluenciaEReclamacaoResidenciaMoradaAluno()
        Dim escola As CandidaturaLinha = Me.dg.Rows(Me.indexSelecionado).Tag
        CandidaturaCtrl.RemoveAreaInfluenciaResidenciaEReclamacaoAluno(escola.CodigoEscola, escola.AnoCurricular, oCandidatura)
        PopulateGrid()
    End Sub

    ''' <summary>
    ''' Sends subscribers the last reloaded candidature, whether or not anything was changed.
    ''' </summary>
    Private Sub JEditarAreasInfluencia_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        RaiseEvent AtualizaAreas(oCandidatura)
    End Sub
End Class
