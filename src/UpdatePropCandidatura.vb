''' <summary>
''' Pairs an IdCandidatura integer with a Propvalue string, nothing more.
''' </summary>
Public Class UpdatePropCandidatura
 Property IdCandidatura As Integer
 Property Propvalue As String
End Class
