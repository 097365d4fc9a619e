' Builds one listing of inter-municipal candidacies from the controller given to the constructor,
' with one page for candidacies coming in and one for candidacies going out. Print(send) stores
' the send flag, then Print checks that there are rows and opens the PrePrint dialog. The dialog
' calls StartPrint, which saves the chosen format and runs Imprime and then Final as an ASyncTask.
' Imprime adds both pages and publishes the result into _pdf. Final then raises PodesImprimir so
' listeners can read PDF.
Imports System.Collections.Generic
Imports EnsinoBasico.PrintHelper
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared
Imports Relatorios.Alunos
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports Telerik.Reporting.Drawing

Imports System.Linq
Imports EnsinoBasico

Public Class MLIM
    Inherits EnsinoBasico.ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Set by Print(send) and read later by Imprime when it publishes, so the most recent
    ''' Print(send) call decides the value.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until the first Imprime run ends; after that it holds the output of the latest
    ''' run.
    ''' </summary>
    Private _pdf() As Byte

    Public Extensao As String
    Public tipoFicheiro As DownloadContentType
    Private InterMunicipalCtrl As CandidaturasInterMunicipaisController

    Public Event PodesImprimir()

#Region "IAmReportButton"
    ''' <summary>
    ''' Read this after PodesImprimir; before that it returns Nothing or the previous run's output.
    ''' </summary>
    Public ReadOnly Property PDF() As Byte() Implements EnsinoBasico.IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    ReadOnly Property NomeExtensoRelatorio As String Implements EnsinoBasico.IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements EnsinoBasico.IAmReportButton.NomeReduzidoRelatorio
        Get
            Return EnsinoBasico.PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements EnsinoBasico.IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NeededData As Dictionary(Of EnsinoBasico.ReportDataNeeded, Boolean) Implements EnsinoBasico.IAmReportButton.NeededData
        Get
            ' Built fresh on each read, with every ReportDataNeeded value mapped to False, so this
            ' report asks for none of that data and takes its rows from the controller instead.
            Dim val As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each i In System.Enum.GetValues(GetType(EnsinoBasico.ReportDataNeeded))
                val(CType(i, EnsinoBasico.ReportDataNeeded)) = False
            Next
            Return val
        End Get
    End Property

#End Region

    Public Sub New(_InterMunicipalCtrl As CandidaturasInterMunicipaisController)
        MyBase.ButtonText = EnsinoBasico.PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "MLIM")
        MyBase.ButtonToolTip = "Lista de candidatos com candidaturas inter municipais "
        InterMunicipalCtrl = _InterMunicipalCtrl
    End Sub

    Private Sub Print()
        ' The warning appears only when both collections are Nothing or empty; one row in either
        ' direction is enough to open the dialog.
        If (InterMunicipalCtrl.CandidaturasDeFora Is Nothing OrElse InterMunicipalCtrl.CandidaturasDeFora.Count = 0) _
            AndAlso (InterMunicipalCtrl.CandidaturasParaFora Is Nothing OrElse InterMunicipalCtrl.CandidaturasParaFora.Count = 0) Then
            MyMsg.W("Não existem candidaturas intermunicipais para listar.")
        Else
            ' The dialog passes the user's choices to StartPrint, which carries the rest of the
            ' flow.
            PrePrint.Open(AddressOf StartPrint, PrePrint.Opcao.CodigoDocumento)
        End If
    End Sub

    Private Sub StartPrint(data As PrePrintDTO)
        ' Kept in fields because Imprime and PrintRelatorio take no parameters and read them
        ' later.
        Me.tipoFicheiro = data.Formato
        Me.Extensao = data.Extensao
        Dim sa = New EnsinoBasico.ASyncTask(300, "", Nothing)
        ' Final runs after Imprime, so PodesImprimir is raised once the document has been
        ' published.
        sa.Run(AddressOf Imprime, AddressOf Final)
    End Sub

    Private Sub Imprime()
        ' This call order puts the incoming page before the outgoing page in the output.
        PrintEntradas()
        PrintSaidas()
        ' Publishes every page added through AddPage in this run.
        _pdf = Me.Publish(_send, tipoFicheiro, Extensao, "", False)
    End Sub

    Private Sub Final()
        RaiseEvent PodesImprimir()
    End Sub

    Private Sub PrintEntradas()
        ' The False flag marks these rows as incoming when passed on to SetFormula.
        PrintRelatorio(InterMunicipalCtrl.CandidaturasDeFora, False)
    End Sub

    Private Sub PrintSaidas()
        PrintRelatorio(InterMunicipalCtrl.CandidaturasParaFora, True)
    End Sub


    Private Sub PrintRelatorio(linhas As List(Of CandidaturasInterMunicipais), saida As Boolean)
        Using elem = New ListaDeCandidaturasInterMunicipais()
            Dim formula As New List(Of ListaDeCandidaturasInterMunicipais.Formula)
            ' Sorts by AgrupamentoFora and then by student name; for example, group "A"/"Rui",
            ' group "B"/"Ana" and group "A"/"Ana" come out as A/Ana, A/Rui, B/Ana.
            For Each linha In linhas.OrderBy(Function(x) x.AgrupamentoFora).ThenBy(Function(x) x.NomeAluno)
                ' Each row is copied into a new Formula object with only these six fields.
                Dim elemFormula = New ListaDeCandidaturasInterMunicipais.Formula
                elemFormula.MunicipioFora = linha.MunicipioFora
                elemFormula.AgrupamentoFora = linha.AgrupamentoFora
                elemFormula.NomeAluno = linha.NomeAluno
                elemFormula.NomeEncarregado = linha.NomeEncarregado
                elemFormula.NrsIdetificacao = linha.NrsIdetificacao
                elemFormula.OrdemPreferencia = linha.OrdemPreferencia
                formula.Add(elemFormula)
            Next
            ' Passes the rows and the direction flag to the report before it is added as a page in
            ' the chosen format.
            elem.SetFormula(formula, saida)
            MyBase.AddPage(elem, tipoFicheiro, False)
        End Using

    End Sub


    Private Function RemoveMunicipio(textoATratar As String) As String
        Dim ultimaVirgula As Integer = textoATratar.LastIndexOf(",")
        Dim ret As String = textoATratar
        If ultimaVirgula > 0 Then
            ret = textoATratar.Substring(0, ultimaVirgula).ToString()
        End If
        Return ret
    End Function

    Private Function ConverteNomeEscola(nomeDaEscola As String) As String
        nomeDaEscola = nomeDaEscola.Replace("Jardim de Infância", "JI")
        nomeDaEscola = nomeDaEscola.Replace("Escola Básica e Secundária", "EBS")
        nomeDaEscola = nomeDaEscola.Replace("Escola Básica", "EB")
        nomeDaEscola = nomeDaEscola.Replace("Escola Secundária", "ES")
        nomeDaEscola = RemoveMunicipio(nomeDaEscola)
        Return nomeDaEscola

    End Function


End Class
