' Grid that lists the controller's publications and downloads one when its PDF or Excel cell is
' clicked. Populate must run before any click, because the handler uses the stored controller.
Imports Gizmox.WebGUI.Forms
Imports InovarSisoDal
Imports InovarMais.Core.Shared
Imports EnsinoBasico

Public Class JDocumentos
    Private controller As FicheirosCandidaturaController

    Public Sub Populate(controller As FicheirosCandidaturaController)
        Me.controller = controller
        PreencheDG()
    End Sub

    Private Sub PreencheDG()
        DG.Clear()
        dgtPdf.SetBtPDFTemplate
        dgtExcel.SetBtExcelTemplate

        For Each item In controller.GetDocumentos()
            DG.Rows.Add(item.NomeAno)
            ' The Tag keeps the publication so that the click handler can recover it.
            DG.LastRow.Tag = item
        Next

        DG.Update()
    End Sub

    Private Sub DG_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DG.CellClick
        If DG.SkipCellClick(e) Then Exit Sub

        Dim _type As DownloadContentType = DownloadContentType.Pdf
        If e.ColumnIndex = dgtExcel.Index Then _type = DownloadContentType.Excel
        Dim publicacao As PublicacaoColocados = DG.CurrentRow.Tag
        ' The file is always sent as colocados.zip with the Zip type, whichever format was
        ' requested.
        SendFile(controller.Download(publicacao,  _type), "colocados.zip", DownloadContentType.Zip)
    End Sub
End Class
