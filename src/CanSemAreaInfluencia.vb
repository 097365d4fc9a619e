''' <summary>
''' Has only a two-argument constructor, so both values must be supplied at creation.
''' </summary>
Public Class CanSemAreaInfluencia
    Public Sub New(varCodAno As Integer, varTotalAlunos As Integer)
        codAno = varCodAno
        TotalAlunos = varTotalAlunos
    End Sub

    Public Property codAno As Integer
    Public Property TotalAlunos As Integer


End Class
