Imports System.Configuration

Namespace InovarMais.Core
    Public NotInheritable Class Vars
        Public NotInheritable Class Config

            ''' <summary>
            ''' The users' database connection: the App.config connection string "Inovar".
            ''' </summary>
            Public Shared ReadOnly Property UtilizadoresCnnStr As String
                Get
                    Return ConfigurationManager.ConnectionStrings("Inovar").ConnectionString
                End Get
            End Property

        End Class
    End Class
End Namespace
