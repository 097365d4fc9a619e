' Edits one application's note. Populate stores the application id, the current text and a
' callback. Saving sends the trimmed text to the central service, passes that same text to the
' callback and hides the control.
Imports InovarMais.Core.Web
Imports RestSharp

Public Class ctrlAnotacao
    Inherits UserControlBase

    Private myRefresh As Action(Of String)

    Private myIdCandidaturaCab As Integer

    Public Sub Populate(idCandidaturaCab As Integer, anotacao As String, refresh As Action(Of String))
        Me.myIdCandidaturaCab = idCandidaturaCab
        Me.myRefresh = refresh
        txtAnotacao.Text = anotacao


    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        CentralCandidaturasService.EnviaAnotacao(Me.myIdCandidaturaCab, txtAnotacao.Text.Trim)
        Me.myRefresh.Invoke(txtAnotacao.Text.Trim)

        Me.Visible = False

    End Sub
End Class
