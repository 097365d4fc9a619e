' Data holder pairing a school with its grouping and influence area; the four-argument constructor
' leaves ordem at 0.
Namespace DALDTOs
Public Class DTOEscolasAreaInfluencias
    Public Property CodAgrupamento As Integer
    Public Property CodEscola As Integer
    Public Property Escola As String
    Public Property AreaInfluencia As String
    Public Property ordem As Integer

    Public ReadOnly Property AreaDaEscola As String
        Get
            ' Joins with one space, e.g. area "A" and school "B" give "A B"; a Nothing part
            ' becomes empty, leaving a stray space.
            Return AreaInfluencia & " " & Escola
        End Get
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal varCodAgrupamento As Integer, varCodEscola As Integer, varEscola As String, varAreaInfluencia As String)

        CodAgrupamento = varCodAgrupamento
        CodEscola = varCodEscola
        Escola = varEscola
        AreaInfluencia = varAreaInfluencia

    End Sub

End Class

End Namespace
