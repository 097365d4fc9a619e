' Shows in a grid the students' applications for a chosen school year that still have a
' first-preference line at a school, and lets the user filter them and open each one for editing.
' Populate creates the controller and must run before cmbAno_SelectedValueChanged or RefreshMenu,
' because only it assigns that controller. GetCandidaturasAndFill loads the data into
' lCandidaturas, and PreencheGrelha rebuilds the grid from it after applying the text filter and
' then the school and course filter. A grid click stores the row index in rowIndexClick, and the
' dialogs' callbacks use that index to update that row in place.
Imports System.Drawing
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Forms.SystemExtensions.TextBoxExtensions
Imports InovarDal
Imports InovarSisoDal.CentralCandidaturas
Imports InovarMais.Core.Extensions

Public Class MenuAlunosQueContinuam
    Inherits InovarMais.Core.Web.UserControlBase


    Private _idAno As Int32
    Private controller As AlunosQueContinuamController

    Public Sub Populate(idAno As Integer)
        _idAno = idAno

        controller = New AlunosQueContinuamController()

        GetCandidaturasAndFill()
    End Sub

    ''' <summary>
    ''' Every row built for the loaded year, with no filter applied. PreencheGrelha works on a copy
    ''' of it, and the dialog callbacks add and remove entries in it.
    ''' </summary>
    Private lCandidaturas As List(Of DGRowObject)
    ''' <summary>
    ''' Set only by cmbAno_SelectedValueChanged, so it stays False after Populate alone. It is
    ''' passed to both detail dialogs.
    ''' </summary>
    Private centralPermiteEdicao As Boolean
    Private filtroCurso As String
    Private filtroEscola As String
    Private filtroTexto As String

    ''' <summary>
    ''' Returns the candidaturas behind every loaded row, whatever filters are active.
    ''' </summary>
    Public Function GetCandidaturasCarregadas() As List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab)

        Return lCandidaturas.Select(Function(x) x.OriginalObject).ToList()

    End Function

    ''' <summary>
    ''' Empties only the grid. lCandidaturas and the filters remain, so a later PreencheGrelha shows
    ''' the rows again.
    ''' </summary>
    Public Sub Clear()

        DG.Clear()

    End Sub


    ''' <summary>
    ''' Rebuilds lCandidaturas from scratch for _idAno, keeping one row per candidatura that has a
    ''' line with OrdemPreferencia 1 and CodigoEscola above zero. Candidaturas with no lines or no
    ''' such line are left out, and filters set earlier still apply when the grid is filled.
    ''' </summary>
    Private Sub GetCandidaturasAndFill()

        lCandidaturas = New List(Of DGRowObject)

        EnsinoBasico.UiExtensions.SetBtConfigTemplate(dgtEditar)

        Dim lcandidaturasCaps = controller.GetAlunos(_idAno)

        For Each cand In lcandidaturasCaps
            'cada cand tem de gerar uma linha para a DG
            If cand.LinhasCandidatura IsNot Nothing Then

                If cand.LinhasCandidatura.Any(Function(l) l.OrdemPreferencia = 1 AndAlso l.CodigoEscola > 0) Then
                    ' há candidaturas ainda para processar


                    Dim lcand As CandidaturaLinha = cand.LinhasCandidatura.First(Function(l) l.OrdemPreferencia = 1 AndAlso l.CodigoEscola > 0)

                    If lcand.CodigoEscola >= 0 Then

                        If lcand.AnoCurricular > 0 Then
                            ' Looks up the curricular year in the service's list of pairs, where
                            ' Item1 is the year number and Item2 its description. The description
                            ' is written onto the candidatura line itself, so the loaded object
                            ' changes too.
                            Dim ano = CentralCandidaturasService.AnosCurriculares.FirstOrDefault(Function(x) x.Item1 = lcand.AnoCurricular)
                            If ano IsNot Nothing Then
                                lcand.AnoDescricao = ano.Item2
                            End If
                        End If

                        Dim processo As String = ""
                        ' The process shows as empty when ProcessoOculto holds for this
                        ' identification number, or when it is 0. Otherwise it shows as text, so
                        ' 1234 becomes "1234".
                        If Not SharedFunctions.ProcessoOculto(cand.NumeroDeIdentificacao) Then
                            processo = If(cand.Processo = 0, "", cand.Processo.ToString)
                        End If

                        Dim dgcand As New DGRowObject
                        With dgcand
                            .NomeAluno = cand.NomeAluno
                            .Processo = processo
                            .NumeroIdentificacao = cand.NumeroDeIdentificacao
                            .NomeEscola = lcand.NomeEscola
                            .NomeCurso = lcand.NomeCurso
                            .AnoDescricao = lcand.AnoDescricao
                            .Disciplinas = lcand.Disciplinas
                            .ImportadaDoPortal = cand.ImportadaDoPortal
                            ' Keeps the loaded candidatura so the dialogs and
                            ' GetCandidaturasCarregadas work on it rather than on the display
                            ' strings.
                            .OriginalObject = cand
                        End With

                        lCandidaturas.Add(dgcand)

                    End If

                End If

            End If
        Next

        PreencheGrelha()

    End Sub

    ''' <summary>
    ''' Stores the school and course names and redraws. The text filter set through btnFiltro_Click
    ''' stays in force.
    ''' </summary>
    Public Sub Filtra(escola As String, curso As String)

        filtroEscola = escola
        filtroCurso = curso

        PreencheGrelha()

    End Sub

    Private Sub PreencheGrelha()

        DG.Clear()

        ' Filters remove from this copy of the list so lCandidaturas keeps every loaded application
        ' and clearing a filter needs no reload; rows carry the loaded entries themselves.
        Dim lCand = lCandidaturas.ToList()

        If Not String.IsNullOrEmpty(filtroTexto) Then

            ' Cria uma lista com as keywords
            ' e faz as remoções sempre case-insensitive
            Dim keywords = filtroTexto.StripAccents.ToUpper().
                Split(" "c).
                ToList()

            ' Drops the empty tokens that repeated spaces leave, so "ANA  SILVA" yields two
            ' keywords.
            keywords.RemoveAll(Function(x) x.Trim = "")

            For Each cand In lCandidaturas

                Dim fields = GetValuesFromCandidaturaCab(cand)
                Dim numeroIdentificacao As String = cand.NumeroIdentificacao

                ' A row stays when at least one keyword equals a whole word of its fields.
                ' Matching is exact, not by substring, so "silva 12" keeps "Ana Silva" but "SIL"
                ' does not. A failing row removes every copied row with the same identification
                ' number.
                If Not fields.Intersect(keywords).Any() Then
                    lCand.RemoveAll(Function(x) x.NumeroIdentificacao = numeroIdentificacao)
                End If

            Next

        End If

        ' A row is removed when its school or its course differs from the stored value, so both
        ' names are compared even when only one filter was given.
        If Not String.IsNullOrEmpty(filtroEscola) OrElse
           Not String.IsNullOrEmpty(filtroCurso) Then

            lCand.RemoveAll(Function(x) x.NomeEscola <> filtroEscola OrElse
                                        x.NomeCurso <> filtroCurso)
        End If

        ' Rows go in ordered by student name. School and course names are shortened for display,
        ' while the Tag keeps the full DGRowObject.
        For Each dgcand In lCand.OrderBy(Function(x) x.NomeAluno)

            DG.Rows.Add(dgcand.NomeAluno,
                        dgcand.Processo,
                        dgcand.NumeroIdentificacao,
                        dgcand.NomeEscola.ReduzNomeEscolaMunicipio(SharedFunctions.GetNomeMunicipio()),
                        dgcand.NomeCurso.ReduzNomeCursoMunicipio(),
                        dgcand.Disciplinas,
                        dgcand.ImportadaDoPortal)

            DG.LastRow().Tag = dgcand
            If dgcand.OriginalObject.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento AndAlso x.Validada) Then
                DG.LastRow.DefaultCellStyle.BackColor = Color.MediumAquamarine
            End If
            ' Set after the validated colour, so an excluded candidatura shows pink even when a
            ' line of this agrupamento is validated.
            If dgcand.OriginalObject.ExcluidaDaSeriacao Then
                DG.LastRow.DefaultCellStyle.BackColor = Color.LightPink
            End If

        Next

        ' Counts the grid rows, so the number reflects the active filters.
        Me.Label6.Text = "N.º de alunos: " & DG.Rows.Count

    End Sub

    ''' <summary>
    ''' Does a full reload for a year: it refreshes the edit permission and the last-import notice,
    ''' then rebuilds the list with the controller created by Populate.
    ''' </summary>
    Public Sub cmbAno_SelectedValueChanged(idAno As Int32)

        _idAno = idAno

        centralPermiteEdicao = SharedFunctions.CentralPermiteEdicao(idAno)

        lblAviso.Text = New CandidaturasController().getLastImportDate(idAno)

        GetCandidaturasAndFill()
    End Sub


    ''' <summary>
    ''' Collects the tokens the text filter compares against. Each non-null display field is
    ''' stripped of accents, upper-cased and split on spaces, and the portal enrolment id is added
    ''' upper-cased but not split or stripped.
    ''' </summary>
    Private Function GetValuesFromCandidaturaCab(cand As DGRowObject) As List(Of String)
        Dim listAux = New List(Of String)

        If cand.NomeAluno IsNot Nothing Then listAux.AddRange(cand.NomeAluno.StripAccents.ToUpper.Split(" "c))
        If cand.Processo IsNot Nothing Then listAux.AddRange(cand.Processo.StripAccents.ToUpper.Split(" "c))
        If cand.NumeroIdentificacao IsNot Nothing Then listAux.AddRange(cand.NumeroIdentificacao.StripAccents.ToUpper.Split(" "c))
        If cand.NomeEscola IsNot Nothing Then listAux.AddRange(cand.NomeEscola.StripAccents.ToUpper.Split(" "c))
        If cand.NomeCurso IsNot Nothing Then listAux.AddRange(cand.NomeCurso.StripAccents.ToUpper.Split(" "c))
        If cand.AnoDescricao IsNot Nothing Then listAux.AddRange(cand.AnoDescricao.StripAccents.ToUpper.Split(" "c))
        If cand.Disciplinas IsNot Nothing Then listAux.AddRange(cand.Disciplinas.StripAccents.ToUpper.Split(" "c))

        If Not String.IsNullOrEmpty(cand.OriginalObject.IdMatriculaDoPortal) Then
            listAux.Add(cand.OriginalObject.IdMatriculaDoPortal.ToUpper)
        End If

        Return listAux

    End Function


    Public Sub btnFiltro_Click(txtFiltro As String)

        filtroTexto = txtFiltro
        PreencheGrelha()

    End Sub

    ''' <summary>
    ''' Clears only the text filter. The school and course filters set by Filtra remain.
    ''' </summary>
    Public Sub btnLimpar_Click()

        filtroTexto = ""
        PreencheGrelha()

    End Sub

    ''' <summary>
    ''' Row of the last grid click. The dialog callbacks index the grid with it, so they act on
    ''' whatever row sits at that position.
    ''' </summary>
    Private rowIndexClick As Int32

    Private Sub DG_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DG.CellClick

        rowIndexClick = e.RowIndex

        ' Only the edit column opens a dialog, and header clicks with RowIndex -1 are ignored.
        ' Portal imports open the application form, and the others open the exclusion dialog,
        ' which can also report a removal.
        If e.ColumnIndex = dgtEditar.Index AndAlso e.RowIndex >= 0 Then

            Dim dgTag = CType(DG.Rows(e.RowIndex).Tag, DGRowObject)

            If dgTag.ImportadaDoPortal Then

                Using frmFichaCand As New JMunicipiosFichaDeCandidatura
                    frmFichaCand.candidatura = dgTag.OriginalObject
                    frmFichaCand.CentralPermiteEdicao = centralPermiteEdicao


                    AddHandler frmFichaCand.AtualizaCandidatura, AddressOf AtualizaCandidatura

                    frmFichaCand.ShowDialog()
                End Using
            Else
                Dim frm As New JExclusaoDaSeriacao()

                frm.Populate(dgTag.OriginalObject, centralPermiteEdicao)

                AddHandler frm.AtualizaInformacao, AddressOf AtualizaExclusao
                AddHandler frm.AtualizaCandidatura, AddressOf AtualizaCandidatura
                AddHandler frm.RemoveCandidaturaAluno, AddressOf RemoveCandidatura

                frm.ShowDialog()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Removes only the grid row at rowIndexClick and leaves lCandidaturas as it is.
    ''' </summary>
    Private Sub RemoveCandidatura()

        'remove candidatura da DGV
        DG.Rows.Remove(DG.Rows(rowIndexClick))

    End Sub

    ''' <summary>
    ''' Replaces the list entry for the saved candidatura and rewrites the clicked grid row in
    ''' place, without reapplying filters or ordering. Entries with the same identification number
    ''' and any shared curricular year go first, so a candidatura with years 7 and 8 replaces an old
    ''' entry for year 8.
    ''' </summary>
    Private Sub AtualizaCandidatura(_candidatura As InovarSisoDal.CentralCandidaturas.CandidaturaCab)

        'update l:ista
        Dim anos = _candidatura.LinhasCandidatura.Select(Function(x) x.AnoCurricular).ToArray
        lCandidaturas.RemoveAll(Function(c) c.OriginalObject.NumeroDeIdentificacao = _candidatura.NumeroDeIdentificacao AndAlso
                                            c.OriginalObject.LinhasCandidatura.Any(Function(x) x.AnoCurricular.IsIn(anos)))

        ' The saved candidatura needs a first-preference line with CodigoEscola above zero, or
        ' First throws InvalidOperationException. Its AnoDescricao is taken as it stands, with no
        ' lookup.
        Dim cand = _candidatura.LinhasCandidatura.First(Function(l) l.OrdemPreferencia = 1 AndAlso l.CodigoEscola > 0)

        Dim dgcand As New DGRowObject
        With dgcand
            .NomeAluno = _candidatura.NomeAluno
            .Processo = If(_candidatura.Processo = 0, "", _candidatura.Processo.ToString)
            .NumeroIdentificacao = _candidatura.NumeroDeIdentificacao
            .NomeEscola = cand.NomeEscola
            .NomeCurso = cand.NomeCurso
            .AnoDescricao = cand.AnoDescricao
            .Disciplinas = cand.Disciplinas
            .ImportadaDoPortal = _candidatura.ImportadaDoPortal
            .OriginalObject = _candidatura
        End With


        'cosmética
        If SharedFunctions.ProcessoOculto(_candidatura.NumeroDeIdentificacao) Then
            ' Applied after the 0 check, the same rule used when loading.
            dgcand.Processo = ""
        End If

        lCandidaturas.Add(dgcand)
        'fim update l:ista

        'update dg
        Dim hasBackgroundColor As Boolean = False
        Dim row = DG.Rows(rowIndexClick)
        row.Tag = dgcand
        row.SetValues(dgcand.NomeAluno, dgcand.Processo, dgcand.NumeroIdentificacao, dgcand.NomeEscola.ReduzNomeEscolaMunicipio(SharedFunctions.GetNomeMunicipio()),
                      dgcand.NomeCurso.ReduzNomeCursoMunicipio(), dgcand.Disciplinas, dgcand.ImportadaDoPortal)

        ' The colour is reset to white before recolouring, so a row that lost its validation or
        ' exclusion drops the old colour. Pink still wins over aquamarine.
        hasBackgroundColor = _candidatura.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento AndAlso x.Validada)

        'remove cor de tr
        row.DefaultCellStyle.BackColor = Color.White

        If hasBackgroundColor Then
            row.DefaultCellStyle.BackColor = Color.MediumAquamarine
        End If

        If _candidatura.ExcluidaDaSeriacao Then
            row.DefaultCellStyle.BackColor = Color.LightPink
        End If
        'fim update dg

    End Sub

    ''' <summary>
    ''' Copies the exclusion dialog's values onto the clicked row's candidatura. The Tag is the same
    ''' DGRowObject held in lCandidaturas, so the list sees the change without a reload, and only
    ''' the row colour is redrawn.
    ''' </summary>
    Private Sub AtualizaExclusao(excluido As Boolean, cei As Boolean, reduz As Boolean, abono As Integer)

        Dim dgTag = CType(DG.Rows(rowIndexClick).Tag, DGRowObject)

        dgTag.OriginalObject.ExcluidaDaSeriacao = excluido
        dgTag.OriginalObject.NeeCei = cei
        dgTag.OriginalObject.NeeReduzTurma = reduz
        dgTag.OriginalObject.EscalaoAbonoFamilia = abono

        Dim hasBackgroundColor As Boolean = False

        Dim row = DG.Rows(rowIndexClick)

        hasBackgroundColor = dgTag.OriginalObject.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento AndAlso x.Validada)

        'remove cor de tr
        row.DefaultCellStyle.BackColor = Color.White

        If hasBackgroundColor Then
            row.DefaultCellStyle.BackColor = Color.MediumAquamarine
        End If

        If excluido Then
            row.DefaultCellStyle.BackColor = Color.LightPink
        End If

    End Sub

    ''' <summary>
    ''' Passes every loaded candidatura, not only the filtered ones, to the mass school change
    ''' dialog. RefreshMenu is the callback that reloads the year afterwards.
    ''' </summary>
    Public Sub AbreMudancaDeEscola()

        Dim jMassa As New JMudancaDeEscolaEmMass()

        jMassa.Populate(lCandidaturas.Select(Function(x) x.OriginalObject).ToList(), AddressOf RefreshMenu)

        jMassa.ShowDialog()

    End Sub

    ''' <summary>
    ''' Reloads through cmbAno_SelectedValueChanged, so the edit permission and the import notice
    ''' are refreshed as well as the rows.
    ''' </summary>
    Private sub RefreshMenu()
        cmbAno_SelectedValueChanged(_idAno)
    End Sub

    ''' <summary>
    ''' Display copy of one candidatura: the text shown in the grid plus the source object. It is
    ''' built on load and again in AtualizaCandidatura.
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

        Public Property OriginalObject As InovarSisoDal.CentralCandidaturas.CandidaturaCab

    End Class

End Class
