' Lets the user load a candidacy by process number, choose a different course and its options,
' pick a school and send the change. A successful search stores a controller that the save step
' needs, and a failed search or a successful send clears it. PopulateForm should run first,
' because it fills the school list and supplies the identification numbers that saving rejects as
' duplicates.
Imports Gizmox.WebGUI.Forms
Imports EnsinoBasico
Imports InovarServices
Imports InovarServices.GLOBAL_

Public Class JCandidaturasMudancaCurso
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Holds the candidacy loaded by the last successful search; Nothing means there is nothing to
    ''' save, and btnGuardar_Click checks for that.
    ''' </summary>
    Dim controller As CandidaturasMudancaCursoController

    ''' <summary>
    ''' The given list is kept as the identification numbers that already have a candidacy;
    ''' btnGuardar_Click refuses to save any candidacy whose number is in it.
    ''' </summary>
    Public Sub PopulateForm(ByVal _nrsID As List(Of String))
        PreencheEscolas()
        nrsID = _nrsID
    End Sub

    Private Sub btnProcurar_Click(sender As Object, e As EventArgs) Handles btnProcurar.Click
        If String.IsNullOrWhiteSpace(txtProcesso.Text) Then
            MyMsg.W("Número de processo em falta")
            Return
        End If

        ' TryParse leaves 0 when the text is not a number, so both "abc" and "0" reach the
        ' invalid-number message below.
        Dim nrProcesso = 0
        Int32.TryParse(txtProcesso.Text, nrProcesso)

        If nrProcesso = 0 Then
            MyMsg.W("Número de processo inválido")
            Return
        End If

        controller = New CandidaturasMudancaCursoController
        Dim resultado = controller.LoadProcesso(nrProcesso, SessionHelper.AnoLetivo, SharedFunctions.GetCodMunicipio, SessionHelper.Username)

        If Not resultado.Sucesso Then
            ' Cleared so a failed search cannot leave an earlier candidacy ready to be saved.
            controller = Nothing
            MyMsg.W(resultado.Mensagem)
            Return
        End If

        txtNome.Text = controller.Candidatura.NomeAluno
        txtNrID.Text = controller.Candidatura.NumeroDeIdentificacao

        Dim cursos = CentralCandidaturasService.CursosPorAno(14)

        'remove do comboBox o atual curso do aluno
        cursos.RemoveAll(Function(x As Tuple(Of Integer, String)) x.Item1 = controller.CodigoInternoCurso)

        ' Placeholder at index 0 with value 0; the selection handler ignores index 0, and the
        ' reset after a successful send selects it again.
        cursos.Insert(0, Tuple.Create(0, "<Escolher o curso>"))

        cmbcurso.DisplayMember = "Item2"
        cmbcurso.ValueMember = "Item1"
        cmbcurso.DataSource = cursos
    End Sub

    Private Sub cmbcurso_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbcurso.SelectedValueChanged
        ' Choosing the placeholder does not clear the grid, so rows from the previous course stay
        ' visible.
        If cmbcurso.SelectedIndex > 0 Then
            Dim codCurso = cmbcurso.SelectedValue
            dg.Rows.Clear()

            For Each opc In CentralCandidaturasService.DaOpcoes(14, codCurso)
                ' Only Item3 is shown, but the whole option tuple is kept in the row's Tag.
                dg.Rows.Add(opc.Item3)
                dg.LastRow.Tag = opc
            Next
        End If
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click

        If controller Is Nothing Then
            MyMsg.W("Número de processo em falta")
            Return
        End If

        If nrsID.Contains(controller.Candidatura.NumeroDeIdentificacao) Then
            MyMsg.W("Já existe uma candidatura com este número de identificação")
            Return
        End If


        Dim codCurso = cmbcurso.SelectedValue
        Dim desCurso = cmbcurso.Text
        Dim disciplinas As New List(Of String)
        For Each row As DataGridViewRow In dg.Rows
            ' Only rows whose selection cell is ticked add their discipline text to the list sent.
            If row.Cells(colSel.Index).Value = True Then
                disciplinas.Add(row.Cells(colDisciplina.Index).Value.ToString)
            End If
        Next

        Dim escola As Integer
        ' With the placeholder selected, or a value that does not parse, escola stays 0.
        Int32.TryParse(cmbEscolas.SelectedValue, escola)

        Dim resultado = controller.AtribuirCursoEEnviar(codCurso, desCurso, disciplinas, escola)
        If resultado.Sucesso Then

            Using frm As New JErrosProgressBar
                frm.SetTitulo("RESULTADO DO ENVIO")
                frm.Erro = resultado.Mensagem

                frm.PopulateForm()
                frm.ShowDialog()
            End Using

            ' Resetting the controller means the next save needs a new search first.
            controller = Nothing
            txtNome.Text = ""
            txtProcesso.Text = ""
            dg.Rows.Clear()
            cmbcurso.SelectedIndex = 0
        Else
            MyMsg.W(resultado.Mensagem)
        End If
    End Sub

    Private Sub txtProcesso_EnterKeyDown(objSender As Object, objArgs As Gizmox.WebGUI.Forms.KeyEventArgs) Handles txtProcesso.EnterKeyDown
        ' Pressing Enter in the process box runs the same search as the button.
        btnProcurar.PerformClick()
    End Sub

    Private Sub PreencheEscolas()
        Dim dt As New DataTable
        dt.SetStructure
        ' Placeholder row with key 0 comes before the schools of the session's school group, each
        ' added with its code and name.
        dt.Rows.Add(0, "<Escola>")

        For Each item In New InovarServices.GLOBAL_.EscolaService().DaListaEscolasAgrupamento(SessionHelper.IdEscola)
            dt.Rows.Add(item.CodigoEscolaMISI, item.NomeEscola)
        Next
        dt.AcceptChanges()

        cmbEscolas.SetDataSource(dt, "Key", "Value")
    End Sub

    Private Property nrsID As List(Of String)
End Class
