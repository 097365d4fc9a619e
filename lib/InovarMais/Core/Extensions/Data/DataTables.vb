Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions.Data
    Public Module DataTables

        ''' <summary>
        ''' The distinct non-null values of an integer column.
        ''' </summary>
        <Extension>
        Public Function Distinct(dt As DataTable, column As String) As List(Of Integer)
            Return DataRows.DistinctOf(dt.Rows.Cast(Of DataRow)(), column)
        End Function

        ''' <summary>
        ''' The first cell converted to T; ifCant when there is no row or the cell is null.
        ''' </summary>
        Public Function FirstCell(Of T)(dt As DataTable, ifCant As T) As T
            If dt Is Nothing OrElse dt.Rows.Count = 0 OrElse dt.Columns.Count = 0 Then Return ifCant
            Return DataRows.ConvertCell(dt.Rows(0)(0), ifCant)
        End Function

        Public Function ColumnNames(dt As DataTable) As IEnumerable(Of String)
            Return dt.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToList()
        End Function

    End Module
End Namespace
