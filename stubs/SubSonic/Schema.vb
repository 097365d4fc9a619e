' Stand-in for SubSonic 2 (the data-access library of the generated table classes): table and column
' schemas, rendered as PostgreSQL names (schema.table.column, unquoted).

Namespace SubSonic
    ''' <summary>
    ''' SubSonic's Comparison also has members such as NotIn, Like and GreaterThan; only these two
    ''' exist in this stub.
    ''' </summary>
    Public Enum Comparison
        NotEquals
        [In]
    End Enum

    Public Class TableSchema

        Public Class Table
            Public ReadOnly Property Name As String
            Public ReadOnly Property SchemaName As String = "dbo"
            ''' <summary>Provider name, looked up by DataService.GetConnectionString.</summary>
            Public ReadOnly Property Provider As String
            ''' <summary>The first column is the primary key.</summary>
            Public ReadOnly Property Columns As New List(Of TableColumn)

            Public Sub New(name As String, provider As String, ParamArray columnNames As String())
                Me.Name = name
                Me.Provider = provider
                For Each c In columnNames
                    Columns.Add(New TableColumn(Me, c))
                Next
            End Sub

            Public ReadOnly Property QualifiedName As String
                Get
                    Return SchemaName & "." & Name
                End Get
            End Property

            Public ReadOnly Property PrimaryKey As TableColumn
                Get
                    Return Columns(0)
                End Get
            End Property

            Public Function GetColumn(columnName As String) As TableColumn
                Return Columns.Find(Function(c) String.Equals(c.ColumnName, columnName, StringComparison.OrdinalIgnoreCase))
            End Function
        End Class

        Public Class TableColumn
            Public ReadOnly Property Table As Table
            Public ReadOnly Property ColumnName As String

            Public Sub New(table As Table, columnName As String)
                Me.Table = table
                Me.ColumnName = columnName
            End Sub

            Public ReadOnly Property QualifiedName As String
                Get
                    Return Table.QualifiedName & "." & ColumnName
                End Get
            End Property
        End Class
    End Class
End Namespace
