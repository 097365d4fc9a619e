''' <summary>
''' Holds one listed publication: its year id, display name and download path.
''' </summary>
Public Class PublicacaoColocados
    Public Property IdAno As Integer
    Public Property NomeAno As String
    Public Property URLDownloadFicheiro As String
End Class
