Imports SubSonic

' Table classes of the DALIDENT provider. Ident: pupils, guardians, the group's schools, secondary qualifications, postcodes.
' Columns holds the column names, Schema the table, XColumn a column for joins.
Namespace InovarDal.DALIDENT

    ''' <summary>
    ''' Entry point for this provider's queries. DALMISI has its own DB class of the same shape, so
    ''' an unqualified DB inside this namespace refers to this one.
    ''' </summary>
    Public Class DB
        ''' <summary>
        ''' Every Schema in this namespace is given this key. SubsonicProviderHelpers.Ident passes
        ''' the same string when it looks up its connection string. Friend limits the constant to
        ''' the declaring assembly.
        ''' </summary>
        Friend Const Provider As String = "Ident"

        ''' <summary>
        ''' Builds a query over the listed column names. A call with no arguments still passes an
        ''' empty array, not Nothing.
        ''' </summary>
        Public Shared Function [Select](ParamArray columns As String()) As SqlQuery
            Return New SqlQuery(columns)
        End Function
    End Class

    ''' <summary>
    ''' Table-name constants for code that needs a plain name rather than a Schema. Only two of the
    ''' tables mapped below appear here, and each matches the name given to that class's Schema.
    ''' </summary>
    Public Class Tables
        Public Const IdentAluno As String = "I_IdentAluno"
        Public Const EscolasAgrupamento As String = "I_EscolasAgrupamento"
    End Class

    ''' <summary>
    ''' Active record over table I_IdentAluno. Each property reads and writes one column through
    ''' GetColumnValue and SetColumnValue, keyed by the matching Columns constant.
    ''' </summary>
    Public Class IdentAluno
        Inherits ActiveRecord(Of IdentAluno)

        ''' <summary>
        ''' Schema and the properties are built from these same constants, so changing a value here
        ''' changes the mapping and every property that uses it.
        ''' </summary>
        Public Class Columns
            Public Const Pk_IdentAluno As String = "Pk_IdentAluno"
            Public Const NumeroProcesso As String = "NumeroProcesso"
            Public Const Nome As String = "Nome"
            Public Const Residencia As String = "Residencia"
            Public Const Id_Codigo_Postal As String = "Id_Codigo_Postal"
            Public Const Nascimento As String = "Nascimento"
            Public Const Id_TipoDocIdent As String = "Id_TipoDocIdent"
            Public Const OutroDocIdent As String = "OutroDocIdent"
            Public Const NFiscal As String = "NFiscal"
        End Class

        ''' <summary>
        ''' Shared table description built once for the class, not per record: the table name, the
        ''' provider key, then the column names in the same order as Columns.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("I_IdentAluno", DB.Provider, Columns.Pk_IdentAluno, Columns.NumeroProcesso, Columns.Nome, Columns.Residencia, Columns.Id_Codigo_Postal, Columns.Nascimento, Columns.Id_TipoDocIdent, Columns.OutroDocIdent, Columns.NFiscal)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Passes a column name and a value to the base constructor. Use a Columns constant for the
        ''' name so it matches Schema, e.g. New(IdentAluno.Columns.NumeroProcesso, 1234).
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            MyBase.New(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' The getter returns Integer, which cannot be Nothing, so this property has no separate
        ''' state for an empty column; the same holds for the other Integer properties.
        ''' </summary>
        Public Property Pk_IdentAluno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_IdentAluno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_IdentAluno, value)
            End Set
        End Property

        Public Property NumeroProcesso As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroProcesso)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroProcesso, value)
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

        Public Property Residencia As String
            Get
                Return GetColumnValue(Of String)(Columns.Residencia)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Residencia, value)
            End Set
        End Property

        ''' <summary>
        ''' Holds an Integer id, not postcode text.
        ''' </summary>
        Public Property Id_Codigo_Postal As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_Codigo_Postal)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_Codigo_Postal, value)
            End Set
        End Property

        ''' <summary>
        ''' Typed as Date, not Date?, so it has no separate Nothing state. Dates.IsDate treats
        ''' Date.MinValue, the Date form of Nothing, as unset.
        ''' </summary>
        Public Property Nascimento As Date
            Get
                Return GetColumnValue(Of Date)(Columns.Nascimento)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.Nascimento, value)
            End Set
        End Property

        Public Property Id_TipoDocIdent As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_TipoDocIdent)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_TipoDocIdent, value)
            End Set
        End Property

        ''' <summary>
        ''' OutroDocIdent is free text kept apart from the integer Id_TipoDocIdent. Both columns can
        ''' be set on the same row.
        ''' </summary>
        Public Property OutroDocIdent As String
            Get
                Return GetColumnValue(Of String)(Columns.OutroDocIdent)
            End Get
            Set(value As String)
                SetColumnValue(Columns.OutroDocIdent, value)
            End Set
        End Property

        Public Property NFiscal As String
            Get
                Return GetColumnValue(Of String)(Columns.NFiscal)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NFiscal, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Maps D_EncarregadoEducacao, whose prefix differs from the I_ tables. It declares no typed
    ''' properties and no constructor, so only VB's implicit parameterless constructor exists, and
    ''' columns are reached by name through Columns. Its postcode column is called Fk_CodigoPostal,
    ''' not Id_Codigo_Postal as in IdentAluno.
    ''' </summary>
    Public Class EncarregadoEducacao
        Inherits ActiveRecord(Of EncarregadoEducacao)

        Public Class Columns
            Public Const Pk_EncarregadoEducacao As String = "Pk_EncarregadoEducacao"
            Public Const Nome As String = "Nome"
            Public Const Residencia As String = "Residencia"
            Public Const Fk_CodigoPostal As String = "Fk_CodigoPostal"
        End Class

        Public Shared ReadOnly Property Schema As New TableSchema.Table("D_EncarregadoEducacao", DB.Provider, Columns.Pk_EncarregadoEducacao, Columns.Nome, Columns.Residencia, Columns.Fk_CodigoPostal)
    End Class

    ''' <summary>
    ''' Maps I_HabilitacoesSecundario. No constructor is declared, so it has only the implicit
    ''' parameterless one and, unlike IdentAluno, no constructor taking a column name and value.
    ''' </summary>
    Public Class HabilitacoesSecundario
        Inherits ActiveRecord(Of HabilitacoesSecundario)

        Public Class Columns
            Public Const Pk_HabilitacaoSecundario As String = "Pk_HabilitacaoSecundario"
            Public Const Fk_Aluno As String = "Fk_Aluno"
            Public Const CodigoInternoCurso As String = "CodigoInternoCurso"
            Public Const Activo As String = "Activo"
        End Class

        Public Shared ReadOnly Property Schema As New TableSchema.Table("I_HabilitacoesSecundario", DB.Provider, Columns.Pk_HabilitacaoSecundario, Columns.Fk_Aluno, Columns.CodigoInternoCurso, Columns.Activo)

        Public Property Pk_HabilitacaoSecundario As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacaoSecundario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_HabilitacaoSecundario, value)
            End Set
        End Property

        ''' <summary>
        ''' Plain Integer column. Nothing in this class ties it to IdentAluno.Pk_IdentAluno, so
        ''' callers write any join themselves.
        ''' </summary>
        Public Property Fk_Aluno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Aluno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Aluno, value)
            End Set
        End Property

        Public Property CodigoInternoCurso As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.CodigoInternoCurso)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.CodigoInternoCurso, value)
            End Set
        End Property

        ''' <summary>
        ''' Read as Boolean, which has no third state, so the property cannot distinguish False from
        ''' an empty column. EscolasAgrupamento.Activa behaves the same way.
        ''' </summary>
        Public Property Activo As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.Activo)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.Activo, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Typed list of HabilitacoesSecundario records with no members of its own. It passes itself as
    ''' ActiveList's second type argument, so inherited members typed on that argument use this
    ''' class.
    ''' </summary>
    Public Class HabilitacoesSecundarioCollection
        Inherits ActiveList(Of HabilitacoesSecundario, HabilitacoesSecundarioCollection)
    End Class

    ''' <summary>
    ''' Maps I_EscolasAgrupamento, the name also held in Tables.EscolasAgrupamento.
    ''' </summary>
    Public Class EscolasAgrupamento
        Inherits ActiveRecord(Of EscolasAgrupamento)

        Public Class Columns
            Public Const Pk_EscolaAgrupamento As String = "Pk_EscolaAgrupamento"
            Public Const CodigoEscolaMISI As String = "CodigoEscolaMISI"
            Public Const NomeEscola As String = "NomeEscola"
            Public Const Activa As String = "Activa"
        End Class

        Public Shared ReadOnly Property Schema As New TableSchema.Table("I_EscolasAgrupamento", DB.Provider, Columns.Pk_EscolaAgrupamento, Columns.CodigoEscolaMISI, Columns.NomeEscola, Columns.Activa)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Takes a single key value for the base constructor, unlike IdentAluno, whose second
        ''' constructor takes a column name and a value.
        ''' </summary>
        Public Sub New(key As Object)
            MyBase.New(key)
        End Sub

        Public Property Pk_EscolaAgrupamento As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_EscolaAgrupamento)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EscolaAgrupamento, value)
            End Set
        End Property

        ''' <summary>
        ''' Text here, whereas Escolas_Misi.Cod_Escola in DALMISI is an Integer. Comparing the two
        ''' needs a conversion, e.g. "1234" against 1234.
        ''' </summary>
        Public Property CodigoEscolaMISI As String
            Get
                Return GetColumnValue(Of String)(Columns.CodigoEscolaMISI)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CodigoEscolaMISI, value)
            End Set
        End Property

        Public Property NomeEscola As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeEscola)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeEscola, value)
            End Set
        End Property

        Public Property Activa As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.Activa)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.Activa, value)
            End Set
        End Property
    End Class

    Public Class EscolasAgrupamentoCollection
        Inherits ActiveList(Of EscolasAgrupamento, EscolasAgrupamentoCollection)
    End Class

    ''' <summary>
    ''' Maps table T_Codigos_Postais; the class itself is named T_Codigos_Postai.
    ''' </summary>
    Public Class T_Codigos_Postai
        Inherits ActiveRecord(Of T_Codigos_Postai)

        Public Class Columns
            Public Const Pk_CodigoPostal As String = "Pk_CodigoPostal"
            Public Const Codigo As String = "Codigo"
            Public Const CP3 As String = "CP3"
            Public Const Localidade As String = "Localidade"
        End Class

        Public Shared ReadOnly Property Schema As New TableSchema.Table("T_Codigos_Postais", DB.Provider, Columns.Pk_CodigoPostal, Columns.Codigo, Columns.CP3, Columns.Localidade)

        Public Sub New()
        End Sub

        Public Sub New(key As Object)
            MyBase.New(key)
        End Sub

        Public Property Pk_CodigoPostal As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_CodigoPostal)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_CodigoPostal, value)
            End Set
        End Property

        Public Property Codigo As String
            Get
                Return GetColumnValue(Of String)(Columns.Codigo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Codigo, value)
            End Set
        End Property

        ''' <summary>
        ''' CP3 and Codigo are separate String columns, and this class never combines them.
        ''' </summary>
        Public Property CP3 As String
            Get
                Return GetColumnValue(Of String)(Columns.CP3)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CP3, value)
            End Set
        End Property

        Public Property Localidade As String
            Get
                Return GetColumnValue(Of String)(Columns.Localidade)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Localidade, value)
            End Set
        End Property
    End Class
End Namespace
