Imports InovarMais.Core.Shared
Imports SWF = System.Windows.Forms

Namespace EnsinoBasico

    Public Class PrintHelper

        ''' <summary>
        ''' The name a report is shown by. reportKey names the report in the register of certified
        ''' documents; these lists are not certified documents, so the name is the short name given.
        ''' </summary>
        Public Shared Function DevolveNomeRelatorioComCertificacao(reportKey As String, nomeReduzido As String) As String
            Return nomeReduzido
        End Function

        ''' <summary>The user's choices before a report is rendered.</summary>
        Public Class PrePrintDTO
            Public Property Formato As DownloadContentType
            ''' <summary>The file extension of Formato, dot included (".pdf", ".xlsx").</summary>
            Public Property Extensao As String
        End Class

        ''' <summary>
        ''' Asks the output format (PDF or Excel) in a small window; the call returns at once and
        ''' "Imprimir" hands the choice to the callback ("Cancelar" drops it).
        ''' </summary>
        Public Class PrePrint
            Inherits Gizmox.WebGUI.Forms.Form

            ''' <summary>What the window asks besides the format: CodigoDocumento, the document's own code, which lists do not have.</summary>
            Public Enum Opcao
                CodigoDocumento
            End Enum

            Private ReadOnly rbPdf As New Gizmox.WebGUI.Forms.RadioButton With {.Name = "rbPdf", .Text = "PDF", .Checked = True, .Location = New Point(24, 40), .AutoSize = True}
            Private ReadOnly rbExcel As New Gizmox.WebGUI.Forms.RadioButton With {.Name = "rbExcel", .Text = "Excel", .Location = New Point(24, 66), .AutoSize = True}

            Public Shared Sub Open(callback As Action(Of PrePrintDTO), opcao As Opcao)
                Dim f As New PrePrint(callback)
                f.Show()
            End Sub

            Private Sub New(callback As Action(Of PrePrintDTO))
                Text = "Imprimir"
                FormBorderStyle = SWF.FormBorderStyle.FixedDialog
                MaximizeBox = False
                MinimizeBox = False
                ShowInTaskbar = False
                TopMost = True
                StartPosition = SWF.FormStartPosition.CenterScreen
                ClientSize = New Size(260, 140)
                Dim lbl As New Gizmox.WebGUI.Forms.Label With {.Text = "Formato do ficheiro:", .Location = New Point(16, 14), .AutoSize = True}
                Dim btnImprimir As New Gizmox.WebGUI.Forms.Button With {.Name = "btnImprimir", .Text = "Imprimir", .Location = New Point(84, 100), .Size = New Size(80, 26)}
                Dim btnCancelar As New Gizmox.WebGUI.Forms.Button With {.Text = "Cancelar", .Location = New Point(170, 100), .Size = New Size(80, 26)}
                Controls.AddRange({lbl, rbPdf, rbExcel, btnImprimir, btnCancelar})
                AcceptButton = btnImprimir
                CancelButton = btnCancelar
                AddHandler btnCancelar.Click, Sub() Close()
                AddHandler btnImprimir.Click, Sub()
                                                  Dim escolha = If(rbExcel.Checked,
                                                      New PrePrintDTO With {.Formato = DownloadContentType.Excel, .Extensao = ".xlsx"},
                                                      New PrePrintDTO With {.Formato = DownloadContentType.Pdf, .Extensao = ".pdf"})
                                                  Close()
                                                  callback(escolha)
                                              End Sub
            End Sub

        End Class

    End Class

End Namespace
