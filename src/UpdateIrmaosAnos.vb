''' <summary>
''' Plain data carrier: candidacy Id, Irmaos and Anos text, lProcessos integer list.
''' </summary>
Public Class UpdateIrmaosAnos
    Public Property IdCandidatura As Integer
    Public Property Irmaos As String
    Public Property Anos As String
    Public Property lProcessos As List(Of Integer)
End Class
