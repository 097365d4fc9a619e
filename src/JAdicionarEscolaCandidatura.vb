''' <summary>
''' Lets the user add or edit one application line, made of a school, its grouping, a curricular
''' year, a course and the subjects wanted. One of the two PopulateForm overloads must run first;
''' the editing overload keeps the given line and locks the year. Picking a year fills the courses,
''' picking a grouping fills the schools, and picking a course fills the subject grid, with each
''' step restoring the stored choices while editing. Saving validates the fields, closes and
''' disposes the form, then raises AdicionaEscola with a new line or UpdateEscola with the edited
''' one.
''' </summary>
Public Class JAdicionarEscolaCandidatura
    Public Event AdicionaEscola(linha As InovarSisoDal.CentralCandidaturas.CandidaturaLinha)
    Public Event UpdateEscola(linha As InovarSisoDal.CentralCandidaturas.CandidaturaLinha)

    ''' <summary>
    ''' Nothing means adding. Only the editing overload sets it, and every cascade checks it to
    ''' reselect stored values instead of defaults.
    ''' </summary>
    Private _linhaEdicao As InovarSisoDal.CentralCandidaturas.CandidaturaLinha

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Public Sub PopulateForm(idAno As Integer)

        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
        dirtyWarning.SetWarningCostumeTemplate("AlertGravarGrande")
        dirtyWarning.SetWarningsToEnableTo(False)

        PreencheAnos(idAno)
        PreencheAgrupamentos()

    End Sub

    ''' <summary>
    ''' The line is stored before PreencheAnos runs, because setting the year fills the courses and
    ''' PreencheCurso reads it to pick the stored course.
    ''' </summary>
    Public Sub PopulateForm(linha As InovarSisoDal.CentralCandidaturas.CandidaturaLinha)


        _linhaEdicao = linha

        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
        dirtyWarning.SetWarningCostumeTemplate("AlertGravarGrande")
        dirtyWarning.SetWarningsToEnableTo(False)

        PreencheAnos(linha.AnoCurricular)
        cmbAno.Enabled = False
        PreencheAgrupamentos()
    End Sub

    Public Sub PreencheAnos(idAno As Integer)

        Dim anos = CentralCandidaturasService.AnosCurriculares

        ' The handler is detached while binding so that assigning the source and clearing the
        ' index do not load courses. It is attached again before idAno is assigned, so that
        ' assignment does fill the courses.
        RemoveHandler cmbAno.SelectedValueChanged, AddressOf cmbAno_SelectedValueChanged

        cmbAno.ValueMember = "Item1"
        cmbAno.DisplayMember = "Item2"
        cmbAno.DataSource = anos
        cmbAno.SelectedIndex = -1
        AddHandler cmbAno.SelectedValueChanged, AddressOf cmbAno_SelectedValueChanged

        cmbAno.SelectedValue = idAno
    End Sub

    Private Sub PreencheAgrupamentos()
        Dim agrupamentos = CentralCandidaturasService.DaAgrupamentosConcelho(SharedFunctions.GetCodMunicipio)
        ' Groupings inside the current municipality come first, followed by those outside it.
        agrupamentos.AddRange(CentralCandidaturasService.DaAgrupamentosForaDoConcelho(SharedFunctions.GetCodMunicipio))
        cmbAgrupamento.ValueMember = "Cod_Agrupamento"
        cmbAgrupamento.DisplayMember = "Nome_Agrupamento"
        cmbAgrupamento.DataSource = agrupamentos

        If _linhaEdicao IsNot Nothing Then
            cmbAgrupamento.SelectedValue = _linhaEdicao.CodigoAgrupamento
            Exit Sub
        End If

        cmbAgrupamento.SelectedValue = SharedFunctions.GetCodAgrupamento
    End Sub


    Private Sub cmbAgrupamento_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbAgrupamento.SelectedValueChanged

        If cmbAgrupamento.SelectedIndex < 0 Then
            Exit Sub
        End If

        Dim codAgrupamento = CInt(cmbAgrupamento.SelectedValue)

        Dim escolas = New List(Of InovarDal.DALMISI.Escolas_Misi)

        ' A grouping at index 0 leaves the school list empty. Only later entries load their
        ' schools.
        If cmbAgrupamento.SelectedIndex > 0 Then
            escolas.AddRange(CentralCandidaturasService.DaEscolaAgrupamento(codAgrupamento))
        End If

        cmbEscola.ValueMember = "Cod_Escola"
        cmbEscola.DisplayMember = "Nome"
        cmbEscola.DataSource = escolas

        If _linhaEdicao IsNot Nothing Then
            cmbEscola.SelectedValue = _linhaEdicao.CodigoEscola
            Exit Sub
        End If

        ' The default is the first school whose code starts with "4". For example, with codes
        ' 340100 and 401234, 401234 is chosen.
        Dim escolaPreSelecionada = escolas.FirstOrDefault(Function(x) x.Cod_Escola.ToString.StartsWith("4"))

        If escolaPreSelecionada IsNot Nothing Then
            cmbEscola.SelectedValue = escolaPreSelecionada.Cod_Escola
        End If

    End Sub

    Private Sub PreencheCurso()

        Dim cursos = CentralCandidaturasService.CursosPorAno(CInt(cmbAno.SelectedValue))
        ' Code 0 at index 0 is a placeholder. The course handler ignores index 0, and saving
        ' rejects value 0.
        cursos.Insert(0, Tuple.Create(Of Integer, String)(0, "<Escolher o curso>"))
        cmbCurso.DisplayMember = "Item2"
        cmbCurso.ValueMember = "Item1"
        cmbCurso.DataSource = cursos

        If _linhaEdicao IsNot Nothing Then
            cmbCurso.SelectedValue = _linhaEdicao.CodigoCurso
            Exit Sub
        End If

        ' When adding, the first real course is selected, which loads its subjects.
        Dim primeiroCurso = cursos.FirstOrDefault(Function(x) x.Item1 <> 0)

        If primeiroCurso IsNot Nothing Then
            cmbCurso.SelectedValue = primeiroCurso.Item1
        End If

    End Sub

    Private Sub cmbcurso_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbCurso.SelectedValueChanged

        ' Both no selection (-1) and the placeholder (0) leave the grid unchanged.
        If cmbCurso.SelectedIndex <= 0 Then
            Exit Sub
        End If

        Dim codCurso = CInt(cmbCurso.SelectedValue)
        Dim idAno = CInt(cmbAno.SelectedValue)

        ' The grid is rebuilt on every course change. While editing, a subject is ticked when its
        ' name (Item3) is in DisciplinasDesejadas. Tag keeps the whole option tuple.
        dg.Rows.Clear()

        For Each opcao In CentralCandidaturasService.DaOpcoes(idAno, codCurso)

            Dim check = False

            If _linhaEdicao IsNot Nothing Then
                If _linhaEdicao.DisciplinasDesejadas.Contains(opcao.Item3) Then
                    check = True
                End If
            End If

            dg.Rows.Add(opcao.Item3, check)
            dg.LastRow.Tag = opcao
        Next

    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click

        Dim err = ""

        ' Every missing field adds its own message line, so the user sees all the problems in one
        ' warning.
        If CInt(cmbAno.SelectedValue) = 0 Then
            err &= "Não selecionou um ano curricular." & vbCrLf
        End If

        If cmbAgrupamento.SelectedValue Is Nothing OrElse CInt(cmbAgrupamento.SelectedValue) = 0 Then
            err &= "Não selecionou um agrupamento." & vbCrLf
        End If

        If cmbEscola.SelectedValue Is Nothing OrElse CInt(cmbEscola.SelectedValue) = 0 Then
            err &= "Não selecionou uma escola." & vbCrLf
        End If

        If cmbCurso.SelectedValue Is Nothing OrElse CInt(cmbCurso.SelectedValue) = 0 Then
            err &= "Não selecionou um curso." & vbCrLf
        End If

        If err <> "" Then
            EnsinoBasico.MyMsg.W(err)
            Exit Sub
        End If

        Dim disciplinas As New List(Of String)

        For Each linha As Gizmox.WebGUI.Forms.DataGridViewRow In dg.Rows

            ' Only ticked rows count, and their subject name text is collected.
            If CBool(linha.Cells(ckb.Index).Value) = True Then
                disciplinas.Add(linha.Cells(dgtDisciplinas.Index).Value.ToString)
            End If

        Next

        ' Editing changes the object passed to PopulateForm in place, so the caller's reference
        ' already reflects the changes.
        If _linhaEdicao IsNot Nothing Then
            _linhaEdicao.CodigoEscola = CInt(cmbEscola.SelectedValue)
            _linhaEdicao.NomeEscola = cmbEscola.GetItemText(cmbEscola.SelectedItem)
            _linhaEdicao.CodigoAgrupamento = CInt(cmbAgrupamento.SelectedValue)
            _linhaEdicao.AnoCurricular = CInt(cmbAno.SelectedValue)
            _linhaEdicao.CodigoCurso = CInt(cmbCurso.SelectedValue)
            _linhaEdicao.NomeCurso = cmbCurso.GetItemText(cmbCurso.SelectedItem)
            _linhaEdicao.DisciplinasDesejadas = disciplinas

            ' The event fires after Close and Dispose, so handlers receive only the line and must
            ' not read this form's controls.
            Me.Close()
            Me.Dispose()

            RaiseEvent UpdateEscola(_linhaEdicao)
            Exit Sub
        End If

        Dim ln = New InovarSisoDal.CentralCandidaturas.CandidaturaLinha

        ln.CodigoEscola = CInt(cmbEscola.SelectedValue)
        ln.NomeEscola = cmbEscola.GetItemText(cmbEscola.SelectedItem)
        ln.AnoCurricular = CInt(cmbAno.SelectedValue)
        ln.CodigoAgrupamento = CInt(cmbAgrupamento.SelectedValue)
        ln.CodigoCurso = CInt(cmbCurso.SelectedValue)
        ln.NomeCurso = cmbCurso.GetItemText(cmbCurso.SelectedItem)
        ln.DisciplinasDesejadas = disciplinas

        Me.Close()
        Me.Dispose()

        RaiseEvent AdicionaEscola(ln)

    End Sub

    Private Sub cmbAno_SelectedValueChanged(sender As Object, e As EventArgs)
        PreencheCurso()
    End Sub

    ''' <summary>
    ''' Although declared last, it is created at construction, before either PopulateForm uses it.
    ''' </summary>
    Private dirtyWarning As New EnsinoBasico.WarningOnDirty

End Class
