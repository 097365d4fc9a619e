Imports F23.StringSimilarity

Namespace InovarMais.Core
    Public NotInheritable Class TextSimilarity

        ''' <summary>
        ''' Despite the name, a similarity from 0 to 1 built on the Levenshtein distance:
        ''' 1 - distance / length of the longer text. Equal texts (two empty ones too) give 1.
        ''' </summary>
        Public Shared Function LevenshteinDistance(a As String, b As String) As Double
            Return New NormalizedLevenshtein().Similarity(a, b)
        End Function

    End Class
End Namespace
