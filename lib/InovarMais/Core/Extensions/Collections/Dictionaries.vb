Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions.Collections
    Public Module Dictionaries

        ''' <summary>
        ''' The value for key, or Nothing (the type's default) when absent.
        ''' </summary>
        <Extension>
        Public Function [Try](Of K, V)(d As Dictionary(Of K, V), key As K) As V
            Return d.Try(key, Nothing)
        End Function

        ''' <summary>
        ''' The value for key, or ifCant when absent.
        ''' </summary>
        <Extension>
        Public Function [Try](Of K, V)(d As Dictionary(Of K, V), key As K, ifCant As V) As V
            Dim value As V
            If d IsNot Nothing AndAlso key IsNot Nothing AndAlso d.TryGetValue(key, value) Then Return value
            Return ifCant
        End Function

    End Module
End Namespace
