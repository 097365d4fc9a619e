Imports System.Collections.Generic
Imports EnsinoBasico.PrintHelper
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared
Imports InovarSisoDal.CentralCandidaturas
Imports Relatorios.Alunos
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports Telerik.Reporting.Drawing

Imports System.Linq
Imports EnsinoBasico

''' <summary>
''' "Lista de candidatos por oferta": one page (one sheet in Excel) per offer of this agrupamento,
''' school - course, listing the lines handed in, which the caller has already filtered.
''' </summary>
Public Class MLC
    Inherits EnsinoBasico.ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Set by Print(send) just before the private Print runs, and passed to Publish at the end of
    ''' Imprime. It stays True until Print(send) changes it.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Written only by the last step of Imprime, so PDF returns Nothing until the background task
    ''' has built the report.
    ''' </summary>
    Private _pdf() As Byte

    ''' <summary>
    ''' Extension and format come from the pre-print choice. Both are copied in StartPrint and used
    ''' for every page and for Publish.
    ''' </summary>
    Public Extensao As String
    Public tipoFicheiro As DownloadContentType
    Private Candidaturas As List(Of CandidaturaCab)
    Private CodigoAgrupamento As Integer
    Private DescricaoAno As String
    ''' <summary>
    ''' Only passed on to SetFormula for each page; the Tardia text of every row is filled either
    ''' way.
    ''' </summary>
    Private IncluirColunaTardia As Boolean

    ''' <summary>
    ''' Raised from Final, the completion callback handed to the background task together with
    ''' Imprime.
    ''' </summary>
    Public Event PodesImprimir()

#Region "IAmReportButton"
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

    ''' <summary>
    ''' Stores the send flag, then runs the same emptiness check and pre-print dialog as the private
    ''' Print.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements EnsinoBasico.IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NeededData As Dictionary(Of EnsinoBasico.ReportDataNeeded, Boolean) Implements EnsinoBasico.IAmReportButton.NeededData
        Get
            Dim val As New Dictionary(Of ReportDataNeeded, Boolean)
            ' The rows come only from the applications handed to the constructor.
            For Each i In System.Enum.GetValues(GetType(EnsinoBasico.ReportDataNeeded))
                val(CType(i, EnsinoBasico.ReportDataNeeded)) = False
            Next
            Return val
        End Get
    End Property

#End Region

    Public Sub New(_Candidaturas As List(Of CandidaturaCab), _CodigoAgrupamento As Integer, _DescricaoAno As String, _IncluirColunaTardia As Boolean)
        MyBase.ButtonText = EnsinoBasico.PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "MLC")
        MyBase.ButtonToolTip = "Lista de candidatos por oferta"
        Candidaturas = _Candidaturas
        CodigoAgrupamento = _CodigoAgrupamento
        DescricaoAno = _DescricaoAno
        IncluirColunaTardia = _IncluirColunaTardia
    End Sub

    Private Sub Print()
        ' Only lines of this agrupamento are listed.
        If Not Candidaturas.Any(Function(x) x.LinhasCandidatura.Any(Function(l) l.CodigoAgrupamento = CodigoAgrupamento)) Then
            MyMsg.W("Não existem candidatos para imprimir")
        Else
            ' StartPrint is reached only through this dialog callback, so the format and extension
            ' are set before Imprime uses them.
            PrePrint.Open(AddressOf StartPrint, PrePrint.Opcao.CodigoDocumento)
        End If
    End Sub

    Private Sub StartPrint(data As PrePrintDTO)
        Me.tipoFicheiro = data.Formato
        Me.Extensao = data.Extensao
        Dim sa = New EnsinoBasico.ASyncTask(300, "", Nothing)
        ' Imprime builds every page and publishes the report; Final only raises PodesImprimir.
        sa.Run(AddressOf Imprime, AddressOf Final)
    End Sub

    Private Sub Imprime()
        Dim municipio = GetNomeMunicipio()
        Dim agrupamento = CentralCandidaturasService.DaNomeAgrupamentoOuEscola(CodigoAgrupamento)
        ' Gives one (application, line) pair per line of this agrupamento. An applicant with three
        ' preferences here can therefore appear on three pages, or twice on one page if two lines
        ' share school and course.
        Dim linhas = From cand In Candidaturas
                     From linha In cand.LinhasCandidatura
                     Where linha.CodigoAgrupamento = CodigoAgrupamento
                     Select cand, linha

        ' Offers in the order of their names, applicants by name within each offer.
        For Each oferta In linhas.GroupBy(Function(x) x.linha.NomeEscola.ReduzNomeEscolaMunicipio(municipio) & " - " & x.linha.NomeCurso.ReduzNomeCursoMunicipio()).OrderBy(Function(g) g.Key)
            ' Each offer gets its own report object, disposed after AddPage returns.
            Using elem = New ListaDeCandidatosPorOferta()
                Dim formula As New List(Of ListaDeCandidatosPorOferta.Formula)
                For Each x In oferta.OrderBy(Function(l) l.cand.NomeAluno)
                    Dim elemFormula = New ListaDeCandidatosPorOferta.Formula
                    ' The applicant's preference number for this offer, as text.
                    elemFormula.OrdemPreferencia = x.linha.OrdemPreferencia.ToString()
                    elemFormula.NomeAluno = x.cand.NomeAluno
                    elemFormula.NrsIdetificacao = x.cand.NumeroDeIdentificacao
                    ' Blank for process 0 and for hidden processes, as in the applications grid.
                    elemFormula.Processo = If(ProcessoOculto(x.cand.NumeroDeIdentificacao) OrElse x.cand.Processo = 0, "", x.cand.Processo.ToString())
                    elemFormula.Disciplinas = x.linha.Disciplinas
                    ' Late applications show Sim; the others are blank.
                    elemFormula.Tardia = If(x.cand.CandidaturaTardia, "Sim", "")
                    formula.Add(elemFormula)
                Next
                elem.SetFormula(formula, oferta.Key, agrupamento, DescricaoAno, IncluirColunaTardia)
                MyBase.AddPage(elem, tipoFicheiro, False)
            End Using
        Next
        ' Publish runs once, after all offers are added, with the send flag and the format chosen
        ' earlier.
        _pdf = Me.Publish(_send, tipoFicheiro, Extensao, "", False)
    End Sub

    Private Sub Final()
        RaiseEvent PodesImprimir()
    End Sub

End Class
