Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions
    Public Module DataTableExt

        ''' <summary>
        ''' Values fill the new row's columns in order; the added row is returned.
        ''' </summary>
        <Extension>
        Public Function AddRow(dt As DataTable, ParamArray values As Object()) As DataRow
            Return dt.Rows.Add(values)
        End Function

    End Module
End Namespace
