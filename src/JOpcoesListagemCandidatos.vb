' A dialog gathers five checkbox choices and passes them to the callback stored by Populate, so
' Populate must run before the print button is clicked.
Imports InovarMais.Core.Web
Imports Gizmox.WebGUI.Forms

Public Class JOpcoesListagemCandidatos
    Inherits FormBase

    Private _runAfter As Action(Of Boolean, Boolean, Boolean, Boolean, Boolean)

    Public Sub Populate(runAfter As Action(Of Boolean, Boolean, Boolean, Boolean, Boolean))
        _runAfter = runAfter
    End Sub

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        Close()
        Dispose()
        ' The callback runs only after the form is closed and disposed, and receives the states of
        ' ckbPortal, ckbContinuacao, ckb1Pref, ckbExTardias and ckbTardio in that order.
        _runAfter.Invoke(ckbPortal.Checked, ckbContinuacao.Checked, ckb1Pref.Checked, ckbExTardias.Checked, ckbTardio.Checked)
    End Sub

    Private Sub JOpcoesListagemCandidatos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        btImprimir.Focus()
    End Sub
End Class
