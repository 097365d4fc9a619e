''' <summary>
''' Keeps the current session's school, municipality, school year, grouping, Inovar flag and user
''' name in shared properties.
''' </summary>
Public Class SessionHelper

    Public Shared Property IdEscola As Int32
    Public Shared Property CodigoMunicipio As Int32
    Public Shared Property AnoLetivo As Int32
    Public Shared Property CodigoAgrupamento As Integer
    Public Shared Property Inovar As Boolean
    Public Shared Property Username As String
End Class
