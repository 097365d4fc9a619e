' Shows the students leaving in a chosen year in a grid, filters them by typed words, exports the
' visible rows to Excel and opens a student's application form on double-click. Populate must run
' before the others: it creates the controller that CmbAno_SelectedValueChanged reuses when it
' reloads. Both entry points reload lAlunos, which the filter and clear buttons redraw from.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Extensions
Imports EnsinoBasico
Imports InovarMais.Core.Shared
Imports Gizmox.WebGUI.Forms

Public Class MenuAlunosQueSaem
    Inherits UserControlBase

    Private controller As AlunosQueSaemController
    Private _idAno As Integer
    Private centralPermiteEdicao As Boolean

    ''' <summary>
    ''' Full list from the last load; filtering never changes it, so clearing can restore every row.
    ''' </summary>
    Private lAlunos As List(Of AlunosQueSaemController.AlunoQueSai)

    Public Sub Populate(idAno As Integer)

        _idAno = idAno
        controller = New AlunosQueSaemController
        centralPermiteEdicao = SharedFunctions.CentralPermiteEdicao(idAno)
        CarregaEPreenche()

    End Sub

    Public Sub Clear()

        DG.Clear

    End Sub

    Private Sub CarregaEPreenche()

        lAlunos = controller.GetAlunosQueSaem(_idAno)
        PreencheDG(lAlunos)

    End Sub

    Private Sub PreencheDG(lista As List(Of AlunosQueSaemController.AlunoQueSai))

        DG.Clear
        ' Each row's Tag keeps its source record so a double-click can reach the header Id.
        For Each c In lista.OrderBy(Function(x) x.nome)
            DG.Rows.Add(c.nome,
                        c.processo,
                        c.nif,
                        c.escola.ReduzNomeEscolaMunicipio(SharedFunctions.GetNomeMunicipio),
                        c.turma)
            DG.LastRow.Tag = c
        Next
        ' Counts only the shown rows, so after filtering it reports the filtered total.
        lblNRegistos.Text = "N.º de alunos: " & DG.Rows.Count

    End Sub

    Public Sub CmbAno_SelectedValueChanged(idAno As Integer)

        _idAno = idAno
        centralPermiteEdicao = SharedFunctions.CentralPermiteEdicao(idAno)
        Dim con = New CandidaturasController
        lblAviso.Text = con.getLastImportDate(idAno)
        CarregaEPreenche

    End Sub

    ''' <summary>
    ''' Search words come from each text field, with accents stripped, uppercased and split on
    ''' spaces, plus the identification number unless it is "0". Matching is whole-word, so "SILVA"
    ''' finds "Ana Silva" but "SIL" does not.
    ''' </summary>
    Private Function GetValuesFromCandidaturaCab(cand As AlunosQueSaemController.AlunoQueSai) As List(Of String)

        Dim lista As New List(Of String)

        If cand.nome IsNot Nothing Then lista.AddRange(cand.nome.StripAccents().ToUpper().Split(" "c))
        If cand.processo.ToString IsNot Nothing Then lista.AddRange(cand.processo.ToString.ToUpper.Split(" "c))
        If cand.nif IsNot Nothing Then lista.AddRange(cand.nif.StripAccents().ToUpper().Split(" "c))
        If cand.escola IsNot Nothing Then lista.AddRange(cand.escola.StripAccents().ToUpper().Split(" "c))
        If cand.turma IsNot Nothing Then lista.AddRange(cand.turma.StripAccents().ToUpper().Split(" "c))

        If cand.cabecalhoCentral.NumeroDeIdentificacao <> "0" Then lista.Add(cand.cabecalhoCentral.NumeroDeIdentificacao.ToString)

        Return lista

    End Function

    Public Sub btnFiltro_Click(txtFiltro As String)

        If txtFiltro.Trim = "" Then
            PreencheDG(lAlunos)
            Exit Sub
        End If

        Dim filtros = txtFiltro.StripAccents().ToUpper.Split(" "c).ToList
        ' Repeated spaces yield empty words, which would otherwise match empty words from fields
        ' that contain double spaces.
        filtros.RemoveAll(Function(x) x.Trim = "")

        Dim listOfCandidaturasFiltradas As New List(Of AlunosQueSaemController.AlunoQueSai)
        For Each cand In lAlunos
            ' One shared word is enough, so typing more words widens the result rather than
            ' narrowing it.
            If GetValuesFromCandidaturaCab(cand).Intersect(filtros).Any Then
                listOfCandidaturasFiltradas.Add(cand)
            End If
        Next

        PreencheDG(listOfCandidaturasFiltradas)

    End Sub

    Public Sub btnLimpar_Click()

        PreencheDG(lAlunos)

    End Sub

    Private Sub btExcel_Click(sender As Object, e As EventArgs) Handles btExcel.Click

        ' Exports what the grid currently shows, so a filtered view gives a filtered file; an
        ' empty grid produces no file.
        If DG.Rows.Count = 0 Then Exit Sub
        Dim DT = DG.ToDataTableByHeaderText(True, Nothing)
        Dim xlsMem = ExportToNewXLSXByteArrayExcel(DT, False, "")
        SendFile(xlsMem, "AlunosQueSaem.xlsx", DownloadContentType.Excel)

    End Sub

    Private Sub DG_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DG.CellDoubleClick

        If Not DG.SkipCellClick(e) Then
            Dim IdCand = CType(DG.CurrentRow.Tag, AlunosQueSaemController.AlunoQueSai).cabecalhoCentral.Id
            Dim ccont = New CandidaturasController

            Dim candidatura = ccont.getCandidaturaByID(IdCand)

            ' A returned Id that differs from the requested one is treated as a failed lookup, so
            ' the form is not opened.
            If candidatura.Id <> IdCand Then
                MyMsg.W("Ocorreu um erro a comunicar com a central municipal de candidaturas")
                Exit Sub
            End If

            Using jmcand = New JMunicipiosFichaDeCandidatura
                jmcand.candidatura = candidatura
                jmcand.CentralPermiteEdicao = centralPermiteEdicao
                jmcand.ShowDialog()
                jmcand.SetReadOnly()
            End Using

        End If

    End Sub

End Class
