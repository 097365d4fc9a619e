' Lets the user move chosen candidaturas from one school to another. Populate must run first: it
' creates the controller, hands it the list, keeps the refresh callback and fills both school
' combos. Picking a source school fills the grid with that school's candidaturas, each row tagged
' with its object. Saving checks the destination, asks for confirmation, then sends the ticked
' rows to the controller.
Imports InovarSisoDal.CentralCandidaturas
Imports InovarServices.ExcelService
Imports CentralMatriculas.CentralMatriculasCommons

Public Class JMudancaDeEscolaEmMass

    Private controller As MudancaDeEscolaController

    Private actionRefresh As Action

    Public Sub Populate(lCandidaturas As List(Of CandidaturaCab), refreshAct As Action)
        controller = New MudancaDeEscolaController()
        controller.SetCandidaturas(lCandidaturas)
        actionRefresh = refreshAct
        PreencheListagemDeEscolas()
    End Sub

    Private Sub PreencheListagemDeEscolas()

        ' The handler is detached while binding and clearing the selection, so neither step fills
        ' the grid before a school is chosen.
        RemoveHandler cmbEscola.SelectedValueChanged, AddressOf cmbEscola_SelectedValueChanged
        cmbEscola.SetDataSource(controller.GetListaEscolas(True).ToDataTable(), "Key", "Value")
        cmbEscolaDestino.SetDataSource(controller.GetListaEscolas(False).ToDataTable(), "Key", "Value")
        cmbEscola.SelectedIndex = -1
        cmbEscolaDestino.SelectedIndex = -1
        AddHandler cmbEscola.SelectedValueChanged, AddressOf cmbEscola_SelectedValueChanged
    End Sub

    Private Sub cmbEscola_SelectedValueChanged(sender As Object, e As EventArgs)
        PreencheDG()
    End Sub


    Private Sub PreencheDG()

        DG.Clear()
        ' With no selection, CInt(Nothing) yields 0, which is the school number passed to the
        ' controller.
        For Each Candidatura In controller.GetCandidaturasDaEscola(CInt(cmbEscola.SelectedValue)).OrderBy(Function(x) x.Nome)

            ' The four values follow the grid columns: unticked selection box, NumIdent, Nome,
            ' Preferencia.
            DG.Rows.Add(New Object(3) {False, Candidatura.NumIdent, Candidatura.Nome, Candidatura.Preferencia})
            ' The Tag keeps the candidatura so AlterarEscolas can read it back from ticked rows.
            DG.LastRow.Tag = Candidatura
        Next Candidatura
    End Sub

    Private Sub btGuardar_Click(sender As Object, e As EventArgs) Handles btGuardar.Click

        If cmbEscolaDestino.SelectedValue Is Nothing OrElse CInt(cmbEscolaDestino.SelectedValue) = 0 Then

            EnsinoBasico.MyMsg.W("Não selecionou uma escola destino.")
            Exit Sub
        End If

        EnsinoBasico.MyMsg.YN("Tem a certeza que deseja mudar a escola das candidaturas selecionadas?", AddressOf AlterarEscolas)
    End Sub

    Private Sub AlterarEscolas()

        Dim lCandidaturaCabs = New List(Of MudancaDeEscolaController.CandidaturaCab)

        For Each row In DG.Rows
            Dim dgr As Gizmox.WebGUI.Forms.DataGridViewRow = row

            ' Only rows whose selection box is ticked are sent.
            If CBool(dgr.Cells().Item(ckbSelecionado.Index).Value) Then

                Dim candCab As MudancaDeEscolaController.CandidaturaCab = dgr.Tag
                lCandidaturaCabs.Add(candCab)
            End If
        Next row

        controller.SetEscolaNova(lCandidaturaCabs, CInt(cmbEscolaDestino.SelectedValue))
        ' The caller's refresh runs before the form is closed and disposed.
        actionRefresh.Invoke
        Me.Close
        Me.Dispose

        EnsinoBasico.MyMsg.W("Alterações enviadas com sucesso.")
    End Sub


    Private Sub ckbAll_CheckedChanged(sender As Object, e As EventArgs) Handles ckbAll.CheckedChanged
        DG.CheckUncheckAll(ckbSelecionado, ckbAll.Checked, True)

    End Sub
End Class
