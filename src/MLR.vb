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
''' "Lista de candidatos redutores": one row per applicant handed in, with the applicant's first
''' preference in this agrupamento.
''' </summary>
Public Class MLR
    Inherits EnsinoBasico.ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Set by Print(send) and passed to Publish. It stays True unless Print(send) has changed it.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Written only at the end of Imprime; PDF gives Nothing before then.
    ''' </summary>
    Private _pdf() As Byte

    Public Extensao As String
    Public tipoFicheiro As DownloadContentType
    ''' <summary>
    ''' Unlike MLC, every application here gives at most one row, even when it has several lines in
    ''' this agrupamento.
    ''' </summary>
    Private Candidaturas As List(Of CandidaturaCab)
    Private CodigoAgrupamento As Integer
    Private DescricaoAno As String

    ''' <summary>
    ''' Raised by Final after the background task has run Imprime.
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

    ''' <summary>
    ''' Stores the arguments only; the agrupamento and municipality names are looked up when Imprime
    ''' runs.
    ''' </summary>
    Public Sub New(_Candidaturas As List(Of CandidaturaCab), _CodigoAgrupamento As Integer, _DescricaoAno As String)
        MyBase.ButtonText = EnsinoBasico.PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "MLR")
        MyBase.ButtonToolTip = "Lista de candidatos redutores"
        Candidaturas = _Candidaturas
        CodigoAgrupamento = _CodigoAgrupamento
        DescricaoAno = _DescricaoAno
    End Sub

    Private Sub Print()
        ' Applicants with no preference in this agrupamento are not listed.
        If Not Candidaturas.Any(Function(x) x.LinhasCandidatura.Any(Function(l) l.CodigoAgrupamento = CodigoAgrupamento)) Then
            MyMsg.W("Não existem candidatos redutores para imprimir")
        Else
            ' StartPrint is reached only through this dialog, and it sets the format and extension
            ' that Imprime needs.
            PrePrint.Open(AddressOf StartPrint, PrePrint.Opcao.CodigoDocumento)
        End If
    End Sub

    Private Sub StartPrint(data As PrePrintDTO)
        Me.tipoFicheiro = data.Formato
        Me.Extensao = data.Extensao
        Dim sa = New EnsinoBasico.ASyncTask(300, "", Nothing)
        sa.Run(AddressOf Imprime, AddressOf Final)
    End Sub

    Private Sub Imprime()
        ' All rows go on a single page, unlike MLC, which adds one page per offer.
        Using elem = New ListaDeCandidatosRedutores()
            Dim formula As New List(Of ListaDeCandidatosRedutores.Formula)
            ' Rows follow the applicant's name; applications are not grouped by school or course.
            For Each cand In Candidaturas.OrderBy(Function(x) x.NomeAluno)
                ' Picks the lowest preference number among this agrupamento's lines. With one line
                ' ordered 1 elsewhere and lines ordered 3 and 2 here, the row shows preference 2.
                ' On a tie, OrderBy keeps list order, so the earlier line wins.
                Dim linha = cand.LinhasCandidatura.Where(Function(x) x.CodigoAgrupamento = CodigoAgrupamento).OrderBy(Function(x) x.OrdemPreferencia).FirstOrDefault()
                ' Reached for applications with no line here, since Print only checked that some
                ' application has one.
                If linha Is Nothing Then Continue For
                Dim elemFormula = New ListaDeCandidatosRedutores.Formula
                elemFormula.NomeAluno = cand.NomeAluno
                elemFormula.NrsIdetificacao = cand.NumeroDeIdentificacao
                ' Blank for process 0 and for hidden processes, as in the applications grid.
                elemFormula.Processo = If(ProcessoOculto(cand.NumeroDeIdentificacao) OrElse cand.Processo = 0, "", cand.Processo.ToString())
                elemFormula.OrdemPreferencia = linha.OrdemPreferencia.ToString()
                ' The municipality name is fetched again for each row, and only the school name is
                ' shortened.
                elemFormula.Escola = linha.NomeEscola.ReduzNomeEscolaMunicipio(GetNomeMunicipio())
                ' The course name stays in full here, while MLC shortens it.
                elemFormula.Curso = linha.NomeCurso
                formula.Add(elemFormula)
            Next
            ' The agrupamento name is looked up once for the whole page.
            elem.SetFormula(formula, CentralCandidaturasService.DaNomeAgrupamentoOuEscola(CodigoAgrupamento), DescricaoAno)
            MyBase.AddPage(elem, tipoFicheiro, False)
        End Using
        ' Publish runs after the single page, with the send flag and the chosen format.
        _pdf = Me.Publish(_send, tipoFicheiro, Extensao, "", False)
    End Sub

    Private Sub Final()
        RaiseEvent PodesImprimir()
    End Sub

End Class
