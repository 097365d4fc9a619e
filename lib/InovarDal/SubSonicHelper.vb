Imports Npgsql

Namespace InovarDal.SubSonicHelper.ConnString
    ''' <summary>
    ''' Connection strings of the table classes' providers, from the configuration. The vocational database
    ''' (Profissional) is schema profissional of the same database, searched before dbo.
    ''' </summary>
    Public Class SubsonicProviderHelpers
        ''' <summary>
        ''' Each value is computed once, when the class is first used, so later configuration
        ''' changes are not seen. All ten properties go through ForProvider.
        ''' </summary>
        Public Shared ReadOnly Property Sase As String = ForProvider("Sase")
        Public Shared ReadOnly Property Efa As String = ForProvider("Efa")
        Public Shared ReadOnly Property FModulares As String = ForProvider("FModulares")
        Public Shared ReadOnly Property Ident As String = ForProvider("Ident")
        Public Shared ReadOnly Property Imagens As String = ForProvider("Imagens")
        Public Shared ReadOnly Property Misi As String = ForProvider("Misi")
        Public Shared ReadOnly Property Pessoal As String = ForProvider("Pessoal")
        Public Shared ReadOnly Property Profissional As String = ForProvider("Profissional")
        Public Shared ReadOnly Property Recorrente As String = ForProvider("Recorrente")
        Public Shared ReadOnly Property Basico As String = ForProvider("Basico")

        Public Shared Function ForProvider(provider As String) As String
            Dim cs = SubSonic.DataService.GetConnectionString(provider)
            ' Only the Profissional key, matched ignoring case, is altered. Every other provider
            ' gets its configured string unchanged.
            If Not String.Equals(provider, "Profissional", StringComparison.OrdinalIgnoreCase) Then Return cs
            ' The builder parses the configured string and regenerates it with SearchPath set.
            ' Unqualified table names then resolve in profissional, then dbo, then public. Key
            ' order and spelling in the result may differ from the configuration.
            Return New NpgsqlConnectionStringBuilder(cs) With {.SearchPath = "profissional,dbo,public"}.ToString()
        End Function
    End Class
End Namespace
