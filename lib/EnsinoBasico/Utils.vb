Imports System.Globalization

Namespace EnsinoBasico

    Public NotInheritable Class Utils

        ''' <summary>
        ''' Lenient conversion: Nothing, DBNull and text that is not a number give 0; "12", 12 and
        ''' "12.0" give 12.
        ''' </summary>
        Public Shared Function CInteger(value As Object) As Integer
            If value Is Nothing OrElse IsDBNull(value) Then Return 0
            Dim texto = value.ToString().Trim()
            Dim i As Integer
            If Integer.TryParse(texto, i) Then Return i
            Dim d As Double
            If Double.TryParse(texto, NumberStyles.Float, CultureInfo.InvariantCulture, d) AndAlso Math.Abs(d) <= Integer.MaxValue Then Return CInt(Math.Truncate(d))
            Return 0
        End Function

    End Class

End Namespace
