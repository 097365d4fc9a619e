' Edits a candidacy line's confirmed-not-placed flag: Populate must run first, storing the line
' and save callback and showing the flag; saving posts the checkbox to the central service.
Imports InovarSisoDal.CentralCandidaturas
Imports RestSharp
Public Class JSinalizarNaoColocado
    Private myAct As Action(Of CandidaturaLinha)
    Private myValue As CandidaturaLinha
    Public Sub Populate(saveAction As Action(Of CandidaturaLinha), value As CandidaturaLinha)
        myAct = saveAction
        myValue = value
        Me.ckbNaoColocado.Checked = value.ConfirmadoComoNaoColocado
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        ' The Id and the checkbox Boolean travel as path segments, and myValue is null until
        ' Populate runs.
        Dim strLink = GetUrlCentral() & $"/api/candidaturas/UpdateNaoColocacao/{myValue.Id}/{Me.ckbNaoColocado.Checked}"
        Dim c = New RestClient(strLink)
        Dim rq As New RestRequest(Method.POST)
        rq.AddCentralHeaders
        Dim responseAPI = c.Execute(rq)
        ' Only a flag the central recorded is set locally and handed to the caller.
        If Not responseAPI.IsSuccessful Then
            MyMsg.W("Não foi possível comunicar com a central do município")
            Return
        End If
        myValue.ConfirmadoComoNaoColocado = Me.ckbNaoColocado.Checked
        Me.Close
        Me.Dispose()
        ' The callback fires after Dispose and gets the same updated line object.
        myAct.Invoke(myValue)
    End Sub
End Class
