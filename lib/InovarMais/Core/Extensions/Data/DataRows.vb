Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions.Data
    Public Module DataRows

        ''' <summary>
        ''' The cell converted to T; ifCant when the column is absent or the cell is null. A value
        ''' that does not convert throws.
        ''' </summary>
        <Extension>
        Public Function [Try](Of T)(row As DataRow, column As String, ifCant As T) As T
            If Not row.Table.Columns.Contains(column) Then Return ifCant
            Return ConvertCell(row(column), ifCant)
        End Function

        ''' <summary>
        ''' The cell as text; "" (never Nothing) when the column is absent or the cell is null.
        ''' </summary>
        <Extension>
        Public Function [Try](row As DataRow, column As String) As String
            Return row.Try(Of String)(column, "")
        End Function

        ''' <summary>
        ''' The distinct non-null values of an integer column.
        ''' </summary>
        <Extension>
        Public Function Distinct(rows As DataRow(), column As String) As List(Of Integer)
            Return DistinctOf(rows, column)
        End Function

        Friend Function DistinctOf(rows As IEnumerable(Of DataRow), column As String) As List(Of Integer)
            Return rows.Select(Function(r) r(column)).Where(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v)).
                Select(Function(v) Convert.ToInt32(v, CultureInfo.CurrentCulture)).Distinct().ToList()
        End Function

        Friend Function ConvertCell(Of T)(value As Object, ifCant As T) As T
            If value Is Nothing OrElse IsDBNull(value) Then Return ifCant
            If TypeOf value Is T Then Return DirectCast(value, T)
            Dim target As Type = If(Nullable.GetUnderlyingType(GetType(T)), GetType(T))
            Return DirectCast(Convert.ChangeType(value, target, CultureInfo.CurrentCulture), T)
        End Function

    End Module
End Namespace
