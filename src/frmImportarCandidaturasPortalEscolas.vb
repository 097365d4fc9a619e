' Lets the user pick a spreadsheet of candidates from the Portal das Matriculas and import it for
' the chosen curricular year, processing it in a background task with a progress bar. Populate
' opens the file dialog, and its FileOk handler stores the uploaded file name and starts the
' import. The import asks for confirmation and then runs EnviaCandidaturas through ProgrBar. When
' the task finishes, FinalizaTarefa shows the result, tries to upload the file zipped, and closes
' the form. AnoCurricular, AnoCurricularDescricao and candidaturasNoSistema must be set before
' Populate, because the controller is built from them.
Imports Gizmox.WebGUI.Common.Resources
Imports TaskBar
Imports System.IO
Imports InovarSisoDal.CentralCandidaturas
Imports EnsinoBasico

''' <summary>
''' Copiado do código do utilitário CopiaXmlCandidaturas.exe
''' 
''' </summary>
''' <remarks></remarks>
Public Class frmImportarCandidaturasPortalEscolas
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Raised at the end of FinalizaTarefa and also from FormClosing, which Me.Close triggers, so a
    ''' finished import can raise it more than once.
    ''' </summary>
    Public Event CandidaturasImportadas()

    Public AnoCurricular As Integer
    Public AnoCurricularDescricao As String
    ''' <summary>
    ''' Handed to the controller at construction, together with session and shared-function values.
    ''' </summary>
    Public candidaturasNoSistema As List(Of CandidaturaCab)

    Private LoadedXml As String = ""
    Private LoadedCsv As String = ""
    ''' <summary>
    ''' Receives the text returned by the background task, or the exception text if starting the
    ''' task throws. FinalizaTarefa then displays it.
    ''' </summary>
    Private resultadoExportacao As String
    ''' <summary>
    ''' Fazemos sempre a exportação em Background
    ''' Este processo precisa de instanciar este serviço, que através da GerarMensagenXML cria as mensagens.
    ''' </summary>
    ''' <remarks></remarks>
    Private Gerador As GeradorCandidaturasController
    Private PBar As ProgrBar
    ''' <summary>
    ''' Only the uploaded file's name is kept. EnviaCandidaturas and BuildZip both read the file
    ''' through it.
    ''' </summary>
    Private caminhoFicheiro As String = ""

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub Populate()
        ' Passes Nothing as the event args, which the handler never reads.
        lnkXml_LinkClicked(lnkXml, Nothing)
    End Sub
    Private Sub lnkXml_LinkClicked(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.LinkLabelLinkClickedEventArgs) Handles lnkXml.LinkClicked
        Dim openDlg As New Gizmox.WebGUI.Forms.OpenFileDialog

        openDlg.MaxFileSize = 200000
        openDlg.Title = "Ficheiro Excel de candidatos do Portal das Matriculas"

        ' A new dialog and handler are created on each click, so a confirmed selection leads
        ' straight into btnImport_Click.
        AddHandler openDlg.FileOk, AddressOf XmlCsvSelected

        openDlg.ShowDialog()

    End Sub
    Private Sub XmlCsvSelected(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        ' Only the first selected file is used.
        Dim arq As HttpPostedFileHandle = CType(CType(sender, Gizmox.WebGUI.Forms.OpenFileDialog).Files(0), HttpPostedFileHandle)
        caminhoFicheiro = arq.FileName

        btnImport_Click(btnImport, Nothing)
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Try
            ' If building the controller throws, the user gets a generic warning and no
            ' confirmation is shown.
            Me.Gerador = New GeradorCandidaturasController(SharedFunctions.GetAnoLetivoCentral(), SharedFunctions.GetCodMunicipio, SharedFunctions.GetCodAgrupamento, AnoCurricular, SessionHelper.Username, candidaturasNoSistema)

            ' FazerMesmoImportacao runs only when the user answers yes.
            MyMsg.YN("Vai importar candidaturas para o ano curricular " & AnoCurricularDescricao & ". Quer continuar?", Sub() FazerMesmoImportacao())
        Catch ex As Exception
            MyMsg.W("Não foi possivel ler os ficheiros.")
        End Try

    End Sub

    ''' <summary>
    ''' em background, com progressbar
    ''' </summary>
    ''' <remarks></remarks>
    Private Function FazerMesmoImportacao() As Boolean
        PBar = New TaskBar.ProgrBar("CentralM_ImportaPortalEscolas", False, True)
        PBar.SetTitle("A importar candidaturas...")
        PBar.Terminou(AddressOf Me.FinalizaTarefa)
        PBar.ProgressBarValueChanged(AddressOf Me.ProgressBarValueChanged)
        PBar.DataReceived(AddressOf Me.DataReceived)

        Try
            ' Callbacks are registered before RunTask so the completion handler is in place when
            ' the task ends.
            PBar.RunTask(AddressOf EnviaCandidaturas)
        Catch Exx As Exception
            resultadoExportacao = Exx.ToString
        End Try

    End Function
    Private Sub ProgressBarValueChanged(ByVal sender As Object, ByVal e As MProgressValueEventArgs)
    End Sub
    Private Sub DataReceived(ByVal sender As Object, ByVal e As MDataReceivedEventArgs)
    End Sub

    Private Sub EnviaCandidaturas()
        ' PBar is passed so the controller can report progress on the same bar.
        Me.resultadoExportacao = Gerador.ProcessarEEnviarCandidaturasXLSX(PBar, caminhoFicheiro)
    End Sub
    Private Sub FinalizaTarefa(ByVal sender As Object, ByVal e As EventArgs)
        ' Daqui, nada parece ter efeito no log que 
        ' transferiu via browser depois de instanciar o PBar que faz browse.aspx
        Using jm As New JErrosProgressBar()
            jm.SetTitulo("RESULTADO DO ENVIO")
            jm.Erro = Me.resultadoExportacao
            jm.PopulateForm() ' <- Se existir ERRO, vai abrir o no treeview
            jm.ShowDialog()
        End Using

        'Tentar enviar ficheiro.
        Try
            ' Upload failures are swallowed so the form still closes and the event is still
            ' raised.
            CentralCandidaturasService.EnviaFicheiro(AnoCurricular, BuildZip)
        Catch ex As Exception

        End Try

        Me.Close()
        Me.Dispose()

        RaiseEvent CandidaturasImportadas()
    End Sub

    Private Function BuildZip() As Byte()
        ' The whole file is read into memory and stored in the zip under the fixed entry name
        ' "xlsx.xlsx", whatever the original name was.
        Using ms As MemoryStream = New MemoryStream(File.ReadAllBytes(caminhoFicheiro))

            Dim memStreams As List(Of MemoryStream) = {ms}.ToList
            Dim filenames As List(Of String) = {"xlsx.xlsx"}.ToList

            Return Zip.CompressStreamsToByteArray(memStreams, filenames)
        End Using
    End Function

    'Dispose: Nas candidaturas
    Private Sub frmImportarCandidaturasPortalEscolas_FormClosing(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        RaiseEvent CandidaturasImportadas()
    End Sub

End Class
