' The base of the program's user controls, on the Visual WebGUI user control stand-in.
Imports InovarMais.Core.Shared

Namespace InovarMais.Core.Web

    Public Class UserControlBase
        Inherits Gizmox.WebGUI.Forms.UserControl

        ' Sends a file to the user: see FormBase.SendFile.
        Public Sub SendFile(data As Byte(), fileName As String, Optional type As DownloadContentType = DownloadContentType.Pdf)
            FormBase.SaveDownload(data, fileName)
        End Sub

    End Class

End Namespace
