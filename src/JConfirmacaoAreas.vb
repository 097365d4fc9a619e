' Confirmation dialog that stores a callback via Populate and runs it only after the confirm
' button closes and disposes the form; declining just closes.
Imports InovarMais.Core.Web
Imports Gizmox.WebGUI.Forms
Public Class JConfirmacaoAreas
    Inherits FormBase

    Dim _confirmacao As System.Action
    Public Sub Populate(ByVal actConfirmacao As Action)
        _confirmacao = actConfirmacao
    End Sub
    Private Sub btNaoConfirmo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btNaoConfirmo.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btConfirmar_Click(sender As Object, e As EventArgs) Handles btConfirmar.Click
        Me.Close()
        Me.Dispose()
        ' Runs after Dispose, so the callback must not use this form; Populate must have been
        ' called first, or this throws.
        _confirmacao.Invoke()
    End Sub
End Class
