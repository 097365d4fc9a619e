Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace InovarMais.Core.Extensions
    Public Module StringExt

        ''' <summary>
        ''' Removes diacritics and keeps case: "José Conceição" gives "Jose Conceicao".
        ''' </summary>
        <Extension>
        Public Function StripAccents(s As String) As String
            If s Is Nothing Then Return Nothing
            Dim sb As New StringBuilder(s.Length)
            For Each c As Char In s.Normalize(NormalizationForm.FormD)
                If CharUnicodeInfo.GetUnicodeCategory(c) <> UnicodeCategory.NonSpacingMark Then sb.Append(c)
            Next
            Return sb.ToString().Normalize(NormalizationForm.FormC)
        End Function

        ''' <summary>
        ''' Makes the text safe inside a single-quoted SQL literal.
        ''' </summary>
        <Extension>
        Public Function EscapeToSql(s As String) As String
            If s Is Nothing Then Return Nothing
            Return s.Replace("'", "''")
        End Function

    End Module
End Namespace
