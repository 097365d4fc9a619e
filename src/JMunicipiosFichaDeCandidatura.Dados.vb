' Fills the application-form screen from the loaded `candidatura` and decides which controls are
' shown and which can be edited. PreencheDados copies the student, guardian and option data into
' the controls. For applications imported from the portal it then calls TrancarFormPorImportacao.
' That routine works out EditaCamposExtra and EditaRPT from CentralPermiteEdicao and the grouping
' codes on the lines, and DestrancaFormParaEscolaAnoAnterior may then turn extra editing back on.
' Clicking the image cell of an option row opens a dialog that reports back through AtualizaDados,
' which swaps the line and redraws the grid.
Imports CentralMatriculas.CentralCandidaturasService
Imports CentralMatriculas.CandidaturasController
Imports CentralMatriculas.SharedFunctions
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports InovarSisoDal.CentralCandidaturas
Imports InovarServices
Imports InovarDal
Imports InovarDal.DALIDENT
Imports EnsinoBasico.Utils
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Partial Public Class JMunicipiosFichaDeCandidatura
    Inherits InovarMais.Core.Web.FormBase


    ''' <summary>
    ''' Reads `candidatura` and writes only to controls. The lock applied by
    ''' TrancarFormPorImportacao near the end runs after the values and the txtProcesso-based locks
    ''' are set, so its disabling wins over them.
    ''' </summary>
    Sub PreencheDados()

        Dim TextoToolTip As String = "Com necessidades educativas específicas de acordo com o previsto nos artigos 27.º e 36.º do Decreto -Lei n.º 54/2018, de 6 de julho, na redação conferida pela Lei n.º 116/2019, de 13 de setembro."
        Dim textoCei As String = "PEI ou apoio CAA"

        ' Uses the non-short-circuit Or, so both Any scans always run. For example, a single
        ' non-professional line with course code 480 hides the column, while a professional line
        ' shows it whatever its code is.
        dgtPS.Visible = (candidatura.LinhasCandidatura.Any(Function(x) x.CursoProfissional) Or Not candidatura.LinhasCandidatura.Any(Function(x) x.CodigoCurso.IsIn({480, 521, 276, 277, 278, 279, 280, 281})))

        ' When the column is hidden, the options column is widened by 25 instead.
        If Not dgtPS.Visible Then
            Dim w As Integer = Me.dgtOpcoes.Width
            w += 25
            dgtOpcoes.Width = w
        End If



        ckbCEI.Text = textoCei
        ToolTip1.SetToolTip(ckbCEI, TextoToolTip)
        ToolTip1.SetToolTip(btnCei, TextoToolTip)

        ' A postponement is detected from JustificacaoDaExclusao. In that case the exclusion
        ' checkbox and reason are hidden and the postponement notice is shown.
        If CandidaturasController.VerificaSeAdiamento(candidatura.JustificacaoDaExclusao) Then
            'esconder coisas do adiamento
            Me.ckbExcluirDaSeriacao.Visible = False
            Me.cmbMotivoDaExclusao.Visible = False
            lblAvisoAdiamento.Text = CandidaturasController.GetTextoAdiamento()
            lblAvisoAdiamento.Visible = True
        Else
            Me.ckbExcluirDaSeriacao.Visible = True
            Me.cmbMotivoDaExclusao.Visible = True
            lblAvisoAdiamento.Visible = False
            Me.ckbExcluirDaSeriacao.Checked = candidatura.ExcluidaDaSeriacao
        End If

        ' A process number of 0 is shown as empty. This emptiness is what later decides whether
        ' the identity fields are locked.
        If Not ProcessoOculto(candidatura.NumeroDeIdentificacao) Then
            Me.txtProcesso.Text = If(candidatura.Processo = 0, "", candidatura.Processo.ToString)
        End If

        lblIDMatricula.Visible = False
        Me.txtIDMatricula.Visible = False

        If Not String.IsNullOrEmpty(candidatura.IdMatriculaDoPortal) Then
            lblIDMatricula.Visible = True
            Me.txtIDMatricula.Visible = True
            txtIDMatricula.Text = candidatura.IdMatriculaDoPortal.ToString()
        End If

        Me.txtDocIndAluno.Text = candidatura.NumeroDeIdentificacao
        Me.txtNomeAluno.Text = candidatura.NomeAluno

        ' 1 January 1900 is treated as "no date", and today's date is shown instead. A real date
        ' is converted to local time before being formatted as dd-MM-yyyy.
        txtDtnNascimento.Text = If(candidatura.DataNascimento <> New Date(1900, 1, 1), candidatura.DataNascimento.ToLocalTime().ToString("dd-MM-yyyy"), Dates.To_ddmmyyyy_ZeroPadded(Date.Now))
        Me.txtMoradaAluno.Text = candidatura.MoaradaAluno
        ' The placeholder postal code "0000-000" is shown as blank here and for both guardian
        ' addresses below.
        Me.txtCodPostalAluno.Text = If(candidatura.CodigoPostalAluno = "0000-000", "", candidatura.CodigoPostalAluno)
        Me.txtLocalidadeAluno.Text = candidatura.LocalidadeAluno

        lblTemNEE.Visible = False
        If candidatura.NEEDeclarado Then
            lblTemNEE.Visible = True
        End If

        Me.ckbMilitar.Checked = candidatura.MilitarAtivoEncEduc

        ' The handler is detached while Checked is set from data, so loading the form does not run
        ' the change logic as if the user had clicked. The same pattern is used for ckbCEI and
        ' ckbValidada.
        RemoveHandler Me.CKBReduzTurma.CheckedChanged, AddressOf Me.CKBReduzTurma_CheckedChanged
        Me.CKBReduzTurma.Checked = candidatura.NeeReduzTurma
        AddHandler Me.CKBReduzTurma.CheckedChanged, AddressOf Me.CKBReduzTurma_CheckedChanged


        RemoveHandler Me.ckbCEI.CheckedChanged, AddressOf Me.ckbCEI_CheckedChanged
        Me.ckbCEI.Checked = candidatura.NeeCei
        AddHandler Me.ckbCEI.CheckedChanged, AddressOf Me.ckbCEI_CheckedChanged

        Dim linhaPrincipal = candidatura.LinhasCandidatura.OrderBy(Function(x) x.OrdemPreferencia).FirstOrDefault(Function(x) SharedFunctions.ListaAgrupamentos().Contains(x.CodigoAgrupamento))

        If linhaPrincipal IsNot Nothing Then
            Dim nome = CentralCandidaturasService.DaNomeAgrupamentoOuEscola(linhaPrincipal.CodigoAgrupamento)
            GroupBox3.Text = $"Dados da candidatura (editável por {nome})"
        Else
            GroupBox3.Text = $"Dados da candidatura"
        End If


        ' Follows the checkbox value just loaded, since the handler was detached while it was set.
        lblRTP.Visible = CKBReduzTurma.Checked

        Me.CKBPaisMenoresEEstudantes.Checked = candidatura.PaisEstudantesMenores
        Me.ckbTardia.Checked = candidatura.CandidaturaTardia
        Me.cmbDocIdenEE.SelectedValue = candidatura.TipoDocIDEncEduc
        Me.txtDocIndEE.Text = candidatura.DocumentoIDEncEduc
        Me.txtNomeEE.Text = candidatura.NomeEncEduc
        Me.txtMoradaResidenciaEE.Text = candidatura.MoaradaResidenciaEncEduc
        Me.txtCodPostalResidenciaEE.Text = If(candidatura.CodigoPostalResidenciaEncEduc = "0000-000", "", candidatura.CodigoPostalResidenciaEncEduc)
        Me.txtLocalidadeResidenciaEE.Text = candidatura.LocalidadeResidenciaEncEduc

        ' Null or empty entries are removed before joining. A phone number with no email therefore
        ' shows just the number, without a trailing "; ".
        Dim contactos As New List(Of String) From {candidatura.TelemovelEncEduc, candidatura.EmailEncEduc}
        contactos.RemoveAll(Function(x) String.IsNullOrEmpty(x))

        txtContactos.Text = String.Join("; ", contactos)

        Me.txtMoradaEmpregoEE.Text = candidatura.MoaradaTrabalhoEncEduc
        Me.txtCodPostalEmpregoEE.Text = If(candidatura.CodigoPostalTrabalhoEncEduc = "0000-000", "", candidatura.CodigoPostalTrabalhoEncEduc)
        Me.txtLocalidadeEmpregoEE.Text = candidatura.LocalidadeTrabalhoEncEduc
        Me.ckbRepetente.Checked = candidatura.Repetente
        Me.cmbAgrupamento.SelectedValue = candidatura.CodigoAgrupamentoAnoAnterior

        Me.cmbAbonoFam.SelectedValue = candidatura.EscalaoAbonoFamilia

        RemoveHandler Me.ckbValidada.CheckedChanged, AddressOf Me.ckbValidada_CheckedChanged
        ' Checked when any line belonging to the current grouping is validated.
        Me.ckbValidada.Checked = candidatura.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = GetCodAgrupamento() AndAlso x.Validada)
        AddHandler Me.ckbValidada.CheckedChanged, AddressOf Me.ckbValidada_CheckedChanged

        ' Once a process number exists, the student identity fields can no longer be edited.
        If Me.txtProcesso.Text <> "" Then
            Me.txtProcesso.Enabled = False
            Me.txtDocIndAluno.Enabled = False
            Me.txtCodPostalAluno.Enabled = False
            Me.txtMoradaAluno.Enabled = False
            Me.txtDtnNascimento.Enabled = False
            Me.txtNomeAluno.Enabled = False
        End If


        Me.cmbAgrupamento.SelectedValue = candidatura.CodigoAgrupamentoAnoAnterior
        Me.cmbEscola.SelectedValue = candidatura.CodigoEscolaAnoAnterior


        cmbProveniencia.Text = candidatura.Proveniencia

        ' Portal-imported applications go through the lock rules. Manual ones keep the enabled
        ' states set above.
        If candidatura.ImportadaDoPortal Then
            TrancarFormPorImportacao()
        End If

        ' Lines for curricular year 1 or 5 show the late-application box, and only year 1 shows
        ' the student-parents box. The postpone button needs a year-5 line plus edit permission,
        ' or an Inovar session on its own.
        ckbTardia.Visible = candidatura.LinhasCandidatura.Any(Function(x) x.AnoCurricular.IsIn({1, 5}))
        CKBPaisMenoresEEstudantes.Visible = candidatura.LinhasCandidatura.Any(Function(x) x.AnoCurricular = 1)
        btnAdiarIngresso.Visible = (candidatura.LinhasCandidatura.Any(Function(x) x.AnoCurricular = 5) AndAlso CentralPermiteEdicao) Or SessionHelper.Inovar
    End Sub

    ''' <summary>
    ''' Can only turn EditaCamposExtra on, never off. It requires the previous-year grouping to be
    ''' the current one, a student record found by process number, a positive enrolment id for
    ''' AnoLetivo - 1, and CentralPermiteEdicao.
    ''' </summary>
    Private Sub DestrancaFormParaEscolaAnoAnterior()
        If candidatura.CodigoAgrupamentoAnoAnterior = GetCodAgrupamento() Then
            Dim anoAnterior = candidatura.AnoLetivo - 1

            Dim identAluno As IdentAluno = New IdentAluno(IdentAluno.Columns.NumeroProcesso, candidatura.Processo)

            If Not identAluno.IsNew Then
                Dim idMatriculaAnoAnterior = New InovarServices.EnsinoBasico.MatriculaService().DaIDMatriculaPeloAnoLectivo(identAluno.Pk_IdentAluno, anoAnterior)

                If idMatriculaAnoAnterior > 0 AndAlso CentralPermiteEdicao Then
                    Me.EditaCamposExtra = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts from locked extra fields and sets EditaRPT from CentralPermiteEdicao. The first
    ''' matching branch then grants extra editing.
    ''' </summary>
    Private Sub TrancarFormPorImportacao()
        EditaCamposExtra = False
        EditaRPT = CentralPermiteEdicao

        Dim codAgrupamento = GetCodAgrupamento()
        ' Find returns nothing when no line has order 1, so the null-conditional gives an empty
        ' value, which HasValue checks before the comparison.
        Dim codAgrupamentoLinha1 = candidatura.LinhasCandidatura.Find(Function(x) x.OrdemPreferencia = 1)?.CodigoAgrupamento

        Dim linhaPrincipal = candidatura.LinhasCandidatura.OrderBy(Function(x) x.OrdemPreferencia).FirstOrDefault(Function(x) SharedFunctions.ListaAgrupamentos().Contains(x.CodigoAgrupamento))
        ' Portal case: extra editing is allowed only when the current grouping owns the
        ' first-preference line.
        If CentralPermiteEdicao AndAlso candidatura.ImportadaDoPortal AndAlso codAgrupamentoLinha1.HasValue AndAlso codAgrupamento = codAgrupamentoLinha1 Then
            'atraves portal e agrupamento é o mesmo da primeira opção
            EditaCamposExtra = True

        ElseIf CentralPermiteEdicao AndAlso Not candidatura.ImportadaDoPortal AndAlso candidatura.CodigoAgrupamentoMISIEnvio = codAgrupamento Then
            'nao foi importado pelo portal e e o primeiro q enviou
            EditaCamposExtra = True

        ElseIf Not candidatura.ImportadaDoPortal AndAlso CentralPermiteEdicao Then
            'form manual e tem permissão de edicao
            EditaCamposExtra = True


        ElseIf linhaPrincipal IsNot Nothing AndAlso linhaPrincipal.CodigoAgrupamento = codAgrupamento Then
            'é um dos agrupamentos da linha principal
            EditaCamposExtra = True
        End If

        ' Runs after the branches, so a previous-year enrolment can still unlock the extra fields.
        DestrancaFormParaEscolaAnoAnterior()

        btnAdiarIngresso.Visible = (candidatura.LinhasCandidatura.Any(Function(x) x.AnoCurricular = 5) AndAlso CentralPermiteEdicao) Or SessionHelper.Inovar

        ckbTardia.Enabled = EditaCamposExtra
        ckbRepetente.Enabled = EditaCamposExtra
        CKBPaisMenoresEEstudantes.Enabled = EditaCamposExtra
        cmbAgrupamento.Enabled = EditaCamposExtra
        cmbEscola.Enabled = EditaCamposExtra
        ' With extra editing allowed, only provenance and the core identity fields are disabled,
        ' and the method returns before the group-wide lock.
        If EditaCamposExtra Then
            cmbProveniencia.Enabled = False
            txtNomeAluno.Enabled = False
            txtDocIndAluno.Enabled = False
            txtProcesso.Enabled = False
            txtCodPostalAluno.Enabled = False
            Return
        End If

        ' Otherwise every control in the three group boxes is disabled, and the RPT-related
        ' checkboxes and the save button are then re-enabled according to EditaRPT.
        For Each ctrl As Control In GroupBox1.Controls
            ctrl.Enabled = False
        Next

        For Each ctrl As Control In GroupBox2.Controls
            ctrl.Enabled = False
        Next

        For Each ctrl As Control In GroupBox3.Controls
            ctrl.Enabled = False
        Next

        ckbMilitar.Enabled = EditaRPT
        ckbCEI.Enabled = EditaRPT
        CKBReduzTurma.Enabled = EditaRPT
        btnGuardar.Enabled = EditaRPT

        ' For this one grouping code, the previous-year grouping and school combos stay editable
        ' even under the full lock.
        If GetCodAgrupamento() = 1105158 Then
            cmbAgrupamento.Enabled = True
            cmbEscola.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' RowIndex is negative for header clicks. Each row's Tag holds its CandidaturaLinha, and only
    ''' the image column reacts.
    ''' </summary>
    Private Sub dgEscolas_CellClick(sender As Object, e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles dgEscolas.CellClick
        If e.RowIndex < 0 Then Exit Sub

        Dim linha = DirectCast(dgEscolas.Rows(e.RowIndex).Tag, CandidaturaLinha)

        If linha IsNot Nothing AndAlso e.ColumnIndex = dgtImagem.Index Then

            ' Lines of the current grouping open the edit dialog, which is given the lines with a
            ' smaller preference number. Lines of groupings outside ListaAgrupamentos open the
            ' not-placed dialog. Lines of other listed groupings do nothing.
            If linha.CodigoAgrupamento = GetCodAgrupamento() Then
                Dim win = New JMunicipiosInserirEscolaCandidatura() With {
                                    .PodeEditar = CentralPermiteEdicao,
                                    .ImportadaDoPortal = candidatura.ImportadaDoPortal,
                                    .ordemMenor = candidatura.LinhasCandidatura.Where(Function(x) x.OrdemPreferencia < linha.OrdemPreferencia).ToList()
                                }

                win.PopulateForm(linha, candidatura)
                AddHandler win.AtualizaDados, AddressOf AtualizaDados
                win.ShowDialog()

            ElseIf Not SharedFunctions.ListaAgrupamentos().Contains(linha.CodigoAgrupamento) Then
                Dim win = New JSinalizarNaoColocado
                win.Populate(AddressOf AtualizaDados, linha)
                win.ShowDialog()
            End If

        End If


    End Sub

    ''' <summary>
    ''' Lines are matched by Id. The edited line is appended at the end, not in preference order.
    ''' </summary>
    Private Sub AtualizaDados(linha As CandidaturaLinha)

        ' Clears the edit-mode flag of the dirty warning. Every line sharing the Id is removed, so
        ' duplicates collapse into the one returned line before the grid is rebuilt.
        dirtyWarning.IsInEditMode = False
        candidatura.LinhasCandidatura.RemoveAll(Function(x) x.Id = linha.Id)
        candidatura.LinhasCandidatura.Add(linha)
        PreencheEscolas()

    End Sub


    ''' <summary>
    ''' Lists the groupings of the session's municipality. Display and value members are set before
    ''' DataSource so that binding uses them.
    ''' </summary>
    Private Sub PreencheAgrupamentos()

        Dim lista = CentralCandidaturasService.DaAgrupamentosConcelho(SessionHelper.CodigoMunicipio)

        cmbAgrupamento.DisplayMember = "Nome_Agrupamento"
        cmbAgrupamento.ValueMember = "Cod_Agrupamento"
        cmbAgrupamento.DataSource = lista

    End Sub

    Private Sub PreencheCMBEscolas()

        ' Only a positive grouping value reloads the school list. The previous list is kept
        ' otherwise.
        If CInteger(cmbAgrupamento.SelectedValue) > 0 Then

            Dim lista As List(Of InovarDal.DALMISI.Escolas_Misi) = CentralCandidaturasService.DaEscolaAgrupamento(CInt(cmbAgrupamento.SelectedValue))

            cmbEscola.ValueMember = "Cod_Escola"
            cmbEscola.DisplayMember = "Nome"
            cmbEscola.DataSource = lista

            ' Provenance is derived only while the grouping combo has focus. Selections made from
            ' code, as in PreencheDados, therefore keep the saved Proveniencia.
            If cmbAgrupamento.Focused Then

                Dim item = CType(cmbAgrupamento.SelectedItem, DALMISI.Agrupamentos_Misi)

                ' Two special cases map to fixed provenance values 1 and 2. Any other grouping
                ' asks the service for the code, using the municipality and grouping.
                If item.Cod_Agrupamento = 999999 Then
                    cmbProveniencia.SelectedValue = 1
                ElseIf item.Pk_AgrupamentoMISI = -1 Then
                    cmbProveniencia.SelectedValue = 2
                Else
                    cmbProveniencia.SelectedValue = CentralCandidaturasService.DaCodigoProveniencia(GetCodMunicipio(), item.Cod_Agrupamento)
                End If

            End If

        End If

    End Sub


End Class
