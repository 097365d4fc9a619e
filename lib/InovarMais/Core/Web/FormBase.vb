' The base of every window of the program, on the Visual WebGUI form stand-in.
Imports System.Configuration
Imports System.IO
Imports System.Windows.Forms
Imports InovarMais.Core.Shared

Namespace InovarMais.Core.Web

    Public Class FormBase
        Inherits Gizmox.WebGUI.Forms.Form

        ' Sends a file to the user. The desktop stands in for the browser download: the bytes are
        ' written to the download folder (appSetting "PastaDownloads", relative to the current
        ' directory) under the file's name, and the user is told where (without blocking, as a
        ' browser download does not).
        Public Sub SendFile(data As Byte(), fileName As String, Optional type As DownloadContentType = DownloadContentType.Pdf)
            SaveDownload(data, fileName)
        End Sub

        Friend Shared Sub SaveDownload(data As Byte(), fileName As String)
            Dim setting = ConfigurationManager.AppSettings("PastaDownloads")
            Dim folder = If(String.IsNullOrEmpty(setting), Directory.GetCurrentDirectory(), Path.GetFullPath(setting))
            Directory.CreateDirectory(folder)
            Dim file = Path.Combine(folder, Path.GetFileName(fileName))
            IO.File.WriteAllBytes(file, If(data, {}))
            Global.EnsinoBasico.MyMsg.W("O ficheiro foi gravado em:" & vbCrLf & file)
        End Sub

    End Class

End Namespace
