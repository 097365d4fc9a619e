' Stand-in for SubSonic 2's records and collections (RecordBase, ActiveRecord, ActiveList): a record keeps
' its column values by name, loads itself by key or by a column's value, and stays IsNew when no row is found.
Imports System.IO
Imports System.Xml.Serialization

Namespace SubSonic
    Public Interface IRecordBase
        Sub Load(row As DataRow)
    End Interface

    Public Interface IAbstractList
        Sub LoadRows(table As DataTable)
    End Interface

    Public MustInherit Class RecordBase(Of T As {RecordBase(Of T), New})
        Implements IRecordBase

        ''' <summary>The shared Schema of the generated class.</summary>
        Friend Shared ReadOnly Property BaseSchema As TableSchema.Table = CType(GetType(T).GetProperty("Schema").GetValue(Nothing), TableSchema.Table)
        Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        <XmlIgnore>
        Public Property IsNew As Boolean = True

        Protected Function GetColumnValue(Of TValue)(columnName As String) As TValue
            Dim v As Object = Nothing
            If Not _values.TryGetValue(columnName, v) OrElse v Is Nothing OrElse IsDBNull(v) Then Return Nothing
            Return CType(Convert.ChangeType(v, If(Nullable.GetUnderlyingType(GetType(TValue)), GetType(TValue))), TValue)
        End Function

        Protected Function HasValue(columnName As String) As Boolean
            Return GetColumnValue(Of Object)(columnName) IsNot Nothing
        End Function

        Protected Sub SetColumnValue(columnName As String, value As Object)
            _values(columnName) = value
        End Sub

        ''' <summary>Reads the row's columns; columns the row lacks stay unset.</summary>
        Public Sub Load(row As DataRow) Implements IRecordBase.Load
            For Each c As DataColumn In row.Table.Columns
                _values(c.ColumnName) = row(c)
            Next
            IsNew = False
        End Sub

        Public Function NewFromXML(xml As String) As Object
            Using reader As New StringReader(xml)
                Return New XmlSerializer(GetType(T)).Deserialize(reader)
            End Using
        End Function
    End Class

    ''' <summary>
    ''' Unlike SubSonic's ActiveRecord, this one only loads rows: it has no Save or Delete, and
    ''' IsNew only tells whether a row was found.
    ''' </summary>
    Public MustInherit Class ActiveRecord(Of T As {ActiveRecord(Of T), New})
        Inherits RecordBase(Of T)

        Protected Sub New()
        End Sub

        ''' <summary>Loads the row whose primary key is the key.</summary>
        Protected Sub New(key As Object)
            LoadByParam(BaseSchema.PrimaryKey.ColumnName, key)
        End Sub

        ''' <summary>Loads the first row where the column holds the value.</summary>
        Protected Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Private Sub LoadByParam(columnName As String, columnValue As Object)
            Dim dt = New SqlQuery().From(BaseSchema).Where(columnName).IsEqualTo(columnValue).ExecuteDataSet().Tables(0)
            If dt.Rows.Count > 0 Then Load(dt.Rows(0))
        End Sub
    End Class

    Public MustInherit Class ActiveList(Of T As {ActiveRecord(Of T), New}, TList As {ActiveList(Of T, TList), New})
        Inherits List(Of T)
        Implements IAbstractList

        Private ReadOnly _filters As New List(Of Action(Of SqlQuery))

        ''' <summary>Column = value (IS NULL for Nothing).</summary>
        Public Function Where(columnName As String, value As Object) As TList
            _filters.Add(Sub(q)
                             If value Is Nothing Then q.Where(columnName).IsNull() Else q.Where(columnName).IsEqualTo(value)
                         End Sub)
            Return CType(Me, TList)
        End Function

        Public Function Where(columnName As String, comparison As Comparison, value As Object) As TList
            If comparison = Comparison.In Then
                _filters.Add(Sub(q) q.Where(columnName).In(New Object() {value}))
            Else
                _filters.Add(Sub(q) q.Where(columnName).IsNotEqualTo(value))
            End If
            Return CType(Me, TList)
        End Function

        Public Function Load() As TList
            Dim q = New SqlQuery().From(RecordBase(Of T).BaseSchema)
            _filters.ForEach(Sub(f) f(q))
            LoadRows(q.ExecuteDataSet().Tables(0))
            Return CType(Me, TList)
        End Function

        Public Sub LoadRows(table As DataTable) Implements IAbstractList.LoadRows
            For Each row As DataRow In table.Rows
                Dim item As New T
                item.Load(row)
                Add(item)
            Next
        End Sub

        Public Function GetList() As List(Of T)
            Return New List(Of T)(Me)
        End Function
    End Class
End Namespace
