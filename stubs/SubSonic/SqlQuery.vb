' Stand-in for SubSonic 2's query builder (DB.Select(...).From(...).InnerJoin(...).Where(...)): renders
' PostgreSQL and runs it through DataService.
Imports System.Reflection
Imports Npgsql

Namespace SubSonic
    ''' <summary>
    ''' This stub builds only a SELECT with inner joins and a WHERE of ANDed constraints; SubSonic's
    ''' SqlQuery also offers Or, OrderAsc, Top and outer joins, which do not exist here.
    ''' </summary>
    Public Class SqlQuery
        Private ReadOnly _columns As String()
        Private _from As TableSchema.Table
        Private ReadOnly _joins As New List(Of TableSchema.TableColumn())
        Private ReadOnly _constraints As New List(Of Constraint)
        Private ReadOnly _parameters As New List(Of NpgsqlParameter)

        ''' <summary>No columns: every column of the FROM table.</summary>
        Public Sub New(ParamArray columns As String())
            _columns = columns
        End Sub

        Public Function From(table As TableSchema.Table) As SqlQuery
            _from = table
            Return Me
        End Function

        ''' <summary>Joins the table of fromColumn on toColumn = fromColumn.</summary>
        Public Function InnerJoin(fromColumn As TableSchema.TableColumn, toColumn As TableSchema.TableColumn) As SqlQuery
            _joins.Add({fromColumn, toColumn})
            Return Me
        End Function

        Public Function Where(columnName As String) As Constraint
            Dim c As New Constraint(Me, columnName)
            _constraints.Add(c)
            Return c
        End Function

        Public Function [And](columnName As String) As Constraint
            Return Where(columnName)
        End Function

        ''' <summary>A column of the FROM or a joined table, qualified; anything else (aliases, expressions) as given.</summary>
        Private Function Qualify(name As String) As String
            For Each t In {_from}.Concat(_joins.Select(Function(j) j(0).Table))
                Dim c = t.GetColumn(name)
                If c IsNot Nothing Then Return c.QualifiedName
            Next
            Return name
        End Function

        Friend Function AddParameter(value As Object) As String
            Dim name = "p" & _parameters.Count
            _parameters.Add(New NpgsqlParameter(name, value))
            Return "@" & name
        End Function

        ''' <summary>Ends with a line break, so callers may append a clause.</summary>
        Public Function BuildSqlStatement() As String
            Dim cols = If(_columns.Length = 0, _from.Columns.Select(Function(c) c.QualifiedName), _columns.Select(AddressOf Qualify))
            Dim sql As New Text.StringBuilder("SELECT " & String.Join(", ", cols) & vbCrLf & " FROM " & _from.QualifiedName & vbCrLf)
            For Each j In _joins
                sql.Append(" INNER JOIN " & j(0).Table.QualifiedName & " ON " & j(1).QualifiedName & " = " & j(0).QualifiedName & vbCrLf)
            Next
            If _constraints.Count > 0 Then
                _parameters.Clear()
                sql.Append(" WHERE " & String.Join(" AND ", _constraints.Select(Function(c) Qualify(c.ColumnName) & " " & c.Render())) & vbCrLf)
            End If
            Return sql.ToString()
        End Function

        Public Function ExecuteDataSet() As DataSet
            Dim ds As New DataSet
            ds.Tables.Add(Execute())
            Return ds
        End Function

        Private Function Execute() As DataTable
            Dim sql = BuildSqlStatement()
            Return DataService.GetDataTable(DataService.GetConnectionString(_from.Provider), sql, _parameters.ToArray())
        End Function

        Public Function ExecuteAsCollection(Of TList As {IAbstractList, New})() As TList
            Dim list As New TList
            list.LoadRows(Execute())
            Return list
        End Function

        ''' <summary>The first row, or Nothing.</summary>
        Public Function ExecuteSingle(Of T As {IRecordBase, New})() As T
            Dim dt = Execute()
            If dt.Rows.Count = 0 Then Return Nothing
            Dim item As New T
            item.Load(dt.Rows(0))
            Return item
        End Function

        ''' <summary>Fills T's writable properties from the columns of the same name, ignoring case.</summary>
        Public Function ExecuteTypedList(Of T As New)() As List(Of T)
            Dim result As New List(Of T)
            Dim dt = Execute()
            For Each row As DataRow In dt.Rows
                Dim item As New T
                For Each col As DataColumn In dt.Columns
                    Dim p = GetType(T).GetProperty(col.ColumnName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                    If p Is Nothing OrElse Not p.CanWrite OrElse IsDBNull(row(col)) Then Continue For
                    Dim type = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                    p.SetValue(item, Convert.ChangeType(row(col), type))
                Next
                result.Add(item)
            Next
            Return result
        End Function
    End Class

    Public Class Constraint
        Private ReadOnly _query As SqlQuery
        Private _render As Func(Of String)
        Friend ReadOnly Property ColumnName As String

        Friend Sub New(query As SqlQuery, columnName As String)
            _query = query
            Me.ColumnName = columnName
        End Sub

        Friend Function Render() As String
            Return _render()
        End Function

        Public Function IsEqualTo(value As Object) As SqlQuery
            _render = Function() "= " & _query.AddParameter(value)
            Return _query
        End Function

        Friend Function IsNotEqualTo(value As Object) As SqlQuery
            _render = Function() "<> " & _query.AddParameter(value)
            Return _query
        End Function

        Public Function IsNull() As SqlQuery
            _render = Function() "IS NULL"
            Return _query
        End Function

        ''' <summary>The values, or the items of one list given alone.</summary>
        Public Function [In](ParamArray values As Object()) As SqlQuery
            Dim items As IEnumerable(Of Object) = values
            If values.Length = 1 AndAlso TypeOf values(0) Is IEnumerable AndAlso TypeOf values(0) IsNot String Then items = CType(values(0), IEnumerable).Cast(Of Object)().ToList()
            _render = Function() InList(items, AddressOf _query.AddParameter)
            Return _query
        End Function

        ''' <summary>An empty list matches nothing.</summary>
        Friend Shared Function InList(items As IEnumerable(Of Object), addParameter As Func(Of Object, String)) As String
            If Not items.Any() Then Return "IN (NULL)"
            Return "IN (" & String.Join(",", items.Select(addParameter)) & ")"
        End Function
    End Class
End Namespace
