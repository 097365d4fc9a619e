' Shows the municipal central's enrolment candidatures for one school year in a grid and lets the
' user filter and edit them, from the point of view of the agrupamento returned by
' GetCodAgrupamento. Populate stores the year and an offers callback, then creates the controller,
' reads the permission flags and fills the filter combo. cmbAno_SelectedValueChanged must come
' after it, because it reads candidatures through that controller, rebuilds the shared
' lCandidaturas list, sends the distinct school/course offers to the callback and shows the last
' import date. PreencheGrelha redraws the grid from lCandidaturas through the text, school, course
' and combo filters, and each grid row's Tag points back to its DGRowObject. An edit click opens
' either the candidature form or a siblings view, and an edited candidature comes back through
' AtualizaCandidatura, which replaces its entry and restyles the clicked row in place.
Imports System.Drawing
Imports Gizmox.WebGUI.Forms
Imports InovarMais
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web
Imports InovarSisoDal
Imports InovarSisoDal.CentralCandidaturas
Imports InovarServices
Imports EnsinoBasico
Imports CentralMatriculas.Municipio
Imports Gizmox.WebGUI.Common

Public Class MunicipiosCentralMatriculas
    Inherits UserControlBase
    Implements IConfigureAccess

    ''' <summary>
    ''' Fixed group and descriptive name reported through IConfigureAccess for this screen.
    ''' </summary>
    Public ReadOnly Property Grupo As String Implements IConfigureAccess.Grupo
        Get
            Return "Área Gestão - Municípios"
        End Get
    End Property

    Public ReadOnly Property NomeDescritivo As String Implements IConfigureAccess.NomeDescritivo
        Get
            Return "Central de Matriculas"
        End Get
    End Property

    ''' <summary>
    ''' Returns the underlying candidatures of every loaded row, whatever grid filters are active,
    ''' because it reads lCandidaturas rather than the grid.
    ''' </summary>
    Public Overloads Function GetCandidaturasCarregadas() As List(Of CandidaturaCab)
        Return lCandidaturas.Select(Function(x) x.OriginalObject).ToList
    End Function

    ''' <summary>
    ''' Both flags are refreshed by MudaEstadoButoesCriarImportar for the current IdAno; the edit
    ''' flag is handed to the candidature form.
    ''' </summary>
    Dim CentralPermiteEdicao As Boolean
    Dim centralPermiteEnvio As Boolean
    Public Function GetSeCentralPermiteEnvio() As Boolean
        Return centralPermiteEnvio
    End Function

    ''' <summary>
    ''' Clears only the grid rows; lCandidaturas keeps its content, so a later PreencheGrelha shows
    ''' the rows again.
    ''' </summary>
    Public Overloads Sub Clear()
        dgMatriculas.Clear()
    End Sub
    ''' <summary>
    ''' Every row loaded for the selected year, before any filter; the grid shows a filtered,
    ''' reordered copy of this list.
    ''' </summary>
    Dim lCandidaturas As New List(Of DGRowObject)
    Dim AnoLetivo As Integer
    Dim IdAno As Integer
    Dim NomeAno As String

    Dim candidaturas As CandidaturasController
    ''' <summary>
    ''' Empty or Nothing filter values disable the matching filter in PreencheGrelha; changing the
    ''' year resets all three to empty.
    ''' </summary>
    Dim filtroCurso As String
    Dim filtroEscola As String
    Dim filtroTexto As String
    ''' <summary>
    ''' Grid index of the row last clicked for editing; AtualizaCandidatura restyles or removes
    ''' exactly this row.
    ''' </summary>
    Dim rowIndexEdicao As Integer

    ''' <summary>
    ''' Display row for one candidature: text fields shown in the grid plus the source
    ''' CandidaturaCab for later lookups.
    ''' </summary>
    Friend Class DGRowObject
        Public Property NomeAluno As String
        Public Property Processo As String
        Public Property NumeroIdentificacao As String
        Public Property NomeEscola As String
        Public Property NomeCurso As String
        Public Property AnoDescricao As String
        Public Property Disciplinas As String
        Public Property ImportadaDoPortal As Boolean
        Public Property OriginalObject As CandidaturaCab
        ''' <summary>
        ''' One entry per candidature line across all agrupamentos; used by the school and course
        ''' filters and by the ordering by rating.
        ''' </summary>
        Public Property Ratings As List(Of RatingDTO)
    End Class

    Friend Class RatingDTO
        Public Property Escola As String
        Public Property Curso As String
        Public Property Rating As String
    End Class

    ''' <summary>
    ''' Callback supplied by Populate; GetOfertas invokes it, so Populate must run before a year is
    ''' selected.
    ''' </summary>
    Dim actionOfertas As Action(Of List(Of EscolaECursoParaCombo))
    Public Overloads Sub Populate(anoLetivo As Integer, idAno As Integer, nomeAno As String, preencheOfertasAction As Action(Of List(Of EscolaECursoParaCombo)))

        Me.AnoLetivo = anoLetivo
        Me.IdAno = idAno
        Me.NomeAno = nomeAno
        actionOfertas = preencheOfertasAction
        FinishLoad()

    End Sub

    ''' <summary>
    ''' Creates the controller before any year is loaded; PreencheGrelhaAno and the edit click both
    ''' depend on it.
    ''' </summary>
    Private Sub FinishLoad()
        btnNovasCandidaturas.Visible = SessionHelper.Inovar
        candidaturas = New CandidaturasController
        MudaEstadoButoesCriarImportar()
        PreencheFiltros()

    End Sub

    Private Sub PreencheFiltros()
        ' The handler is detached while the data source is bound so that binding does not trigger
        ' a grid rebuild, and re-attached afterwards so only one subscription exists.
        RemoveHandler cmbFiltros.SelectedValueChanged, AddressOf cmbFiltros_SelectedValueChanged
        Dim lstFilters As New DataTable
        lstFilters.SetStructure()
        ' The keys 0 to 4 are the values tested by the Select Case blocks in PreencheGrelha and
        ' AtualizaCandidatura; 0 applies no combo filter.
        lstFilters.Rows.Add(0, "<Filtros>")
        lstFilters.Rows.Add(1, "Mostrar candidaturas por verificar")
        lstFilters.Rows.Add(2, "Mostrar candidaturas com sinalização NEE")
        lstFilters.Rows.Add(3, "Mostrar candidaturas com sinalização de irmãos")
        lstFilters.Rows.Add(4, "Mostrar candidatos com uma só preferência")
        cmbFiltros.SetDataSource(lstFilters, "Key", "Value")
        cmbFiltros.TrySetAutoDropDownWidth
        AddHandler cmbFiltros.SelectedValueChanged, AddressOf cmbFiltros_SelectedValueChanged
    End Sub

    ''' <summary>
    ''' Collects each distinct school/course pair from all lines of all loaded candidatures and
    ''' passes them to the offers callback. When nothing is loaded, the callback is not called at
    ''' all.
    ''' </summary>
    Private Sub GetOfertas()
        If lCandidaturas.Any() Then
            Dim lOfertas As New List(Of EscolaECursoParaCombo)
            For Each c In lCandidaturas
                For Each l In c.OriginalObject.LinhasCandidatura
                    ' Linear duplicate check: for example, two candidatures both listing the same
                    ' school and course yield a single offer entry.
                    If Not lOfertas.Any(Function(x) x.Curso = l.NomeCurso AndAlso x.Escola = l.NomeEscola) Then
                        lOfertas.Add(New EscolaECursoParaCombo With {.Escola = l.NomeEscola, .Curso = l.NomeCurso})
                    End If
                Next
            Next
            actionOfertas.Invoke(lOfertas)
        End If
    End Sub


    Private Sub dgMatriculas_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgMatriculas.CellClick
        ' A negative row index means a header click, which carries no row to edit.
        If e.RowIndex < 0 Then Exit Sub
        Select Case e.ColumnIndex

            Case dgtEditar.Index
                rowIndexEdicao = e.RowIndex
                ' Collects copies of the candidatures that have a sibling-flagged line in this agrupamento.
                ' They are listed after the clicked one in the siblings view; the loaded rows keep their lines.
                Dim candidaturasComIrmaos = lCandidaturas.Select(Function(x) x.OriginalObject).ToList.DeepClone

                ' Keeps only sibling-flagged lines, then only those of this agrupamento, and
                ' finally drops candidatures left with no lines.
                candidaturasComIrmaos.ForEach(Sub(x) x.LinhasCandidatura.RemoveAll(Function(f) f.TemIrmaosNaEscola = False))

                candidaturasComIrmaos.ForEach(Sub(x) x.LinhasCandidatura.RemoveAll(Function(f) f.CodigoAgrupamento <> GetCodAgrupamento()))

                candidaturasComIrmaos.RemoveAll(Function(x) x.LinhasCandidatura.Any = False)

                ' The row's Tag holds the DGRowObject set in PreencheGrelha; the candidature is
                ' reloaded by id so the dialogs work on current data rather than the loaded copy.
                Dim idCandidatura = DirectCast(dgMatriculas.Rows(e.RowIndex).Tag, DGRowObject).OriginalObject.Id
                Dim candidatura = candidaturas.getCandidaturaByID(idCandidatura)

                ' A returned id that differs from the requested one is treated as a communication
                ' failure, and no dialog opens.
                If candidatura.Id <> idCandidatura Then
                    MyMsg.W("Ocorreu um erro a comunicar com a central municipal de candidaturas")
                    Return
                End If

                ' With filter 3 (siblings), the clicked candidature goes first and the others
                ' follow; it is removed from the clone list so it is not listed twice.
                If CInt(cmbFiltros.SelectedValue) = 3 Then
                    Dim lc As New List(Of CandidaturaCab)
                    lc.Add(candidatura)
                    candidaturasComIrmaos.RemoveAll(Function(x) x.Id = candidatura.Id)
                    lc.AddRange(candidaturasComIrmaos)
                    Using f As New JIrmaosGeral
                        f.Populate(lc)
                        f.ShowDialog
                    End Using
                Else
                    Using f1 As New JMunicipiosFichaDeCandidatura
                        f1.candidatura = candidatura
                        f1.CentralPermiteEdicao = CentralPermiteEdicao
                        ' Once the form reports a saved candidature, AtualizaCandidatura updates
                        ' the list and the clicked row without reloading the year.
                        AddHandler f1.AtualizaCandidatura, AddressOf AtualizaCandidatura
                        f1.ShowDialog()
                    End Using
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Removes every loaded row with the same identification number that shares any curricular year
    ''' with the given candidature, then rebuilds the whole grid.
    ''' </summary>
    Private Sub ApagarCandidatura(_candidatura As CandidaturaCab)
        Dim nRemove = (From l In _candidatura.LinhasCandidatura Select l.AnoCurricular).ToArray()
        lCandidaturas.RemoveAll(Function(c) c.OriginalObject.NumeroDeIdentificacao = _candidatura.NumeroDeIdentificacao AndAlso _
                                    c.OriginalObject.LinhasCandidatura.Any(Function(x) x.AnoCurricular.IsIn(nRemove)))
        PreencheGrelha()
    End Sub

    ''' <summary>
    ''' Replaces the loaded entry for this candidature using the same matching rule as
    ''' ApagarCandidatura (identification number plus any shared curricular year), then appends a
    ''' fresh row object.
    ''' </summary>
    Private Sub AtualizaCandidatura(_candidatura As CandidaturaCab)
        Dim nAtualiza = (From lin In _candidatura.LinhasCandidatura Select lin.AnoCurricular).ToArray()
        lCandidaturas.RemoveAll(Function(c) c.OriginalObject.NumeroDeIdentificacao = _candidatura.NumeroDeIdentificacao AndAlso _
                                    c.OriginalObject.LinhasCandidatura.Any(Function(x) x.AnoCurricular.IsIn(nAtualiza)))

        ' The displayed school and course come from the first line in this agrupamento; First
        ' throws if the candidature has none.
        Dim l = _candidatura.LinhasCandidatura.First(Function(t) t.CodigoAgrupamento = GetCodAgrupamento)
        Dim d1 As New DGRowObject With {.NomeAluno = _candidatura.NomeAluno,
                    .Processo = CStr(_candidatura.Processo),
                    .NumeroIdentificacao = _candidatura.NumeroDeIdentificacao,
                    .NomeEscola = l.NomeEscola,
                    .NomeCurso = l.NomeCurso,
                    .AnoDescricao = l.AnoDescricao,
                    .Disciplinas = l.Disciplinas,
                    .ImportadaDoPortal = _candidatura.ImportadaDoPortal,
                    .OriginalObject = _candidatura,
                    .Ratings = _candidatura.LinhasCandidatura.Select(Function(x) New RatingDTO With {.Escola = x.NomeEscola, .Curso = x.NomeCurso, .Rating = x.Rating}).ToList()
                    }
        If ProcessoOculto(_candidatura.NumeroDeIdentificacao) Then
            d1.Processo = ""
        End If
        lCandidaturas.Add(d1)

        Dim validada = _candidatura.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = GetCodAgrupamento AndAlso x.Validada = True)
        ' Restyles the existing grid row instead of redrawing the grid, so the user's position and
        ' order are kept; the colour set here is white, then aquamarine if validated, then pink if
        ' excluded.
        Dim row = dgMatriculas.Rows(rowIndexEdicao)
        row.DefaultCellStyle.BackColor = Color.White
        If validada Then
            row.DefaultCellStyle.BackColor = Color.MediumAquamarine
        End If
        If _candidatura.ExcluidaDaSeriacao Then
            row.DefaultCellStyle.BackColor = Color.LightPink
        End If
        ' If the edited candidature no longer passes the active combo filter, its row is removed
        ' from the grid. Filter 4 is not re-checked here.
        Select Case CInt(cmbFiltros.SelectedValue)
            Case 1
                If validada Then
                    dgMatriculas.Rows.Remove(row)
                End If
            Case 2
                If Not _candidatura.NEEDeclarado Then
                    dgMatriculas.Rows.Remove(row)
                End If
            Case 3
                If Not _candidatura.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = GetCodAgrupamento AndAlso x.TemIrmaosNaEscola) Then
                    dgMatriculas.Rows.Remove(row)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Applies a school/course offer filter and redraws; empty strings switch that filter off.
    ''' </summary>
    Public Sub FiltraOferta(escola As String, curso As String)
        filtroEscola = escola
        filtroCurso = curso
        PreencheGrelha()
    End Sub

    ''' <summary>
    ''' Does nothing when no year is selected (IdAno 0 or less), leaving lCandidaturas unchanged.
    ''' </summary>
    Private Sub PreencheGrelhaAno()
        If IdAno > 0 Then
            Dim l As New List(Of DGRowObject)
            For Each c In candidaturas.getCandidaturas(IdAno)
                If c.LinhasCandidatura Is Nothing Then Continue For
                ' Skips candidatures that neither came from the portal (no portal enrolment id)
                ' nor were created manually.
                If String.IsNullOrEmpty(c.IdMatriculaDoPortal) _
                AndAlso c.CandidaturaManual = False Then Continue For ' só queremos as do portal ou manuais
                ' Each kept candidature needs a line in this agrupamento, since First throws
                ' otherwise; the displayed data comes from that line.
                Dim linha = c.LinhasCandidatura.First(Function(t) t.CodigoAgrupamento = GetCodAgrupamento)
                ' A negative school code on that line excludes the candidature from the list.
                If linha.CodigoEscola < 0 Then Continue For

                ' Fills the curricular-year description from the service's (id, description)
                ' tuples; this modifies the line object itself, so the text also reaches the edit
                ' form.
                If linha.AnoCurricular > 0 Then
                    Dim ano = CentralCandidaturasService.AnosCurriculares.FirstOrDefault(Function(x) x.Item1 = linha.AnoCurricular)
                    If ano IsNot Nothing Then
                        linha.AnoDescricao = ano.Item2
                    End If
                End If

                Dim Processo As String
                Processo = ""
                If Not ProcessoOculto(c.NumeroDeIdentificacao) Then
                    ' A process number of 0 is shown blank, and a hidden process is blank whatever
                    ' its value.
                    Processo = If(c.Processo = 0, "", c.Processo.ToString)
                End If

                Dim ratings As New List(Of RatingDTO)
                c.LinhasCandidatura. _
                  ForEach(Sub(x) ratings.Add(New RatingDTO With {
                                      .Escola = x.NomeEscola,
                                      .Curso = x.NomeCurso,
                                      .Rating = x.Rating}))

                ' School text is prefixed with the preference order, e.g. OrdemPreferencia 2 gives
                ' "2ª Opção - " followed by the reduced school name.
                Dim d1 As New DGRowObject With {.NomeAluno = c.NomeAluno,
                           .Processo = Processo,
                           .NumeroIdentificacao = c.NumeroDeIdentificacao,
                           .NomeEscola = linha.OrdemPreferencia & "ª Opção - " & linha.NomeEscola.ReduzNomeEscolaMunicipio(GetNomeMunicipio()),
                           .NomeCurso = linha.NomeCurso,
                           .AnoDescricao = linha.AnoDescricao,
                           .Disciplinas = linha.Disciplinas,
                           .OriginalObject = c,
                           .Ratings = ratings
                           }
                If ProcessoOculto(c.NumeroDeIdentificacao) Then
                    d1.Processo = ""
                End If
                l.Add(d1)
            Next
            ' The whole list is replaced at once, so rows from a previously selected year do not
            ' remain.
            lCandidaturas = l
            PreencheGrelha()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from lCandidaturas each time; every filter change, offer selection and
    ''' text search goes through here.
    ''' </summary>
    Private Sub PreencheGrelha()
        dgtEditar.SetBtConfigTemplate
        dgMatriculas.Rows.Clear()
        Label6.Text = "N.º de candidatos: 0"
        If lCandidaturas IsNot Nothing Then
            If lCandidaturas.Any Then
                ' Filters work on a deep copy so that removing rows never shrinks lCandidaturas.
                Dim l = lCandidaturas.DeepClone

                ' Filter words are matched whole against the row's tokens: "SILVA 123" keeps a row
                ' with the token SILVA or 123 in any field, while "SIL" alone does not match
                ' SILVA.
                If Not String.IsNullOrEmpty(filtroTexto) Then
                    Dim f = filtroTexto.StripAccents.ToUpper.Split(" "c).ToList
                    f.RemoveAll(Function(x) x.Trim = "")
                    For Each c In lCandidaturas
                        Dim s = GetValuesFromCandidaturaCab(c)
                        Dim filter = c.NumeroIdentificacao
                        ' When a row shares no token with the filter, every copy entry with that
                        ' identification number is removed.
                        If Not s.Intersect(f).Any() Then
                            l.RemoveAll(Function(x) x.NumeroIdentificacao = filter)
                        End If
                    Next
                End If

                If Not String.IsNullOrEmpty(filtroEscola) Then
                    ' A row passes the school or course filter if any of its lines, in any
                    ' agrupamento, matches; the grid still shows this agrupamento's line.
                    l.RemoveAll(Function(x) x.Ratings.Any(Function(f) f.Escola = filtroEscola) = False)
                End If

                If Not String.IsNullOrEmpty(filtroCurso) Then
                    l.RemoveAll(Function(x) x.Ratings.Any(Function(f) f.Curso = filtroCurso) = False)
                End If

                Dim lOrdered As IOrderedEnumerable(Of DGRowObject)
                lOrdered = l.OrderBy(Function(x) x.NomeAluno)
                ' With a school filter, ordering switches from student name to the Rating string
                ' of that school's line; FirstOrDefault finds a match because the school filter
                ' already kept only such rows.
                If Not String.IsNullOrEmpty(filtroEscola) Then
                    lOrdered = l.OrderBy(Function(x) x.Ratings.FirstOrDefault(Function(f) f.Escola = filtroEscola).Rating)
                End If

                For Each c In lOrdered

                    ' Combo filters: 1 hides rows validated in this agrupamento, 2 keeps
                    ' NEE-declared ones, 3 keeps rows with siblings flagged here, 4 keeps
                    ' single-preference candidatures whose only line is here.
                    Select Case CInt(cmbFiltros.SelectedValue)
                        Case 1
                            Dim hasIn = c.OriginalObject.LinhasCandidatura.Any(Function(linha) linha.CodigoAgrupamento = GetCodAgrupamento AndAlso linha.Validada = True)
                            If hasIn Then Continue For
                        Case 2
                            If Not c.OriginalObject.NEEDeclarado Then Continue For
                        Case 3
                            Dim hasIn = c.OriginalObject.LinhasCandidatura.Any(Function(linha) linha.CodigoAgrupamento = GetCodAgrupamento AndAlso linha.TemIrmaosNaEscola)
                            If Not hasIn Then Continue For
                        Case 4
                            If c.OriginalObject.LinhasCandidatura.Count > 1 Then Continue For
                            If c.OriginalObject.LinhasCandidatura.First.CodigoAgrupamento <> GetCodAgrupamento Then Continue For
                        Case 5
                            If Not String.IsNullOrEmpty(c.OriginalObject.Anotacoes) Then
                            Else
                                Continue For
                            End If
                    End Select

                    ' The values are in grid column order; the Nothing fills the edit-button
                    ' column and the icon fills the last column.
                    dgMatriculas.Rows.Add(
                                  c.OriginalObject.IdMatriculaDoPortal,
                                  c.NomeAluno,
                                  c.Processo,
                                  c.NumeroIdentificacao,
                                  c.NomeEscola,
                                  c.NomeCurso.ReduzNomeCursoMunicipio,
                                  c.Disciplinas,
                                  Nothing,
                                  InovarAlunos.EmbeddedResources.MyResources.GetIcon(InovarAlunos.EmbeddedResources.MyResourcesIcons.Eye_Green)
                                  )
                    ' CellClick reads this Tag to find the candidature behind a clicked row.
                    dgMatriculas.LastRow.Tag = c

                    ' Later colours override earlier ones: a validated, excluded, manual
                    ' candidature ends up yellow.
                    Dim hasValidation = c.OriginalObject.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = GetCodAgrupamento AndAlso x.Validada)
                    If hasValidation Then
                        dgMatriculas.LastRow.DefaultCellStyle.BackColor = Color.MediumAquamarine
                    End If
                    If c.OriginalObject.ExcluidaDaSeriacao Then
                        dgMatriculas.LastRow.DefaultCellStyle.BackColor = Color.LightPink
                    End If
                    If c.OriginalObject.CandidaturaManual Then
                        dgMatriculas.LastRow.DefaultCellStyle.BackColor = Color.Yellow
                    End If

                Next

                ' The count reflects the filtered grid, not lCandidaturas.
                Label6.Text = "N.º de candidatos: " & dgMatriculas.RowCount

            End If
        End If
    End Sub
    ''' <summary>
    ''' Called when another year is chosen: resets the text, school and course filters, re-reads
    ''' permissions for the new IdAno, then reloads. The offers are computed after the grid, because
    ''' GetOfertas reads the new lCandidaturas.
    ''' </summary>
    Public Sub cmbAno_SelectedValueChanged(idAno As Integer, nomeAno As String)

        Me.IdAno = idAno
        Me.NomeAno = nomeAno


        filtroCurso = ""
        filtroEscola = ""
        filtroTexto = ""

        MudaEstadoButoesCriarImportar()

        PreencheGrelhaAno()
        GetOfertas()
        lblAviso.Text = candidaturas.getLastImportDate(idAno)
    End Sub
    ''' <summary>
    ''' Builds the search tokens for a row: each non-empty text field without accents, uppercased
    ''' and split on spaces, plus the portal enrolment id added as is.
    ''' </summary>
    Private Function GetValuesFromCandidaturaCab(cand As DGRowObject) As List(Of String)
        Dim l As New List(Of String)
        If cand.NomeAluno IsNot Nothing Then l.AddRange(cand.NomeAluno.StripAccents.ToUpper.Split(" "c))
        If cand.Processo IsNot Nothing Then l.AddRange(cand.Processo.StripAccents.ToUpper.Split(" "c))
        If cand.NumeroIdentificacao IsNot Nothing Then l.AddRange(cand.NumeroIdentificacao.StripAccents.ToUpper.Split(" "c))
        If cand.NomeEscola IsNot Nothing Then l.AddRange(cand.NomeEscola.StripAccents.ToUpper.Split(" "c))
        If cand.NomeCurso IsNot Nothing Then l.AddRange(cand.NomeCurso.StripAccents.ToUpper.Split(" "c))
        If cand.AnoDescricao IsNot Nothing Then l.AddRange(cand.AnoDescricao.StripAccents.ToUpper.Split(" "c))
        If cand.Disciplinas IsNot Nothing Then l.AddRange(cand.Disciplinas.StripAccents.ToUpper.Split(" "c))

        If Not String.IsNullOrEmpty(cand.OriginalObject.IdMatriculaDoPortal) Then l.Add(cand.OriginalObject.IdMatriculaDoPortal.ToString)
        Return l
    End Function
    ''' <summary>
    ''' Stores the search text and redraws; the text is only tokenised inside PreencheGrelha.
    ''' </summary>
    Public Sub btnFiltro_Click(txtFiltro As String)
        filtroTexto = txtFiltro
        PreencheGrelha()
    End Sub
    Public Sub btnLimpar_Click()
        filtroTexto = ""
        PreencheGrelha()
    End Sub
    ''' <summary>
    ''' Exports the grid as currently filtered and ordered, using the header texts as column names.
    ''' </summary>
    Private Sub btExcel_Click(sender As Object, e As EventArgs) Handles btExcel.Click
        MyBase.SendFile(
            dgMatriculas.ToDataTableByHeaderText(True, Nothing).ExportToNewXLSXByteArrayExcel(False, ""),
            "Candidaturas.xlsx",
            InovarMais.Core.Shared.DownloadContentType.Excel)
    End Sub

    ''' <summary>
    ''' Permissions depend on the year id, so this has to run again whenever IdAno changes.
    ''' </summary>
    Private Sub MudaEstadoButoesCriarImportar()
        centralPermiteEnvio = SharedFunctions.CentralPermiteEnvio(IdAno)
        CentralPermiteEdicao = SharedFunctions.CentralPermiteEdicao(IdAno)
    End Sub

    ''' <summary>
    ''' Year ids up to and including 0, and those below 14, are refused with the same warning before
    ''' any form opens.
    ''' </summary>
    Private Sub NovaCandidaturaReingresso()
        If IdAno <= 0 Then
            MyMsg.W("Deve ter selecionado o 10.º ano para poder criar candidaturas de reingresso")
            Return
        End If
        If IdAno < 14 Then
            MyMsg.W("Deve ter selecionado o 10.º ano para poder criar candidaturas de reingresso")
            Return
        End If
        ' The reingresso form receives the distinct identification numbers already loaded, as
        ' duplicate rows per student would otherwise repeat them.
        Dim ln = (From c In lCandidaturas Select c.NumeroIdentificacao).Distinct.ToList
        Dim fMudancacurso As New JCandidaturasMudancaCurso
        fMudancacurso.PopulateForm(ln)
        fMudancacurso.ShowDialog()
    End Sub

    Private Sub btnNovasCandidaturas_Click(sender As Object, e As EventArgs) Handles btnNovasCandidaturas.Click
        NovaCandidaturaReingresso()
    End Sub
    Private Sub ckbNaoValidadas_CheckedChanged(sender As Object, e As EventArgs)
        PreencheGrelha()
    End Sub

    ''' <summary>
    ''' The mass school-change form gets all loaded candidatures and RefreshMenu as its callback.
    ''' </summary>
    Public Sub AbreMudancaDeEscola()
        Dim f As New JMudancaDeEscolaEmMass
        f.Populate((From c In lCandidaturas Select c.OriginalObject).ToList, AddressOf RefreshMenu)
        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' Re-runs the year selection for the same year, which clears the filters and reloads
    ''' everything from the controller.
    ''' </summary>
    Private Sub RefreshMenu()
        Me.cmbAno_SelectedValueChanged(IdAno, NomeAno)
    End Sub

    ''' <summary>
    ''' Attached and detached by PreencheFiltros rather than by a Handles clause.
    ''' </summary>
    Private Sub cmbFiltros_SelectedValueChanged(sender As Object, e As EventArgs)
        PreencheGrelha()
    End Sub
End Class
