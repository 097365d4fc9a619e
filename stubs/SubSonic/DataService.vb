' Stand-in for SubSonic 2's DataService: finds a provider's connection string in the configuration and runs
' every query (the builder's and the SQL helper's) on PostgreSQL through Npgsql, after rewriting the few
' SQL Server constructs the given SQL uses.
Imports System.Configuration
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Npgsql
Imports NpgsqlTypes

Namespace SubSonic
    Public Class DataService

        ''' <summary>
        ''' The connection string named like the provider, else the configuration's Npgsql connection string.
        ''' </summary>
        Public Shared Function GetConnectionString(providerName As String) As String
            Dim cs = ConfigurationManager.ConnectionStrings(providerName)
            If cs Is Nothing Then cs = ConfigurationManager.ConnectionStrings.Cast(Of ConnectionStringSettings)().FirstOrDefault(Function(c) c.ProviderName = "Npgsql")
            If cs Is Nothing Then Throw New ConfigurationErrorsException("No Npgsql connection string in the configuration for provider " & providerName)
            Return cs.ConnectionString
        End Function

        ''' <summary>
        ''' Values go as untyped text, so PostgreSQL types them from where they stand, as SQL Server converts
        ''' between integers and text.
        ''' </summary>
        Public Shared Function GetDataTable(connectionString As String, sql As String, ParamArray parameters As NpgsqlParameter()) As DataTable
            Dim dt As New DataTable
            Using cn As New NpgsqlConnection(connectionString), cmd As New NpgsqlCommand(Translate(sql), cn)
                For Each p In parameters
                    cmd.Parameters.Add(New NpgsqlParameter(p.ParameterName, NpgsqlDbType.Unknown) With {.Value = AsText(p.Value)})
                Next
                cn.Open()
                Using da As New NpgsqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        Private Shared Function AsText(value As Object) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
            If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
            If TypeOf value Is IFormattable Then Return CType(value, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
            Return value.ToString()
        End Function

        ''' <summary>
        ''' CONVERT(type, x[, 120]) becomes CAST or to_char; "x COLLATE …_CI_AI like" an accent- and
        ''' case-insensitive match; "collate database_default" is dropped.
        ''' </summary>
        Private Shared Function Translate(sql As String) As String
            sql = Regex.Replace(sql, "\s+collate\s+database_default\b", "", RegexOptions.IgnoreCase)
            Dim m = Regex.Match(sql, "\bCONVERT\s*\(", RegexOptions.IgnoreCase)
            While m.Success
                Dim close = MatchingParen(sql, m.Index + m.Length - 1)
                Dim args = SplitArgs(sql.Substring(m.Index + m.Length, close - m.Index - m.Length))
                Dim expr = Translate(args(1))
                Dim rendered = If(args.Count > 2 AndAlso args(2).Trim() = "120",
                                  "to_char(" & expr & ", 'YYYY-MM-DD HH24:MI:SS')",
                                  "CAST(" & expr & " AS " & args(0).Trim() & ")")
                sql = sql.Substring(0, m.Index) & rendered & sql.Substring(close + 1)
                m = Regex.Match(sql, "\bCONVERT\s*\(", RegexOptions.IgnoreCase)
            End While
            m = Regex.Match(sql, "\s+COLLATE\s+\w+_CI_AI\s+like\b", RegexOptions.IgnoreCase)
            While m.Success
                Dim start = OperandStart(sql, m.Index)
                sql = sql.Substring(0, start) & "unaccent(" & sql.Substring(start, m.Index - start) & ") ILIKE" & sql.Substring(m.Index + m.Length)
                m = Regex.Match(sql, "\s+COLLATE\s+\w+_CI_AI\s+like\b", RegexOptions.IgnoreCase)
            End While
            Return sql
        End Function

        Private Shared Function MatchingParen(s As String, open As Integer) As Integer
            Dim depth = 0
            For i = open To s.Length - 1
                If s(i) = "("c Then depth += 1
                If s(i) = ")"c Then depth -= 1
                If depth = 0 Then Return i
            Next
            Throw New ArgumentException("Unbalanced parentheses: " & s)
        End Function

        Private Shared Function SplitArgs(s As String) As List(Of String)
            Dim result As New List(Of String)
            Dim depth = 0, last = 0
            For i = 0 To s.Length - 1
                If s(i) = "("c Then depth += 1
                If s(i) = ")"c Then depth -= 1
                If s(i) = ","c AndAlso depth = 0 Then
                    result.Add(s.Substring(last, i - last))
                    last = i + 1
                End If
            Next
            result.Add(s.Substring(last))
            Return result
        End Function

        ''' <summary>Start of the operand that ends at the given position: a name, or a call with its arguments.</summary>
        Private Shared Function OperandStart(s As String, [end] As Integer) As Integer
            Dim i = [end] - 1
            If s(i) = ")"c Then
                Dim depth = 0
                Do
                    If s(i) = ")"c Then depth += 1
                    If s(i) = "("c Then depth -= 1
                    i -= 1
                Loop Until depth = 0
            End If
            While i >= 0 AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c OrElse s(i) = "."c)
                i -= 1
            End While
            Return i + 1
        End Function
    End Class
End Namespace
