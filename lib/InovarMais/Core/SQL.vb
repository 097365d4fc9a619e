Imports InovarDal.SubSonicHelper.ConnString
Imports Npgsql

Namespace InovarMais.Core
    ''' <summary>
    ''' Runs SQL text on one of the school's databases and answers a DataTable. Values go as parameters
    ''' (SQL.Parameter, written @name in the text).
    ''' </summary>
    Public Class SQL

        ''' <summary>Databases named by the pupil search.</summary>
        Public Enum BdItem
            Alunos
            EmbProfissional
            Profissional
        End Enum

        ''' <summary>Databases named by the curricular and level queries.</summary>
        Public Enum Base
            InovarSisoDal
            Alunos_Aveiro
        End Enum

        Private Shared ReadOnly ConnectionStrings As New Dictionary(Of [Shared].BdItem, String)

        Public Shared Sub SetConnectionString(db As [Shared].BdItem, connectionString As String)
            ConnectionStrings(db) = connectionString
        End Sub

        Private Shared Function ConnectionString(db As [Shared].BdItem) As String
            If ConnectionStrings.ContainsKey(db) Then Return ConnectionStrings(db)
            Return SubsonicProviderHelpers.ForProvider(db.ToString())
        End Function

        Public Shared Function Q(db As [Shared].BdItem, sql As String, ParamArray parameters As NpgsqlParameter()) As DataTable
            Return SubSonic.DataService.GetDataTable(ConnectionString(db), sql, parameters)
        End Function

        Public Shared Function Q(db As BdItem, sql As String, ParamArray parameters As NpgsqlParameter()) As DataTable
            Return SubSonic.DataService.GetDataTable(SubsonicProviderHelpers.ForProvider(db.ToString()), sql, parameters)
        End Function

        Public Shared Function Q(db As Base, sql As String, ParamArray parameters As NpgsqlParameter()) As DataTable
            Return SubSonic.DataService.GetDataTable(SubsonicProviderHelpers.ForProvider(db.ToString()), sql, parameters)
        End Function

        ''' <summary>The database's name, for names written database.dbo.table.</summary>
        Public Shared Function GetBdName(db As [Shared].BdItem) As String
            Return New NpgsqlConnectionStringBuilder(ConnectionString(db)).Database
        End Function

        Public Shared Function GetBdName(db As BdItem) As String
            Return New NpgsqlConnectionStringBuilder(SubsonicProviderHelpers.ForProvider(db.ToString())).Database
        End Function

        ''' <summary>A value for @name in the SQL text (name without the @).</summary>
        Public Shared Function Parameter(name As String, value As Object) As NpgsqlParameter
            Return New NpgsqlParameter(name, value)
        End Function
    End Class
End Namespace
