Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions
    Public Module Dates

        ''' <summary>
        ''' Day and month always with two digits, e.g. "05/02/2024".
        ''' </summary>
        <Extension>
        Public Function To_ddmmyyyy_ZeroPadded(d As Date) As String
            Return d.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
        End Function

        Public Function To_ddmmyyyyhhmmss(d As Date) As String
            Return d.ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' False for an unset Date (Nothing, Date.MinValue).
        ''' </summary>
        Public Function IsDate(d As Date) As Boolean
            Return d <> Date.MinValue
        End Function

        ''' <summary>
        ''' The first date on or after d that falls on day.
        ''' </summary>
        Public Function GetNext(d As Date, day As DayOfWeek) As Date
            Return d.AddDays((day - d.DayOfWeek + 7) Mod 7)
        End Function

        ''' <summary>
        ''' Date only, culture-independent: "2024-02-05".
        ''' </summary>
        <Extension>
        Public Function ToSqlDate(d As Date) As String
            Return d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Function

    End Module
End Namespace
