' The kind of file a download carries (also appended, as its number, to the central server's download address).
Namespace InovarMais.Core.Shared

    Public Enum DownloadContentType
        Pdf = 0
        Excel = 1
        Zip = 2
    End Enum

End Namespace
