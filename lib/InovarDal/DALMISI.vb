Imports SubSonic

' Table classes of the DALMISI provider. MISI: groups, public and private schools, municipalities.
' Columns holds the column names, Schema the table, XColumn a column for joins.
Namespace InovarDal.DALMISI

    ''' <summary>
    ''' Entry point for the MISI provider's queries. It mirrors DALIDENT.DB, so an unqualified DB
    ''' inside this namespace refers to this class.
    ''' </summary>
    Public Class DB
        ''' <summary>
        ''' Key given to every Schema in this namespace. SubsonicProviderHelpers.Misi uses the same
        ''' string to fetch its connection string.
        ''' </summary>
        Friend Const Provider As String = "Misi"

        ''' <summary>
        ''' Builds a query over the listed column names. With no arguments the ParamArray is an
        ''' empty array, not Nothing.
        ''' </summary>
        Public Shared Function [Select](ParamArray columns As String()) As SqlQuery
            Return New SqlQuery(columns)
        End Function
    End Class

    ''' <summary>
    ''' Active record over table Agrupamentos_MISI. Each property goes through GetColumnValue or
    ''' SetColumnValue with the matching Columns constant.
    ''' </summary>
    Public Class Agrupamentos_Misi
        Inherits ActiveRecord(Of Agrupamentos_Misi)

        ''' <summary>
        ''' Schema is built from these constants, so a value changed here changes both the table
        ''' description and the property that reads it.
        ''' </summary>
        Public Class Columns
            Public Const Pk_AgrupamentoMISI As String = "Pk_AgrupamentoMISI"
            Public Const Cod_Agrupamento As String = "Cod_Agrupamento"
            Public Const Nome_Agrupamento As String = "Nome_Agrupamento"
            Public Const Concelho As String = "Concelho"
        End Class

        ''' <summary>
        ''' Shared for the class and built once: the table name, the provider key, then the columns
        ''' in Columns order.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("Agrupamentos_MISI", DB.Provider, Columns.Pk_AgrupamentoMISI, Columns.Cod_Agrupamento, Columns.Nome_Agrupamento, Columns.Concelho)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Passes a column name and a value to the base constructor. The name should be a Columns
        ''' constant, e.g. New(Agrupamentos_Misi.Columns.Cod_Agrupamento, 1234).
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            MyBase.New(columnName, columnValue)
        End Sub

        Public Property Pk_AgrupamentoMISI As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_AgrupamentoMISI)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_AgrupamentoMISI, value)
            End Set
        End Property

        ''' <summary>
        ''' Cod_Agrupamento is an Integer, separate from the Integer key Pk_AgrupamentoMISI. Neither
        ''' can return Nothing.
        ''' </summary>
        Public Property Cod_Agrupamento As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Cod_Agrupamento)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Cod_Agrupamento, value)
            End Set
        End Property

        Public Property Nome_Agrupamento As String
            Get
                Return GetColumnValue(Of String)(Columns.Nome_Agrupamento)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Nome_Agrupamento, value)
            End Set
        End Property

        ''' <summary>
        ''' Concelho is stored as text. Concelhos_Misi has a String column with the same name.
        ''' </summary>
        Public Property Concelho As String
            Get
                Return GetColumnValue(Of String)(Columns.Concelho)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Concelho, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Typed list of Agrupamentos_Misi. All behaviour is inherited from ActiveList, with this class
    ''' as the second type argument.
    ''' </summary>
    Public Class Agrupamentos_MisiCollection
        Inherits ActiveList(Of Agrupamentos_Misi, Agrupamentos_MisiCollection)
    End Class

    ''' <summary>
    ''' Active record over table Escolas_MISI. It adds two read-only helpers on top of the column
    ''' properties.
    ''' </summary>
    Public Class Escolas_Misi
        Inherits ActiveRecord(Of Escolas_Misi)

        Public Class Columns
            Public Const Pk_EscolaMISI As String = "Pk_EscolaMISI"
            Public Const Cod_Escola As String = "Cod_Escola"
            ''' <summary>
            ''' Agrup_Id is an Integer, so it cannot show an empty column by itself. Use
            ''' Agrup_IdHasValue for that.
            ''' </summary>
            Public Const Agrup_Id As String = "Agrup_Id"
            Public Const Nome As String = "Nome"
            Public Const Freguesia As String = "Freguesia"
            Public Const Sede As String = "Sede"
        End Class

        ''' <summary>
        ''' Six columns in Columns order, following the table name and provider key.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("Escolas_MISI", DB.Provider, Columns.Pk_EscolaMISI, Columns.Cod_Escola, Columns.Agrup_Id, Columns.Nome, Columns.Freguesia, Columns.Sede)

        Public Sub New()
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            MyBase.New(columnName, columnValue)
        End Sub

        Public Property Pk_EscolaMISI As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_EscolaMISI)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EscolaMISI, value)
            End Set
        End Property

        Public Property Cod_Escola As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Cod_Escola)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Cod_Escola, value)
            End Set
        End Property

        Public Property Agrup_Id As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Agrup_Id)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Agrup_Id, value)
            End Set
        End Property

        Public Property Nome As String
            Get
                Return GetColumnValue(Of String)(Columns.Nome)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Nome, value)
            End Set
        End Property

        Public Property Freguesia As String
            Get
                Return GetColumnValue(Of String)(Columns.Freguesia)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Freguesia, value)
            End Set
        End Property

        Public Property Sede As String
            Get
                Return GetColumnValue(Of String)(Columns.Sede)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Sede, value)
            End Set
        End Property

        ''' <summary>
        ''' Asks the base class's HasValue about the Agrup_Id column. This gives callers a test that
        ''' the Integer property, which cannot be Nothing, does not offer.
        ''' </summary>
        Public ReadOnly Property Agrup_IdHasValue As Boolean
            Get
                Return HasValue(Columns.Agrup_Id)
            End Get
        End Property

        ' The school's code (Cod_Escola).
        Public ReadOnly Property Codigo As Integer
            Get
                ' Both names read the same column: after Cod_Escola = 1234, Codigo returns 1234.
                ' There is no setter, so writes must go through Cod_Escola.
                Return Cod_Escola
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Typed list of Escolas_Misi with no members of its own.
    ''' </summary>
    Public Class Escolas_MisiCollection
        Inherits ActiveList(Of Escolas_Misi, Escolas_MisiCollection)
    End Class

    ''' <summary>
    ''' Maps EscolasPrivado_MISI. Its Codigo property is a String, whereas Escolas_Misi.Codigo is an
    ''' Integer, so code handling both kinds of school must convert.
    ''' </summary>
    Public Class EscolasPrivado_Misi
        Inherits ActiveRecord(Of EscolasPrivado_Misi)

        Public Class Columns
            Public Const Codigo As String = "Codigo"
            Public Const Designacao As String = "Designacao"
        End Class

        ''' <summary>
        ''' Only two columns, and no Pk_ column is listed, unlike the other tables here.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("EscolasPrivado_MISI", DB.Provider, Columns.Codigo, Columns.Designacao)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Takes a column name and value for the base constructor, e.g.
        ''' New(EscolasPrivado_Misi.Columns.Codigo, "1234").
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            MyBase.New(columnName, columnValue)
        End Sub

        Public Property Codigo As String
            Get
                Return GetColumnValue(Of String)(Columns.Codigo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Codigo, value)
            End Set
        End Property

        Public Property Designacao As String
            Get
                Return GetColumnValue(Of String)(Columns.Designacao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Designacao, value)
            End Set
        End Property
    End Class

    Public Class EscolasPrivado_MisiCollection
        Inherits ActiveList(Of EscolasPrivado_Misi, EscolasPrivado_MisiCollection)
    End Class

    ''' <summary>
    ''' Maps Concelhos_MISI with three columns: two text columns and one Integer.
    ''' </summary>
    Public Class Concelhos_Misi
        Inherits ActiveRecord(Of Concelhos_Misi)

        Public Class Columns
            ''' <summary>
            ''' CodConc is held as a String, not a number.
            ''' </summary>
            Public Const CodConc As String = "CodConc"
            Public Const IDWinga As String = "IDWinga"
            Public Const Concelho As String = "Concelho"
        End Class

        Public Shared ReadOnly Property Schema As New TableSchema.Table("Concelhos_MISI", DB.Provider, Columns.CodConc, Columns.IDWinga, Columns.Concelho)

        Public Sub New()
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            MyBase.New(columnName, columnValue)
        End Sub

        Public Property CodConc As String
            Get
                Return GetColumnValue(Of String)(Columns.CodConc)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CodConc, value)
            End Set
        End Property

        ''' <summary>
        ''' IDWinga is the only Integer column in this class.
        ''' </summary>
        Public Property IDWinga As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.IDWinga)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.IDWinga, value)
            End Set
        End Property

        Public Property Concelho As String
            Get
                Return GetColumnValue(Of String)(Columns.Concelho)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Concelho, value)
            End Set
        End Property
    End Class
End Namespace
