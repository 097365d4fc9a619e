Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared

Namespace InovarServices

    Public Class NomeAnoEscolarService

        ''' <summary>
        ''' The year's short name put before a class name (e.g. "5.º"); "" for an unknown year.
        ''' </summary>
        Public Shared Function GetNomeAnoAbreviadoTurma(idNomeAnoEscolar As Integer) As String
            Dim dt = SQL.Q(BdItem.Ident, "select NomeAbreviadoParaTurma from D_NomeAnoEscolar where Pk_NomeAnoEscolar = @id",
                           SQL.Parameter("id", idNomeAnoEscolar))
            Return If(dt.Rows.Count > 0, dt.Rows(0).Try("NomeAbreviadoParaTurma"), "")
        End Function

    End Class

End Namespace
