' Lets the user choose the siblings to record for one school line of an application, and returns
' the chosen Irmao list through a callback. Populate must run first: it stores the application,
' the line and the callback, fills the name and ID text boxes, and builds the grid. Recorded
' siblings appear ticked, then unticked search matches. btAdd adds or ticks one more by number,
' and confirming collects the ticked rows.
Imports Gizmox.WebGUI.Forms
Imports InovarSisoDal.CentralCandidaturas
Imports EnsinoBasico
Public Class JPesquisaIrmaos
    Private myCandidatura As CandidaturaCab
    Private myCandEscola As CandidaturaLinha
    Private myAct As Action(Of List(Of Irmao))

    Public Sub Populate(cand As CandidaturaCab, linhaEscola As CandidaturaLinha, updateAction As Action(Of List(Of Irmao)))
        Me.myCandidatura = cand
        Me.myCandEscola = linhaEscola
        Me.myAct = updateAction

        txtAluno.Text = cand.NomeAluno
        txtEE.Text = cand.NomeEncEduc
        txtPai.Text = cand.PaiNome & " " & cand.PaiApelido
        txtMae.Text = cand.MaeNome & " " & cand.MaeApelido
        txtEscola.Text = linhaEscola.NomeEscola
        txtIDAluno.Text = cand.NumeroDeIdentificacao
        txtIDEE.Text = cand.DocumentoIDEncEduc

        dgtInfo.SetBtAlertTemplate()

        PreencheAlunos()
    End Sub

    Private Sub PreencheAlunos()
        DG.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True

        DG.Clear()
        If Me.myCandEscola.ProcessosDosIrmaos IsNot Nothing Then
            For Each ProcessoDoIrmao As Integer In Me.myCandEscola.ProcessosDosIrmaos
                ' Siblings are looked up in the school year before the application's. A recorded
                ' number with no student that year is skipped, so it is absent from the grid and
                ' from the list returned on confirm.
                Dim aluno = GetStudent(ProcessoDoIrmao, myCandidatura.AnoLetivo - 1)
                If aluno IsNot Nothing Then
                    Dim tooltip = "EE: " & aluno.EE &
                        vbCrLf & "Pai: " & aluno.Pai &
                        vbCrLf & "Mãe: " & aluno.Mae
                    DG.Rows.Add(True, aluno.Processo, aluno.Nome, aluno.Ano & "º " & aluno.Turma)
                    DG.LastRow.Tag = aluno
                    DG.LastRow.ToolTipText(tooltip)
                End If
            Next
        End If

        ' Matches come from the same year and school code, searched by the surname lists of the
        ' student's and guardian's names. The applicant's own number is excluded.
        For Each aluno In SearchForStudent(myCandidatura.AnoLetivo - 1, myCandEscola.CodigoEscola, GetListDoisApelidos(myCandidatura.NomeAluno), GetListDoisApelidos(myCandidatura.NomeEncEduc))
            If aluno.Processo <> (myCandidatura.Processo) Then

                Dim chk = False
                ' Recorded siblings were already added ticked by the first loop, so skipping them
                ' here keeps each student to one row.
                If myCandEscola.ProcessosDosIrmaos IsNot Nothing AndAlso myCandEscola.ProcessosDosIrmaos.Contains(aluno.Processo) Then
                    Continue For
                End If

                Dim tooltip = "EE: " & aluno.EE &
                            vbCrLf & "Pai: " & aluno.Pai &
                            vbCrLf & "Mãe: " & aluno.Mae
                DG.Rows.Add(chk, aluno.Processo, aluno.Nome, aluno.Ano & "º " & aluno.Turma)
                DG.LastRow.Tag = aluno
                DG.LastRow.ToolTipText(tooltip)
            End If
        Next

        DG.AutoResizeRows()
    End Sub

    Private Sub btAdd_Click(sender As Object, e As EventArgs) Handles btAdd.Click
        If Not IsNumeric(txtProcesso.Text) Then
            MyMsg.W("Processo inválido.")
            Return
        End If

        ' Like the grid, a typed number is resolved against the previous school year.
        Dim aluno = GetStudent(CInt(txtProcesso.Text), myCandidatura.AnoLetivo - 1)
        If aluno Is Nothing Then
            MyMsg.W("Processo inválido.")
            Return
        End If
        ' A student already listed is ticked, not added again.
        Dim listado = DG.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) r.Tag IsNot Nothing AndAlso CType(r.Tag, Irmao).Processo = aluno.Processo)
        If listado IsNot Nothing Then
            listado.Cells(Me.dgtSelect.Index).Value = True
            Return
        End If
        Dim tooltip = "EE: " & aluno.EE &
            vbCrLf & "Pai: " & aluno.Pai &
            vbCrLf & "Mãe: " & aluno.Mae

        DG.Rows.Add(True, aluno.Processo, aluno.Nome, aluno.Ano & "º " & aluno.Turma)
        DG.LastRow.Tag = aluno
        DG.LastRow.ToolTipText(tooltip)
        ' The new row goes to the top so the added student is visible at once.
        DG.MoveRow(DG.LastRow.Index, 0)
    End Sub

    Private Sub btnAreaInfluencia_Click(sender As Object, e As EventArgs) Handles btnAreaInfluencia.Click
        Dim lst As New List(Of Irmao)
        For Each row As DataGridViewRow In DG.Rows
            ' Every row gets its Irmao in Tag when added, so the cast holds for each ticked row.
            If row.Cells(Me.dgtSelect.Index).Value Then
                lst.Add(CType(row.Tag, Irmao))
            End If
        Next
        ' An empty list is passed when nothing is ticked. The form is then closed and disposed, so
        ' it is single-use.
        Me.myAct.Invoke(lst)
        Me.Close()
        Me.Dispose()
    End Sub
End Class
