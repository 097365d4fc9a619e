Imports InovarMais.Core

Namespace InovarServices

    Public Class SubSistema

        ''' <summary>
        ''' True when the vocational (Profissional) database holds classes. A database that cannot be read
        ''' answers False, unless lancarErro.
        ''' </summary>
        Public Shared Function TemProfissional(lancarErro As Boolean) As Boolean
            Try
                Return SQL.Q(SQL.BdItem.Profissional, "select 1 from M_Turma limit 1").Rows.Count > 0
            Catch When Not lancarErro
                Return False
            End Try
        End Function

    End Class

End Namespace
