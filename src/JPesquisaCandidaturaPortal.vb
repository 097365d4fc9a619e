' Links a local application to one on the portal. Populate must be called first with the current
' application and a refresh callback. The filter button then fetches the typed portal number from
' the central REST service and accepts the result only if one of its curricular years matches one
' of the current application's years. Saving marks the current application as an excluded
' duplicate, sends its header data to the central service, closes the form and passes the updated
' application to the callback.
Imports EnsinoBasico
Imports InovarSisoDal.CentralCandidaturas
Imports RestSharp
Imports ServiceStack.Text

Public Class JPesquisaCandidaturaPortal
    Inherits InovarMais.Core.Web.FormBase

    Private myCandidatura As CandidaturaCab
    ''' <summary>
    ''' Holds the portal application, which is set only after every check in the filter handler
    ''' passes.
    ''' </summary>
    Private findedCandidatura As CandidaturaCab
    Private refreshAction As Action(Of CandidaturaCab)

    Public Sub Populate(candidatura As CandidaturaCab, refresh As Action(Of CandidaturaCab))
        myCandidatura = candidatura
        refreshAction = refresh

    End Sub

    Private Sub btnFiltro_Click(sender As Object, e As EventArgs) Handles btnFiltro.Click


        ' Empty or non-numeric text is rejected before it is placed in the request path.
        If Not IsNumeric(txtNumCand.Text) Then
            txtNumCand.Text = ""
            MyMsg.W("N.º candidatura do portal inválido.")
            Return
        End If
        Dim client = New RestClient(SharedFunctions.GetUrlCentral & "/api/candidaturas/GetCandidaturaByIdPortal/{0}".FormatWith(txtNumCand.Text))

        Dim Request = New RestRequest(Method.GET)
        Request.AddCentralHeaders()

        Dim response = client.Execute(Request)

        Dim myCand As CandidaturaCab = Nothing
        ' A missing response or empty content leaves myCand as Nothing, which is reported the same
        ' way as an invalid number.
        If response IsNot Nothing AndAlso Not String.IsNullOrEmpty(response.Content) Then

            myCand = response.Content.FromJson(Of CandidaturaCab)()


        End If

        If myCand Is Nothing Then
            txtNumCand.Text = ""
            MyMsg.W("N.º candidatura do portal inválido.")
            Return

        End If

        ' This needs myCandidatura from Populate. For example, current years 5 and 6 against
        ' portal year 6 pass, but portal year 7 alone fails.
        If myCand.LinhasCandidatura.Any(Function(x) x.AnoCurricular.IsIn(myCandidatura.LinhasCandidatura.Select(Function(f) f.AnoCurricular).ToArray)) = False Then
            txtNumCand.Text = ""
            MyMsg.W("O ano curricular da candidatura não corresponde.")
            Return

        End If

        findedCandidatura = myCand

        ' Save is enabled only here, after every check succeeds.
        btnGuardar.Enabled = True
        lblNome.Text = myCand.NomeAluno


    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click

        Dim myDados = New DadosDoCabecalho With {.NumeroDeIdentificacao = Me.myCandidatura.NumeroDeIdentificacao, .AnoLetivo = Me.myCandidatura.AnoLetivo, .CodigoAgrupamento = Me.myCandidatura.CodigoAgrupamentoAnoAnterior, .AnoCurricular = Me.myCandidatura.LinhasCandidatura.Select(Function(x) x.AnoCurricular).Max(), .CodigoEscola = Me.myCandidatura.CodigoEscolaAnoAnterior, .CodigoMunicipio = Me.myCandidatura.CodigoMunicipio, .NEECEI = Me.myCandidatura.NeeCei, .ReduzTurma = Me.myCandidatura.NeeReduzTurma, .PaisMenoresEEstudantes = Me.myCandidatura.PaisEstudantesMenores, .Repetente = Me.myCandidatura.Repetente, .Proveniencia = Me.myCandidatura.Proveniencia, .CodigoAgrupamentoMISIEnvio = SharedFunctions.GetCodAgrupamento, .ExcluidaDaSeriacao = True, .JustificacaoDaExclusao = "Candidatura duplicada (várias para o mesmo candidato/aluno)", .EscalaoAbonoFamilia = Me.myCandidatura.EscalaoAbonoFamilia, .CandidaturaTardia = Me.myCandidatura.CandidaturaTardia, .EEDelegadoNaoResidente = Me.myCandidatura.EncarregadoDelegadoNaoResidente}

        ' The local object is changed to match what is sent, so the callback receives the excluded
        ' state.
        myCandidatura.ExcluidaDaSeriacao = True
        myCandidatura.JustificacaoDaExclusao = "Candidatura duplicada (várias para o mesmo candidato/aluno)"

        CentralCandidaturasService.EnviaCandidaturas(myCandidatura.CodigoMunicipio, myCandidatura.AnoLetivo,
                                                     myCandidatura.CodigoAgrupamentoMISIEnvio, myDados,
                                                      "/api/candidaturas/AtualizaDadosCandidatura", "")

        Me.Close()
        Me.Dispose()

        ' The callback is stored in a field, so it still runs after Close and Dispose.
        Me.refreshAction(myCandidatura)

    End Sub
End Class
