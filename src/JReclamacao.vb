' Shows each Reclamacao from a ReclamacaoController as a grid row with accept, contest and view
' cells. A PopulateForm overload must run first to set reclamacoesCtrl, then PopulateGrid rebuilds
' the rows. Cell clicks act on the row's Reclamacao and then rebuild the grid.
Imports InovarMais.Core.Extensions

Public Class JReclamacao


   Property reclamacoesCtrl As ReclamacaoController

   ''' <summary>
   ''' A pedido desta janela é pedido o popular da grelha de reclamacoes aos candidato
   ''' </summary>
   ''' <remarks></remarks>
   Public Sub PopulateForm()
      reclamacoesCtrl = New ReclamacaoController
      PopulateGrid()
   End Sub

   Public Sub PopulateForm(_ctrl As ReclamacaoController)
      reclamacoesCtrl = _ctrl
      PopulateGrid()
   End Sub

   Public Sub PopulateGrid()
      ' Clearing first makes each call replace the rows instead of appending duplicates.
      dg.Rows.Clear()
      For Each r As Reclamacao In reclamacoesCtrl.Reclamacoes
         With r
            Dim colEscola As String = $"{r.NomeAgrupamentoReclama}{ControlChars.NewLine}{r.NomeEscolaReclama}"
            dg.Rows.Add(.DataReclamacao.To_ddmmyyyy_ZeroPadded, .Nome, .MoradaReclamada, colEscola, "Aceitar", "Contestar", "Visualizar")
            ' The Tag keeps the Reclamacao so dg_CellClick can get it back from the clicked row.
            dg.LastRow.Tag = r
         End With
      Next
   End Sub

   Private Sub dg_CellClick(sender As Object, e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles dg.CellClick
      ' Header clicks give RowIndex -1, so they are ignored.
      If e.RowIndex < 0 Then Exit Sub
      Dim r As Reclamacao
      r = dg.Rows(e.RowIndex).Tag
      If r IsNot Nothing Then
         If e.ColumnIndex = colAceitar.Index Then
            reclamacoesCtrl.AceitaReclamacao(r)
         ElseIf e.ColumnIndex = colManter.Index Then
            reclamacoesCtrl.NaoAceitaReclamacao(r)
         ElseIf e.ColumnIndex = colConsultar.Index Then
            Dim c As New CandidaturasController
            Dim fch As New JMunicipiosFichaDeCandidatura
            fch.candidatura = c.getCandidaturaByID(r.IDCandidatura)
            fch.ShowDialog()
            c.TryDispose
         End If
         ' The grid is rebuilt after a click on any column of a tagged row, so it shows what the
         ' controller holds now.
         PopulateGrid()
      End If
   End Sub

End Class
