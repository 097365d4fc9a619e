' Hosts three child panels in tabs (candidates, students leaving and students continuing) and
' drives them all from one shared set of controls: the curricular-year combo, the offer combo, the
' search box and the options combo. PopulateForm must run first. It stores the session context,
' fills the year list and creates each child once, and the candidates child is handed
' preencheOfertas to fill the offer combo. Year changes, searches, offer choices and clearing are
' passed on to every child that exists. The options combo opens dialogs or builds reports from the
' candidatures merged by GetListaCandidaturas, and each report file is sent when its PodesImprimir
' event fires.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common.Interfaces
Imports System.ComponentModel
Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Logging
Imports InovarSisoDal.CentralCandidaturas
Imports EnsinoBasico

Public Class MenuCM
    Inherits InovarMais.Core.Web.UserControlBase

    Dim anoLetivoAtual As Integer
    ''' <summary>
    ''' The three children are created once in PopulateForm and disposed in MenuCM_Disposed. Every
    ''' method that fans out checks them for Nothing, because they do not exist before the first
    ''' PopulateForm.
    ''' </summary>
    Dim ctrlCandidatos As MunicipiosCentralMatriculas
    Dim ctrlQueSaem As MenuAlunosQueSaem
    Dim ctrlQueContinuam As MenuAlunosQueContinuam

    ''' <summary>
    ''' Offers left after filtering to the grouping's schools. Used to map the selected combo key
    ''' back to a school and course.
    ''' </summary>
    Dim listaOfertas As List(Of Municipio.EscolaECursoParaCombo)
    ''' <summary>
    ''' Used as both key and text of the first offer row. Selecting it sends empty school and course
    ''' to the children.
    ''' </summary>
    Dim defaultValueForOfertas As String = "<Todas as ofertas>"

    ''' <summary>
    ''' Shown in the search box when it is left empty. It is treated as an empty search term, never
    ''' as text to search for.
    ''' </summary>
    Private Const marcaAguaPesquisa As String = "Procurar por nome, processo ou N.º ID (se vários itens, separar por espaço)"

    Private controllerFicheiros As FicheirosCandidaturaController

    ''' <summary>
    ''' Gates PopulateForm: it rebuilds only while this is True and sets it to False at the end.
    ''' Setting _NeedRefresh to True from outside makes the next call rebuild.
    ''' </summary>
    Dim needRefresh As Boolean = True
    <Browsable(False)>
    WriteOnly Property _NeedRefresh As Boolean
        Set(value As Boolean)
            needRefresh = value
        End Set
    End Property

    Sub PopulateForm(IdEscola As Integer, CodigoMunicipio As Integer, AnoLetivo As Integer, CodigoAgrupamento As Integer, Galmelio As Boolean, Username As String)

        If needRefresh Then

            ' Visible when Galmelio is True or when the grouping code equals this fixed code.
            btnNovasCandidaturas.Visible = Galmelio OrElse GetCodAgrupamento() = "1105158"

            ' Stored before the children are created, because preencheOfertas, called back from
            ' the candidates child, reads SessionHelper.IdEscola.
            SessionHelper.IdEscola = IdEscola
            SessionHelper.CodigoMunicipio = CodigoMunicipio
            SessionHelper.AnoLetivo = AnoLetivo
            SessionHelper.CodigoAgrupamento = CodigoAgrupamento
            SessionHelper.Inovar = Galmelio
            SessionHelper.Username = Username


            ' Kept disabled until a year other than the first entry is chosen. Index 0 of
            ' cmbOpcoes triggers no action.
            PAFuncionalidades.Enabled = False
            cmbOpcoes.SelectedIndex = 0

            ForceRefresh()

            controllerFicheiros = New FicheirosCandidaturaController()
            lblDocs.Visible = controllerFicheiros.TemDocumentosDisponiveis()

            ' Replaces the passed year with the central one. Only the candidates child receives
            ' it.
            AnoLetivo = GetAnoLetivoCentral()
            ' Must run before the children are built, since they read cmbAno.SelectedValue.
            ' Selecting index 0 here also runs cmbAno_SelectedValueChanged, which disables the
            ' panel and clears any existing children.
            preencheAnos()

            ' Children are created only when missing, so a later refresh reuses them and only
            ' re-adds them to their tabs.
            If ctrlCandidatos Is Nothing Then
                ctrlCandidatos = New MunicipiosCentralMatriculas
                ctrlCandidatos.Dock = DockStyle.Fill
                ctrlCandidatos.Populate(AnoLetivo, CInt(cmbAno.SelectedValue), cmbAno.GetItemText(cmbAno.SelectedItem), AddressOf preencheOfertas)
            End If

            If ctrlQueSaem Is Nothing Then
                ctrlQueSaem = New MenuAlunosQueSaem
                ctrlQueSaem.Dock = DockStyle.Fill
                ctrlQueSaem.Populate(CInt(cmbAno.SelectedValue))
            End If

            If ctrlQueContinuam Is Nothing Then
                ctrlQueContinuam = New MenuAlunosQueContinuam
                ctrlQueContinuam.Dock = DockStyle.Fill
                ctrlQueContinuam.Populate(CInt(cmbAno.SelectedValue))
            End If

            ' Each tab is cleared first so it holds just its own child after a repeated refresh.
            With TabCandidatos
                .Controls.Clear()
                .Controls.Add(ctrlCandidatos)
            End With

            With tabAlunoSaida
                .Controls.Clear()
                .Controls.Add(ctrlQueSaem)
            End With

            With tabAlunosContinuacao
                .Controls.Clear()
                .Controls.Add(ctrlQueContinuam)
            End With


            needRefresh = False
            tabAlunoSaida.Hide()

        End If
    End Sub

    ''' <summary>
    ''' Keeps only offers whose school name matches one of the grouping's schools; RemoveAll changes
    ''' the caller's list itself. Builds a key/value table where the key is the full "school -
    ''' course" text and the value is a shortened display text.
    ''' </summary>
    Private Sub preencheOfertas(lOfertas As List(Of Municipio.EscolaECursoParaCombo))

        Dim NomesEscolasAgrupamento = (New EscolaService).DaListaEscolaAgrupamento(SessionHelper.IdEscola, True).Select(Function(x) x.NomeEscola)
        lOfertas.RemoveAll(Function(x) Not NomesEscolasAgrupamento.Contains(x.Escola))

        listaOfertas = lOfertas

        Dim dt As New DataTable
        dt.SetStructure(Of String, String)()
        dt.Rows.Add(defaultValueForOfertas, defaultValueForOfertas)

        ' The handler is detached while binding and resetting to the first row, so filling the
        ' combo does not filter the children.
        RemoveHandler cmbOfertas.SelectedValueChanged, AddressOf cmbOfertas_SelectedValueChanged


        listaOfertas.ForEach(Sub(x) dt.Rows.Add(x.Escola & " - " & x.Curso, ReduzNomeEscolaMunicipio(x.Escola, GetNomeMunicipio()) & " - " & ReduzNomeCursoMunicipio(x.Curso)))
        cmbOfertas.SetDataSource(dt, "Key", "Value")
        cmbOfertas.SelectedIndex = 0

        AddHandler cmbOfertas.SelectedValueChanged, AddressOf cmbOfertas_SelectedValueChanged


    End Sub

    ''' <summary>
    ''' Maps the selected key back to its offer. For example, key "Escola A - Curso X" yields Escola
    ''' "Escola A" and Curso "Curso X". The first row, or a key with no match, passes empty strings.
    ''' The leaving-students child is not filtered.
    ''' </summary>
    Private Sub cmbOfertas_SelectedValueChanged(sender As Object, e As EventArgs)
        Dim oferta As String = CStr(cmbOfertas.SelectedValue)

        Dim Escola As String = String.Empty
        Dim Curso As String = String.Empty
        If oferta <> defaultValueForOfertas Then
            Dim [of] = listaOfertas.FirstOrDefault(Function(x) x.Escola & " - " & x.Curso = oferta)
            If [of] IsNot Nothing Then
                Escola = [of].Escola
                Curso = [of].Curso
            End If
        End If
        ctrlCandidatos.FiltraOferta(Escola, Curso)
        ctrlQueContinuam.Filtra(Escola, Curso)
    End Sub

    Private Sub preencheAnos()

        ' Item1 is the numeric year used as the value and Item2 is the display text. Index 0 acts
        ' as the "no year" entry throughout this control.
        Dim lista As List(Of Tuple(Of Integer, String)) = CentralCandidaturasService.AnosCurriculares()
        cmbAno.DisplayMember = "Item2"
        cmbAno.ValueMember = "Item1"
        cmbAno.DataSource = lista

        cmbAno.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Index 0 clears all children. Any other year refreshes them and, if pending complaints exist,
    ''' shows them in a modal dialog.
    ''' </summary>
    Private Sub cmbAno_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbAno.SelectedValueChanged
        PAFuncionalidades.Enabled = cmbAno.SelectedIndex <> 0

        If cmbAno.SelectedIndex = 0 Then
            LimpaMenus()
        Else
            PreencheMenus()
            Dim reclamCtrl As New ReclamacaoController
            If reclamCtrl.Reclamacoes IsNot Nothing AndAlso reclamCtrl.Reclamacoes.Any Then
                Using jRec As New JReclamacao
                    jRec.PopulateForm(reclamCtrl)
                    jRec.ShowDialog()
                End Using
            End If
        End If
    End Sub

    Private Sub LimpaMenus()


        If ctrlCandidatos IsNot Nothing Then ctrlCandidatos.Clear()
        If ctrlQueSaem IsNot Nothing Then ctrlQueSaem.Clear()
        If ctrlQueContinuam IsNot Nothing Then ctrlQueContinuam.Clear()

    End Sub

    Private Sub PreencheMenus()


        ' Each child receives the numeric year; the candidates child also receives the year's
        ' display text.
        If ctrlCandidatos IsNot Nothing Then ctrlCandidatos.cmbAno_SelectedValueChanged(CInt(cmbAno.SelectedValue), cmbAno.GetItemText(cmbAno.SelectedItem))
        If ctrlQueSaem IsNot Nothing Then ctrlQueSaem.CmbAno_SelectedValueChanged(CInt(cmbAno.SelectedValue))
        If ctrlQueContinuam IsNot Nothing Then ctrlQueContinuam.cmbAno_SelectedValueChanged(CInt(cmbAno.SelectedValue))


    End Sub

    Private Sub MenuCM_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

        If ctrlCandidatos IsNot Nothing Then ctrlCandidatos.Dispose()
        If ctrlQueSaem IsNot Nothing Then ctrlQueSaem.Dispose()
        If ctrlQueContinuam IsNot Nothing Then ctrlQueContinuam.Dispose()
    End Sub

    Private Sub btnFiltro_Click(sender As Object, e As EventArgs) Handles btnFiltro.Click

        CallFiltragem()


    End Sub

    Private Sub txtFiltro_Enter(sender As Object, e As EventArgs) Handles txtFiltro.Enter
        If txtFiltro.Text = marcaAguaPesquisa Then txtFiltro.Text = ""
        txtFiltro.Focus()
    End Sub

    Private Sub txtFiltro_EnterKeyDown(objSender As Object, objArgs As Gizmox.WebGUI.Forms.KeyEventArgs) Handles txtFiltro.EnterKeyDown
        CallFiltragem()
    End Sub

    Private Sub CallFiltragem()

        ' The term is stripped of accents before being passed to each child's filter.
        Dim term As String = txtFiltro.Text.StripAccents()

        If txtFiltro.Text = marcaAguaPesquisa Then term = ""

        If ctrlCandidatos IsNot Nothing Then ctrlCandidatos.btnFiltro_Click(term)
        If ctrlQueSaem IsNot Nothing Then ctrlQueSaem.btnFiltro_Click(term)
        If ctrlQueContinuam IsNot Nothing Then ctrlQueContinuam.btnFiltro_Click(term)
    End Sub

    ''' <summary>
    ''' Leaves the box empty rather than showing the placeholder; txtFiltro_Leave restores the
    ''' placeholder when focus goes.
    ''' </summary>
    Private Sub CallLimpeza()


        txtFiltro.Text = ""
        If ctrlCandidatos IsNot Nothing Then ctrlCandidatos.btnLimpar_Click()
        If ctrlQueSaem IsNot Nothing Then ctrlQueSaem.btnLimpar_Click()
        If ctrlQueContinuam IsNot Nothing Then ctrlQueContinuam.btnLimpar_Click()
    End Sub

    Private Sub btnLimpar_Click(sender As Object, e As EventArgs) Handles btnLimpar.Click
        CallLimpeza()
    End Sub

    ''' <summary>
    ''' Starts with every candidature from the candidates child. A continuing candidature is added
    ''' only if no entry with the same ID number and school year already shares one of its
    ''' curricular years. For example, if ID 123 is already listed for year 2, a continuing entry
    ''' for 123 with years 2 and 3 is skipped, while one with only year 3 is added.
    ''' </summary>
    Private Function GetListaCandidaturas() As List(Of CandidaturaCab)
        Dim ListaCandidaturas As New List(Of CandidaturaCab)
        If ctrlCandidatos IsNot Nothing Then ListaCandidaturas.AddRange(ctrlCandidatos.GetCandidaturasCarregadas)

        If ctrlQueContinuam IsNot Nothing Then
            For Each cab In ctrlQueContinuam.GetCandidaturasCarregadas
                Dim anosCurricularesCab = cab.LinhasCandidatura.Select(Function(x) x.AnoCurricular).ToArray
                If Not ListaCandidaturas.Where(Function(x) x.NumeroDeIdentificacao = cab.NumeroDeIdentificacao And x.AnoLetivo = cab.AnoLetivo).Any(Function(an) an.LinhasCandidatura.Any(Function(x) x.AnoCurricular.IsIn(anosCurricularesCab))) Then ListaCandidaturas.Add(cab)
            Next
        End If

        Return ListaCandidaturas
    End Function

    Private Sub cmbOpcoes_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbOpcoes.SelectedValueChanged
        ' Index 1 imports, 2 shows complaints, 3 prints reducing candidates, 4 lists candidates, 5
        ' lists other municipalities, 6 compares, 7 changes school, 8 opens repeaters.
        If cmbOpcoes.SelectedIndex > 0 Then
            If cmbOpcoes.SelectedIndex = 1 Then
                ImportarCandidaturas()

            ElseIf cmbOpcoes.SelectedIndex = 2 Then
                MostrarReclamacoes()

            ElseIf cmbOpcoes.SelectedIndex = 3 Then
                ListaRedutores()

            ElseIf cmbOpcoes.SelectedIndex = 4 Then
                ListaCandidatos()

            ElseIf cmbOpcoes.SelectedIndex = 5 Then
                ListaIntermunicipais()

            ElseIf cmbOpcoes.SelectedIndex = 6 Then
                ComparadorDeCandidaturas()

            ElseIf cmbOpcoes.SelectedIndex = 7 Then
                ChamaMudadorDeEscola()

            ElseIf cmbOpcoes.SelectedIndex = 8 Then
                AbreRepetentes()
            End If
            ' Resets to the neutral entry with the handler detached, so the reset does not
            ' re-enter this method.
            RemoveHandler cmbOpcoes.SelectedValueChanged, AddressOf cmbOpcoes_SelectedValueChanged
            cmbOpcoes.SelectedIndex = 0
            AddHandler cmbOpcoes.SelectedValueChanged, AddressOf cmbOpcoes_SelectedValueChanged

        End If
    End Sub

    Private Sub AbreRepetentes()
        Using f As New JGerarCandidaturasRepetentes
            ' PreencheMenus is passed as a callback so the children can be reloaded from the
            ' dialog.
            f.Populate(CInt(cmbAno.SelectedValue), AddressOf PreencheMenus)
            f.ShowDialog()
        End Using
    End Sub

    Private Sub NovaCandidatura()
        ' Opens only when the central allows submissions; the dialog's AtualizaCandidaturas event
        ' reloads the children.
        If ctrlCandidatos.GetSeCentralPermiteEnvio Then
            Dim J As New JAddCandidatura
            J.Populate(CInt(cmbAno.SelectedValue))
            AddHandler J.AtualizaCandidaturas, AddressOf PreencheMenus
            J.ShowDialog()
        End If

    End Sub

    Private Sub ChamaMudadorDeEscola()

        ' Acts on whichever tab is selected. With the leaving-students tab selected, nothing
        ' happens.
        If TabControl1.SelectedItem.Name = TabCandidatos.Name Then
            ctrlCandidatos.AbreMudancaDeEscola()
        ElseIf TabControl1.SelectedItem.Name = tabAlunosContinuacao.Name Then
            ctrlQueContinuam.AbreMudancaDeEscola()
        End If


    End Sub

    Private Sub ImportarCandidaturas()

        If ctrlCandidatos IsNot Nothing Then

            ' A year value of 0 or less means no real year is selected.
            If CInt(cmbAno.SelectedValue) <= 0 Then
                MyMsg.W("Tem de selecionar um ano curricular")
            ElseIf ctrlCandidatos.GetSeCentralPermiteEnvio = False Then
                MyMsg.W("A central municipal não está a permitir o envio de novas candidaturas ")
            Else


                Dim v = New frmImportarCandidaturasPortalEscolas
                AddHandler v.CandidaturasImportadas, AddressOf PreencheMenus
                v.AnoCurricular = CType(cmbAno.SelectedValue, Integer)
                v.AnoCurricularDescricao = cmbAno.GetItemText(cmbAno.SelectedItem)
                ' The import form receives the merged candidatures already loaded, so it can
                ' compare against them.
                v.candidaturasNoSistema = GetListaCandidaturas()
                ' Besides the reload on CandidaturasImportadas, closing the form re-runs the full
                ' year handler, including the complaints check.
                AddHandler v.FormClosed, AddressOf RefreshAfterImport
                v.ShowDialog()

            End If

        End If

    End Sub

    Private Sub RefreshAfterImport(sender As Object, e As FormClosedEventArgs)
        cmbAno_SelectedValueChanged(cmbAno, Nothing)

    End Sub
    Private Sub MostrarReclamacoes()
        Dim J As New JReclamacao
        J.PopulateForm()
        J.ShowDialog()

    End Sub

    ''' <summary>
    ''' Kept in a field so Ficheirolr can read the generated file after PodesImprimir fires.
    ''' </summary>
    Private btnlr As MLR
    Private Sub ListaRedutores()

        Dim ListaCandidaturas As List(Of CandidaturaCab) = GetListaCandidaturas()

        ' Reducing candidates are those marked NeeReduzTurma and not excluded from the ranking.
        Dim lRedutores As List(Of CandidaturaCab) = (From l In ListaCandidaturas Where l.NeeReduzTurma = True And l.ExcluidaDaSeriacao = False).ToList
        If lRedutores Is Nothing OrElse lRedutores.Count = 0 Then
            MyMsg.W("Não existem candidatos redutores para imprimir")
        Else

            btnlr = New MLR(lRedutores, GetCodAgrupamento, cmbAno.GetItemText(cmbAno.SelectedItem))

            btnlr.Print(False)

            AddHandler btnlr.PodesImprimir, AddressOf Ficheirolr

        End If
    End Sub

    Private Sub Ficheirolr()
        ' The file name is the fixed prefix plus the extension reported by the report object, sent
        ' with its file type.
        SendFile(btnlr.PDF, "ListaDeCandidatosRedutores" & btnlr.Extensao, btnlr.tipoFicheiro)
    End Sub

    Private Sub ListaCandidatos()


        Dim jL As New JOpcoesListagemCandidatos
        jL.Populate(AddressOf PrintListaCandidatos)
        jL.ShowDialog()

    End Sub

    Private btnLC As MLC
    ''' <summary>
    ''' Works on a deep clone so that removing lines and entries does not change the data loaded in
    ''' the children. Lines from other curricular years are dropped first. A candidature left with
    ''' no lines stays in the list.
    ''' </summary>
    Private Sub PrintListaCandidatos(doPortal As Boolean, deContinuacao As Boolean, de1Opcao As Boolean, excluirTardia As Boolean, incluirColunaTardia As Boolean)

        Dim ListaCandidaturas = GetListaCandidaturas().DeepClone
        ListaCandidaturas.ForEach(Sub(x) x.LinhasCandidatura.RemoveAll(Function(f) f.AnoCurricular <> CInt(cmbAno.SelectedValue)))

        ' The two flags remove complementary groups: with both False, every candidature is removed
        ' and the warning below is shown.
        If doPortal = False Then
            ListaCandidaturas.RemoveAll(Function(x) x.ImportadaDoPortal = True)
        End If
        If deContinuacao = False Then
            ListaCandidaturas.RemoveAll(Function(x) x.ImportadaDoPortal = False)
        End If
        ' Keeps only first-preference lines of each candidature.
        If de1Opcao Then
            ListaCandidaturas.ForEach(Sub(x) x.LinhasCandidatura.RemoveAll(Function(f) f.OrdemPreferencia <> 1))
        End If

        If excluirTardia Then
            ListaCandidaturas.RemoveAll(Function(x) x.CandidaturaTardia)
        End If

        If ListaCandidaturas Is Nothing OrElse Not ListaCandidaturas.Any Then
            MyMsg.W("Não existem candidatos para imprimir")
        Else

            btnLC = New MLC(ListaCandidaturas, GetCodAgrupamento, cmbAno.GetItemText(cmbAno.SelectedItem), incluirColunaTardia)

            btnLC.Print(False)

            AddHandler btnLC.PodesImprimir, AddressOf Ficheirolc

        End If
    End Sub

    Private Sub Ficheirolc()
        SendFile(btnLC.PDF, "ListaDeCandidatos" & btnLC.Extensao, btnLC.tipoFicheiro)
    End Sub
    Private btnIM As MLIM
    Private Sub ListaIntermunicipais()

        ' Built from the merged candidatures and the current municipality and grouping codes.
        Dim controllerInterMunicipais As New CandidaturasInterMunicipaisController(GetListaCandidaturas(), GetCodMunicipio, GetCodAgrupamento)
        ' Warns only when both the incoming and the outgoing lists are Nothing or empty.
        If (controllerInterMunicipais.CandidaturasDeFora Is Nothing OrElse controllerInterMunicipais.CandidaturasDeFora.Count = 0) AndAlso (controllerInterMunicipais.CandidaturasParaFora Is Nothing OrElse controllerInterMunicipais.CandidaturasParaFora.Count = 0) Then
            MyMsg.W("Não existem candidatos noutros municípios para listar.")
        Else

            btnIM = New MLIM(controllerInterMunicipais)
            btnIM.Print(False)
            AddHandler btnIM.PodesImprimir, AddressOf FicheiroInter


        End If

    End Sub

    Private Sub FicheiroInter()
        SendFile(btnIM.PDF, "ListaDeCandidatosNoutrosMunicipios" & btnIM.Extensao, btnIM.tipoFicheiro)
    End Sub

    Private Sub ComparadorDeCandidaturas()

        Dim jsc As New JSeleccaoDeCandidaturasComparacao
        jsc.Populate(CInt(cmbAno.SelectedValue))
        jsc.ShowDialog()

    End Sub

    Private Sub txtFiltro_Leave(sender As Object, e As EventArgs) Handles txtFiltro.Leave
        ' Restores the placeholder only when the box was left empty.
        If txtFiltro.Text = "" Then
            txtFiltro.Text = marcaAguaPesquisa
        End If
    End Sub

    Private Sub lblDocs_LinkClicked(sender As Object, e As Gizmox.WebGUI.Forms.LinkLabelLinkClickedEventArgs) Handles lblDocs.LinkClicked
        Dim jDocs As New JDocumentos
        ' Reuses the file controller created in PopulateForm.
        jDocs.Populate(controllerFicheiros)
        jDocs.ShowDialog()
    End Sub

    Private Sub btnNovasCandidaturas_Click(sender As Object, e As EventArgs) Handles btnNovasCandidaturas.Click
        NovaCandidatura()
    End Sub
End Class
