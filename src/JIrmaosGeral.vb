' Steps through the school lines of a set of application headers one at a time, showing the
' current line's pupil and family data and a grid of possible siblings from the previous school
' year. Populate must run first: it flattens the lines, sets a 1-based cursor and fills the
' screen. The Antes and Depois buttons move the cursor, btAdd adds a sibling by process number,
' and btnAreaInfluencia saves the ticked rows for the current line and then advances.
Imports InovarSisoDal.CentralCandidaturas
Imports EnsinoBasico

Public Class JIrmaosGeral


    Public Sub Populate(cand As List(Of CandidaturaCab))
        lCandidaturasCab = cand
        ' The cursor counts lines, not headers: two headers with 2 and 3 lines give 5 positions,
        ' in header order.
        lCandidaturas = cand.SelectMany(Function(x) x.LinhasCandidatura).ToList

        ' The cursor is 1-based because PreencheDadosEscola subtracts 1 to index the list, so an
        ' empty list fails on the first lookup.
        currentIndexEscola = 1
        dgtInfo.SetBtAlertTemplate
        PreencheDadosEscola()
    End Sub

    Private lCandidaturasCab As List(Of CandidaturaCab)
    Private lCandidaturas As List(Of CandidaturaLinha)

    Private currentIndexEscola As Integer
    Private currentCandEscola As CandidaturaLinha
    Private currentCabCand As CandidaturaCab

    Private Sub PreencheDadosEscola()
        currentCandEscola = lCandidaturas(currentIndexEscola - 1)
        lblCandAtual.Text = currentIndexEscola & "/" & lCandidaturas.Count & " - " & currentCandEscola.NomeEscola

        ' The current line's header is found by matching its Fk_CandidaturaCab to a header Id.
        currentCabCand = lCandidaturasCab.FirstOrDefault(Function(x) x.Id = currentCandEscola.Fk_CandidaturaCab)
        txtEscola.Text = currentCandEscola.NomeEscola
        txtAluno.Text = currentCabCand.NomeAluno
        txtEE.Text = currentCabCand.NomeEncEduc
        txtPai.Text = currentCabCand.PaiNome & " " & currentCabCand.PaiApelido
        txtMae.Text = currentCabCand.MaeNome & " " & currentCabCand.MaeApelido
        txtIDAluno.Text = currentCabCand.NumeroDeIdentificacao
        txtIDEE.Text = currentCabCand.DocumentoIDEncEduc

        PreencheAlunos()
    End Sub

    Private Sub PreencheAlunos()
        DG.RowsDefaultCellStyle.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.True
        DG.Clear()

        Dim lIrmaos As List(Of PesquisaIrmaosService.Irmao)

        Dim lNome1 = PesquisaIrmaosService.GetListDoisApelidos(currentCabCand.NomeAluno)
        Dim lNome2 = PesquisaIrmaosService.GetListDoisApelidos(currentCabCand.NomeEncEduc)

        ' The search looks in the previous school year at the same school code, using surname
        ' lists taken from both the pupil's and the guardian's names.
        lIrmaos = PesquisaIrmaosService.SearchForStudent(currentCabCand.AnoLetivo - 1, currentCandEscola.CodigoEscola, lNome1, lNome2)
        ' Any result with the applicant's own process number is dropped.
        lIrmaos.RemoveAll(Function(x) x.Processo = currentCabCand.Processo)

        Const FullDelimiter = vbCrLf
        For Each itemIrmao In lIrmaos
            Dim checkThis = False
            ' Rows whose process is already stored as a sibling for this line start ticked; a
            ' Nothing list leaves every row unticked.
            If currentCandEscola.ProcessosDosIrmaos IsNot Nothing Then checkThis = currentCandEscola.ProcessosDosIrmaos.Contains(itemIrmao.Processo)
            Dim txtTT = "EE: " & itemIrmao.EE & FullDelimiter & "Pai: " & itemIrmao.Pai & FullDelimiter & "Mãe: " & itemIrmao.Mae
            DG.Rows.Add(checkThis, itemIrmao.Processo, itemIrmao.Nome,
                        itemIrmao.Ano & "º " & itemIrmao.Turma)
            ' The Tag keeps the whole Irmao so EnviaDados can read it back from ticked rows.
            DG.LastRow.Tag = itemIrmao
            DG.LastRow.ToolTipText(txtTT)
        Next
        DG.AutoResizeRows()


    End Sub


    Private Sub btAdd_Click(sender As Object, e As EventArgs) Handles btAdd.Click
        If Not IsNumeric(txtProcesso.Text) Then
            MyMsg.W("Processo inválido.") : Exit Sub
        End If

        ' Looks the student up in the previous school year; non-numeric or unknown numbers stop
        ' with a warning.
        Dim candIrmao = PesquisaIrmaosService.GetStudent(CInt(txtProcesso.Text), currentCabCand.AnoLetivo - 1)

        If candIrmao Is Nothing Then
            MyMsg.W("Processo inválido.") : Exit Sub
        End If

        Dim txtTT = "EE: " & candIrmao.EE & vbCrLf & "Pai: " & candIrmao.Pai & vbCrLf & "Mãe: " & candIrmao.Mae
        DG.Rows.Add(True, candIrmao.Processo, candIrmao.Nome,
                    candIrmao.Ano & "º " & candIrmao.Turma)
        DG.LastRow.Tag = candIrmao
        DG.LastRow.ToolTipText(txtTT)
        ' A manually added sibling is ticked and moved to the top row.
        DG.MoveRow(DG.LastRow.Index, 0)
    End Sub

    Private Sub btnAreaInfluencia_Click(sender As Object, e As EventArgs) Handles btnAreaInfluencia.Click
        EnviaDados()
        ' On the last line btDepois does nothing, so the screen stays on the line just saved.
        btDepois.PerformClick()
    End Sub

    Private Sub btDepois_Click(sender As Object, e As EventArgs) Handles btDepois.Click
        If currentIndexEscola >= lCandidaturas.Count Then Exit Sub
        currentIndexEscola += 1
        PreencheDadosEscola()

    End Sub

    Private Sub btAntes_Click(sender As Object, e As EventArgs) Handles btAntes.Click
        If currentIndexEscola <= 1 Then Exit Sub
        currentIndexEscola -= 1
        PreencheDadosEscola()

    End Sub

    Private Sub EnviaDados()
        Dim lIrmaos As New List(Of PesquisaIrmaosService.Irmao)
        For Each itemLinha As Gizmox.WebGUI.Forms.DataGridViewRow In DG.Rows
            ' Only rows whose select cell converts to True are sent.
            If CBool(itemLinha.Cells(dgtSelect.Index).Value) Then lIrmaos.Add(DirectCast(itemLinha.Tag, PesquisaIrmaosService.Irmao))
        Next
        ' Names and years are joined in grid order, so siblings in years 5 and 7 give Anos "5; 7".
        ' With nothing ticked, empty strings and an empty process list are sent.
        Dim irmaosNomes = String.Join("; ", lIrmaos.Select(Function(x) x.Nome))
        Dim irmaosAnos = String.Join("; ", lIrmaos.Select(Function(x) x.Ano))
        Dim irmaosProc = lIrmaos.Select(Function(x) x.Processo).ToList

        CentralCandidaturasService.UpdateIrmaos(New UpdateIrmaosAnos With {
                                                .IdCandidatura = currentCandEscola.Id,
                                                 .Irmaos = irmaosNomes,
                                                .Anos = irmaosAnos,
                                                .lProcessos = irmaosProc})
    End Sub
End Class
