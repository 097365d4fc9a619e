Imports InovarAlunos.EmbeddedResources
Imports InovarSisoDal.CentralCandidaturas

''' <summary>
''' "Candidatura manual": an application typed in by the school, with its preference lines edited
''' through JAdicionarEscolaCandidatura, sent to the central as a manual application.
''' </summary>
Public Class JAddCandidatura
    ''' <summary>
    ''' Raised only after a send whose reply mentions success, and only once this form is already
    ''' closed and disposed.
    ''' </summary>
    Public Event AtualizaCandidaturas()

    Private anoCurricular As Integer
    ''' <summary>
    ''' The lines in preference order. Each grid row's Tag holds the same object, and the editor
    ''' dialog changes these objects in place.
    ''' </summary>
    Private linhas As New List(Of CandidaturaLinha)

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' anoCurricular is the year selected in MenuCM (0 when none); new lines start in it.
    ''' </summary>
    Public Sub Populate(anoCurricular As Integer)
        Me.anoCurricular = anoCurricular

        ' The document prefixes of the portal import (ImportadorXLSX), "OD" for any other document.
        cmbDocIdenAluno.ValueMember = "Item1"
        ' ValueMember and DisplayMember are set before DataSource. SelectedValue is then the
        ' prefix, which btnGuardar joins to the typed number: "CC" and "12345678" give "CC
        ' 12345678".
        cmbDocIdenAluno.DisplayMember = "Item2"
        cmbDocIdenAluno.DataSource = New List(Of Tuple(Of String, String)) From {
            Tuple.Create("CC", "Cartão de Cidadão"),
            Tuple.Create("BI", "Bilhete de Identidade"),
            Tuple.Create("PA", "Passaporte"),
            Tuple.Create("AR", "Autorização de Residência"),
            Tuple.Create("DI", "Documento de Identificação Civil"),
            Tuple.Create("OD", "Outro documento")}

        Dim serv As New InovarServices.GLOBAL_.UtilService
        ' SelectedValue here is PKTipoIdent, which btnGuardar converts with CInt.
        cmbDocIdenEE.DataSource = serv.DaTipoIdentificacao(False)
        cmbDocIdenEE.ValueMember = "PKTipoIdent"
        cmbDocIdenEE.DisplayMember = "TipoIdent"
    End Sub

    ''' <summary>
    ''' The preference order is the list order, renumbered on every change.
    ''' </summary>
    Private Sub PreencheEscolas()
        ' The grid is rebuilt from linhas after every add, edit or remove, so it always matches
        ' the list order.
        dgEscolas.Rows.Clear()

        Dim anosCurriculares = CentralCandidaturasService.AnosCurriculares()

        For i = 0 To linhas.Count - 1
            Dim l = linhas(i)
            ' The number is written back into the line object. For example, removing the second of
            ' three lines makes the old third line number 2.
            l.OrdemPreferencia = i + 1

            ' The curricular year's label is the Item2 of the entry whose Item1 equals the line's
            ' year.
            Dim at = anosCurriculares.FirstOrDefault(Function(x) x.Item1 = l.AnoCurricular)

            dgEscolas.Rows.Add(
                    l.OrdemPreferencia,
                    l.NomeEscola.ReduzNomeEscolaMunicipio(SharedFunctions.GetNomeMunicipio()),
                    at.Item2 & " / " & l.NomeCurso.ReduzNomeCursoMunicipio(),
                    l.Disciplinas)
            ' LastRow is the row just added. Its Tag keeps the line so the click and remove
            ' handlers get the same object back.
            dgEscolas.LastRow().Cells(dgtImagem.Index).Value = MyResources.GetIcon(MyResourcesIcons.Fichas32Png)
            dgEscolas.LastRow().Tag = l
        Next
    End Sub

    Private Sub btnAdicionar_Click(sender As Object, e As EventArgs) Handles btnAdicionar.Click
        Dim win As New JAdicionarEscolaCandidatura
        ' The dialog starts a new line in the year chosen in MenuCM. AdicionaEscola receives the
        ' finished line.
        win.PopulateForm(anoCurricular)
        AddHandler win.AdicionaEscola, AddressOf AdicionaEscola
        win.ShowDialog()
    End Sub

    ''' <summary>
    ''' New lines are appended, so they take the last preference.
    ''' </summary>
    Private Sub AdicionaEscola(linha As CandidaturaLinha)
        linhas.Add(linha)
        PreencheEscolas()
    End Sub

    ''' <summary>
    ''' The image column opens the line's editor, which changes the line in place.
    ''' </summary>
    Private Sub dgEscolas_CellClick(sender As Object, e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles dgEscolas.CellClick
        If e.RowIndex < 0 OrElse e.ColumnIndex <> dgtImagem.Index Then
            Exit Sub
        End If

        Dim win As New JAdicionarEscolaCandidatura
        win.PopulateForm(DirectCast(dgEscolas.Rows(e.RowIndex).Tag, CandidaturaLinha))
        ' The line is edited in place, so the list is unchanged and only needs redrawing and
        ' renumbering.
        AddHandler win.UpdateEscola, AddressOf PreencheEscolas
        win.ShowDialog()
    End Sub

    Private Sub btnRemover_Click(sender As Object, e As EventArgs) Handles btnRemover.Click
        If dgEscolas.CurrentRow Is Nothing Then
            Exit Sub
        End If

        ' The line is removed by reference through the row's Tag, and the remaining lines are then
        ' renumbered.
        linhas.Remove(DirectCast(dgEscolas.CurrentRow.Tag, CandidaturaLinha))
        PreencheEscolas()
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click

        ' Messages accumulate so every missing field is reported in one warning.
        Dim err = ""

        If String.IsNullOrWhiteSpace(txtNomeAluno.Text) Then
            err &= "Não indicou o nome do aluno." & vbCrLf
        End If

        If String.IsNullOrWhiteSpace(txtDocIndAluno.Text) Then
            err &= "Não indicou o número de identificação do aluno." & vbCrLf
        End If

        If Not linhas.Any Then
            err &= "Não adicionou nenhuma opção à candidatura." & vbCrLf
        End If

        If err <> "" Then
            EnsinoBasico.MyMsg.W(err)
            Exit Sub
        End If

        Dim cab As New CandidaturaCab
        cab.CandidaturaManual = True
        cab.ImportadaDoPortal = False
        cab.AnoLetivo = SharedFunctions.GetAnoLetivoCentral()
        cab.CodigoMunicipio = SharedFunctions.GetCodMunicipio()
        cab.CodigoAgrupamentoMISIEnvio = SharedFunctions.GetCodAgrupamento()

        ' The prefix and the trimmed number are joined with one space.
        cab.NumeroDeIdentificacao = cmbDocIdenAluno.SelectedValue & " " & txtDocIndAluno.Text.Trim
        cab.NomeAluno = txtNomeAluno.Text.Trim
        ' 1900-01-01 is the application's "no birth date".
        Dim dataNascimento As Date
        ' Only the exact pattern with the invariant culture parses: "05-03-2015" is accepted,
        ' while "5/3/2015" or an empty box falls back to the default.
        If Not Date.TryParseExact(txtDtnNascimento.Text, "dd-MM-yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dataNascimento) Then
            dataNascimento = New Date(1900, 1, 1)
        End If
        cab.DataNascimento = dataNascimento
        cab.MoaradaAluno = txtMoradaAluno.Text
        cab.CodigoPostalAluno = CodigoPostal(txtCodPostalAluno)
        cab.LocalidadeAluno = txtLocalidadeAluno.Text

        cab.TipoDocIDEncEduc = CInt(cmbDocIdenEE.SelectedValue)
        cab.DocumentoIDEncEduc = txtDocIndEE.Text
        cab.NomeEncEduc = txtNomeEE.Text
        cab.MoaradaResidenciaEncEduc = txtMoradaResidenciaEE.Text
        cab.CodigoPostalResidenciaEncEduc = CodigoPostal(txtCodPostalResidenciaEE)
        cab.LocalidadeResidenciaEncEduc = txtLocalidadeResidenciaEE.Text
        cab.MoaradaTrabalhoEncEduc = txtMoradaEmpregoEE.Text
        cab.CodigoPostalTrabalhoEncEduc = CodigoPostal(txtCodPostalEmpregoEE)
        cab.LocalidadeTrabalhoEncEduc = txtLocalidadeEmpregoEE.Text

        ' Each line takes the header's school year and identification. Its municipality comes from
        ' the line's own group, not from the session's municipality.
        For Each l In linhas
            l.AnoLetivo = cab.AnoLetivo
            l.NumeroDeIdentificacao = cab.NumeroDeIdentificacao
            l.CodigoMunicipio = Listas.DevolveCodigoMunicipioDoAgrupamento(l.CodigoAgrupamento)
            cab.LinhasCandidatura.Add(l)
        Next

        ' A one-header list is sent for the session's municipality, group and central year.
        Dim resultadoExportacao = CentralCandidaturasService.EnviaCandidaturasV2(SharedFunctions.GetCodMunicipio(), SharedFunctions.GetCodAgrupamento(),
                                                                                 New List(Of CandidaturaCab) From {cab}, SharedFunctions.GetAnoLetivoCentral(), SessionHelper.Username, Nothing)

        ' An empty result (the central found the application superfluous) shows nothing.
        If resultadoExportacao.Count = 0 Then
            Exit Sub
        End If

        Using popUp As New EnsinoBasico.JErrosProgressBar()
            popUp.SetTitulo("RESULTADO DO ENVIO")
            ' Each reply entry is shown as "key - value", one per line.
            popUp.Erro = String.Join(vbCrLf, resultadoExportacao.Select(Function(x) x.Key & " - " & x.Value))
            popUp.PopulateForm()
            popUp.ShowDialog()
        End Using

        ' A failed send leaves the form open with its data, so it can be sent again.
        If resultadoExportacao.Values.Any(Function(x) x.ToLower.Contains("sucesso") OrElse x.ToLower.Contains("gravadas")) Then
            Me.Close()
            Me.Dispose()
            RaiseEvent AtualizaCandidaturas()
        End If

    End Sub

    ''' <summary>
    ''' An incomplete postcode is sent as "0000-000", the application's "no postcode".
    ''' </summary>
    Private Function CodigoPostal(txt As Gizmox.WebGUI.Forms.MaskedTextBox) As String
        ' MaskCompleted is true only when every required position of the mask is filled.
        Return If(txt.MaskCompleted, txt.Text, "0000-000")
    End Function

End Class
